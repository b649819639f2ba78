' Delete/cancel confirmation window: Delete sets IsConfirmed and DialogResult True, Close2 sets
' both False, then each closes.
Imports System.Windows

Public Class DeleteIcon
    Property IsConfirmed As Boolean = False

    Private Sub Close2_Click(sender As Object, e As RoutedEventArgs) Handles Close2.Click
        IsConfirmed = False
        Me.DialogResult = False
        Me.Close()
    End Sub

    Private Sub Delete_Click(sender As Object, e As RoutedEventArgs) Handles Delete.Click
        IsConfirmed = True
        Me.DialogResult = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' DialogResult stays unset and IsConfirmed keeps its default False, so callers see this as not
    ''' confirmed.
    ''' </summary>
    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
End Class
