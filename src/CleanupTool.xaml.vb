Imports System.Windows

''' <summary>
''' Borderless window that switches, through SelectionVM, between cleaning the selected slide and
''' the whole presentation.
''' </summary>
Public Class CleanupTool

    Private Sub Border_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        ' This function is needed to enable the window to be draggable to a new location
        If e.LeftButton = Windows.Input.MouseButtonState.Pressed Then Me.DragMove()
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        ' This closes the window.
        Me.Close()
    End Sub
End Class
