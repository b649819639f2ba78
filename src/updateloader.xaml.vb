Imports System.Windows
Imports System.Windows.Input

Public Class UpdateLoader
    Private Sub Grid_MouseDown(sender As Object, e As MouseButtonEventArgs)
        DragMove()
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Close()
    End Sub
End Class
