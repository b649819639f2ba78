Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports MySql.Data.MySqlClient
Imports System.Windows.Threading
Imports System.Runtime.InteropServices
Imports System.IO.Compression

Partial Public Class UpdateDownload
    ''' <summary>
    ''' Ends every running process named POWERPNT. If any kill throws, the loop stops there and the
    ''' remaining processes are left running, with only a message box shown.
    ''' </summary>
    Private Sub RestartPowerPoint()
        Try
            Dim processes As Process() = Process.GetProcessesByName("POWERPNT")
            For Each proc In processes
                proc.Kill()
            Next
        Catch ex As Exception
            MsgBox("Error closing PowerPoint: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears what an earlier run left in the temp folder: the archive, a loose executable and the
    ''' extraction folder. This matters because ExtractAndRunInstaller skips extraction whenever the
    ''' folder already exists, so a stale folder would hand back an old installer.
    ''' </summary>
    Private Sub CheckExistingFolder()
        Try
            Dim zipPath As String = Path.Combine(Path.GetTempPath(), "SelroTroInstaller.zip")
            Dim exePath As String = Path.Combine(Path.GetTempPath(), "SelroTro_V1.EXE")
            Dim extractFolder As String = Path.Combine(Path.GetTempPath(), "SelroTroInstaller")


            If File.Exists(zipPath) Then
                File.Delete(zipPath)
            End If

            If File.Exists(exePath) Then
                File.Delete(exePath)
            End If

            If Directory.Exists(extractFolder) Then
                Directory.Delete(extractFolder, True)
            End If
        Catch ex As Exception
            MsgBox("Error Deleting File: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Expects the downloaded archive at this fixed temp path. A missing archive or installer
    ''' surfaces as an exception here and ends as a message box, not a crash.
    ''' </summary>
    Private Sub InstallUpdate()
        Try
            Dim zipPath As String = Path.Combine(Path.GetTempPath(), "SelroTroInstaller.zip")
            Dim installerPath As String = ExtractAndRunInstaller(zipPath)
            Process.Start(installerPath)
        Catch ex As Exception
            MsgBox("Error starting the installation: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the installer path without launching it. Extraction happens only when the target
    ''' folder is absent, so an existing folder is reused as it stands.
    ''' </summary>
    Private Function ExtractAndRunInstaller(zipPath As String) As String
        Dim extractFolder As String = Path.Combine(Path.GetTempPath(), "SelroTroInstaller")

        If Not Directory.Exists(extractFolder) Then
            ZipFile.ExtractToDirectory(zipPath, extractFolder)
        End If

        ' The archive may hold the installer inside a same-named subfolder or at its root. The
        ' nested location is checked first, and if neither exists the FileNotFoundException is
        ' caught by InstallUpdate.
        Dim exePath As String = Path.Combine(extractFolder, "SelroTroInstaller", "SelroTros.EXE")
        Dim exeFallback As String = Path.Combine(extractFolder, "SelroTros.EXE")
        If File.Exists(exePath) Then
            Return exePath
        ElseIf File.Exists(exeFallback) Then
            Return exeFallback
        Else
            Throw New FileNotFoundException("Installer executable not found.")
        End If
    End Function

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Close()
    End Sub

    ''' <summary>
    ''' Shows only the first row of the version table. Each column falls back to its own placeholder
    ''' text when it is NULL, and both fall back when there is no row. On a connection or query
    ''' error the labels keep their previous text.
    ''' </summary>
    Private Sub LoadPatchNotes()
        Using connection As New MySqlConnection(GlobalData.connectionString)
            Try
                connection.Open()
                Dim query As String = "SELECT versionNumber, versionDesc FROM WV_VersionNow LIMIT 1"

                Using command As New MySqlCommand(query, connection)
                    Using reader As MySqlDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            If Not reader.IsDBNull(reader.GetOrdinal("versionDesc")) Then
                                Description.Text = reader("versionDesc").ToString()
                            Else
                                Description.Text = "No Patch Notes Available"
                            End If

                            If Not reader.IsDBNull(reader.GetOrdinal("versionNumber")) Then
                                Dim versionNumber As String = reader("versionNumber").ToString()
                                Version.Text = $"Version {versionNumber} is now available"
                            Else
                                Version.Text = "Version information not available"
                            End If
                        Else
                            Description.Text = "No Patch Notes Available"
                            Version.Text = "Version information not available"
                        End If
                    End Using
                End Using

            Catch ex As Exception
                MsgBox("Error retrieving patch notes: " & ex.Message)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The order matters: old files are cleared before the download, and the installer is started
    ''' only once the download task completes. PowerPoint is then ended after a two-second pause,
    ''' and the window closes.
    ''' </summary>
    Private Async Sub Button_Click(sender As Object, e As RoutedEventArgs)
        CheckExistingFolder()
        Dim url As String = "https://cdn.updates.example/Prod/AddinInstaller.zip"
        Await DownloadUpdateAsync(url)
        InstallUpdate()

        Await Task.Delay(2000)
        RestartPowerPoint()
        Me.Close()
    End Sub

    Private Async Function DownloadUpdateAsync(url As String) As Task
        Await New UpdateLoader().LoadUpdateAsync(url, "SelroTroInstaller")
    End Function

    Private Sub Border_MouseDown(sender As Object, e As MouseButtonEventArgs)
        ' WPF's DragMove only works while the left button is held, so the drag starts only for a
        ' left-button press.
        If e.LeftButton = MouseButtonState.Pressed Then DragMove()
    End Sub

    Private Sub Remind_Click(sender As Object, e As RoutedEventArgs)
        Close()
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        LoadPatchNotes()
    End Sub
End Class
