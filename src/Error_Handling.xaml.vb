' Error window that closes through CloseBtn and can be dragged by its border.
Imports System.Windows

Public Class Error_Handling

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()

    End Sub

    Private Sub Border_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' DragMove needs the left button held down, hence the check.
        If e.LeftButton = Input.MouseButtonState.Pressed Then DragMove()
    End Sub
End Class
