Imports System.Windows

''' <summary>
''' Borderless window with only a title and a close button.
''' </summary>
Public Class CleanupTool

    Private Sub Border_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        ' This function is needed to enable the window to be draggable to a new location
        Me.DragMove()
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        ' This closes the window.
        Me.Close()
    End Sub
End Class
