Imports System.Windows
Imports System.Windows.Input

Public Class UpdateLoader
    Private Sub Grid_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.LeftButton = MouseButtonState.Pressed Then DragMove()
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Close()
    End Sub

    ' Shows itself while the installer ZIP downloads to %TEMP%\{zipName}.zip (the client's name unless given) and returns that path
    Public Async Function LoadUpdateAsync(url As String, Optional zipName As String = Nothing) As Task(Of String)
        Dim zipPath As String = IO.Path.Combine(IO.Path.GetTempPath(), If(zipName, GlobalData.clientName) & ".zip")
        Show()
        Try
            Using client As New Net.WebClient()
                Await client.DownloadFileTaskAsync(url, zipPath)
            End Using
        Catch
            ' Hidden, not closed, so the caller can retry with the same loader
            Hide()
            Throw
        End Try
        Close()
        Return zipPath
    End Function
End Class
