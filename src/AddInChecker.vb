Imports System.IO
Imports MySql.Data.MySqlClient
Imports System.Net.Http
Imports System.Threading.Tasks
Imports System.IO.Compression
Imports System.Net
Imports System.Windows
Imports Microsoft.Win32

Public Class AddInChecker


    ''' <summary>
    ''' LocalApplicationData is a per-user folder, so initialFolder, which is built on it, differs
    ''' for each Windows account.
    ''' </summary>
    Private Shared ReadOnly appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Private Shared ReadOnly installerUrl As String = ""
    Private Shared ReadOnly initialFolder As String = appData & "\Wellelin Inc"
    ''' <summary>
    ''' The archive and its extraction folder both sit under the user's temp path.
    ''' DownloadAndRunInstallerAsync downloads the archive here, unpacks it into extractPath and
    ''' expects installerExeName directly inside that folder.
    ''' </summary>
    Private Shared ReadOnly zipPath As String = Path.Combine(Path.GetTempPath(), "Addin_Setup.zip")
    Private Shared ReadOnly extractPath As String = Path.Combine(Path.GetTempPath(), "Addin_Setup")
    Private Shared ReadOnly installerExeName As String = "ObsaVia_Addin_Setupv2.exe"

    ''' <summary>
    ''' Reads the version number stored on the server through GlobalData.connectionString and
    ''' returns it as text. ExecuteScalar gives the first column of the first row, so only one row
    ''' is used even when there are several. With no rows, the ?. leaves the result Nothing. A
    ''' failed connection or query is only written to the console, and the initial empty string is
    ''' returned. Callers must treat both results as meaning no version is known.
    ''' </summary>
    Public Shared Function CheckForUpdates() As String
        'Check for updates
        Dim currentVersionNumber As String = ""
        Dim getVersionNow As String = "SELECT versionNumber FROM WV_VersionNow"

        Using connectionUpdate As New MySqlConnection(GlobalData.connectionString)
            Dim getCommand As New MySqlCommand(getVersionNow, connectionUpdate)

            Try
                connectionUpdate.Open()
                currentVersionNumber = getCommand.ExecuteScalar()?.ToString()
            Catch ex As Exception
                Console.WriteLine($"An error has occured:{ex.Message}")
            End Try


        End Using

        Return currentVersionNumber
    End Function

    ''' <summary>
    ''' These handlers take the argument types of WebClient's progress and completion events. They
    ''' only report, to the console or in a message box, and change no state.
    ''' </summary>
    Private Shared Sub DownloadProgressChanged(sender As Object, e As DownloadProgressChangedEventArgs)
        Console.WriteLine($"Download progress: {e.ProgressPercentage}%")
    End Sub

    Private Shared Sub DownloadFileCompleted(sender As Object, e As System.ComponentModel.AsyncCompletedEventArgs)
        'Notification what happens after the download
        If e.Error IsNot Nothing Then
            MessageBox.Show($"Download completed with error: {e.Error.Message}")
        Else
            MessageBox.Show("Download completed successfully.")
        End If
    End Sub


    ''' <summary>
    ''' Starts the file at applicationPath through the shell. A missing file or a failed launch is
    ''' shown in a message box rather than thrown, so the caller carries on either way.
    ''' </summary>
    Private Shared Sub RunApplication(applicationPath As String)
        If File.Exists(applicationPath) Then
            Try
                Process.Start(applicationPath)
            Catch ex As Exception
                MessageBox.Show($"Error launching installer: {ex.Message}")
            End Try
        Else
            MessageBox.Show("Installer file not found.")
        End If
    End Sub


    ''' <summary>
    ''' Finds an installed program whose DisplayName matches appName, ignoring case, under the
    ''' machine-wide Uninstall key. It then starts that program's uninstall command.
    ''' </summary>
    Public Sub UninstallApplication(appName As String)
        Try
            Dim uninstallKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
            Dim wow6432Key As String = "SOFTWARE\WOW6432Node\Microsoft\Windows\CurrentVersion\Uninstall"

            Dim uninstallRegistryKey As RegistryKey = Registry.LocalMachine.OpenSubKey(uninstallKey)

            'Check for 32-bit key on 64-bit systems, also when the main key does not list the application
            If uninstallRegistryKey Is Nothing OrElse Not uninstallRegistryKey.GetSubKeyNames().Any(Function(n) appName.Equals(uninstallRegistryKey.OpenSubKey(n).GetValue("DisplayName", String.Empty).ToString(), StringComparison.OrdinalIgnoreCase)) Then
                uninstallRegistryKey = Registry.LocalMachine.OpenSubKey(wow6432Key)
            End If

            If uninstallRegistryKey IsNot Nothing Then
                For Each subKeyName As String In uninstallRegistryKey.GetSubKeyNames()
                    Dim appRegistryKey As RegistryKey = uninstallRegistryKey.OpenSubKey(subKeyName)
                    Dim displayName As String = appRegistryKey.GetValue("DisplayName", String.Empty).ToString()

                    If displayName.Equals(appName, StringComparison.OrdinalIgnoreCase) Then
                        Dim uninstallString As String = appRegistryKey.GetValue("UninstallString", String.Empty).ToString()

                        If Not String.IsNullOrEmpty(uninstallString) Then
                            ' The string is a command line: the program, quoted or not, then its arguments.
                            Dim programEnd As Integer = If(uninstallString.StartsWith(""""), uninstallString.IndexOf(""""c, 1) + 1, uninstallString.IndexOf(" "c))
                            ' With no space, or an opening quote that is never closed, programEnd
                            ' is -1 or 0, so the whole string becomes the program. An unquoted
                            ' path with spaces that exists as a file is also kept whole rather
                            ' than split at its first space.
                            If programEnd <= 0 OrElse File.Exists(uninstallString) Then programEnd = uninstallString.Length
                            Process.Start(uninstallString.Substring(0, programEnd).Trim(""""c), uninstallString.Substring(programEnd).Trim())
                            MessageBox.Show("Uninstallation started successfully.")
                        End If

                        ' Only the first entry with a matching name is used. If that entry has no
                        ' UninstallString, nothing is started and no message appears.
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            MessageBox.Show("Error during uninstallation: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' When folderPath exists, this downloads, unpacks and launches the installer using the shared
    ''' fields, blocking the calling thread with Wait until the task ends. The folder itself is left
    ''' untouched.
    ''' </summary>
    Public Shared Sub DeleteFolder(folderPath As String)
        Try
            If Directory.Exists(folderPath) Then

                Dim installerTask As Task = DownloadAndRunInstallerAsync(installerUrl, zipPath, extractPath, installerExeName)
                installerTask.Wait()
            Else
                MessageBox.Show("Folder Not Found")
            End If
        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
        End Try
    End Sub


    Private Shared Async Function DownloadFileAsync(url As String, localPath As String) As Task
        Try
            Using client As New HttpClient()
                ' ResponseHeadersRead returns as soon as the headers arrive, so the body is
                ' streamed into the file instead of being buffered first.
                Dim response As HttpResponseMessage = Await client.GetAsync(url, HttpCompletionOption.ResponseHeadersRead)

                ' For 301, 302 and 303, the URL in the Location header is fetched by a recursive
                ' call that writes to the same local path. The outer call then writes nothing
                ' itself.
                If response.StatusCode = HttpStatusCode.MovedPermanently OrElse response.StatusCode = HttpStatusCode.Found OrElse response.StatusCode = HttpStatusCode.SeeOther Then
                    Dim redirectUri As String = response.Headers.Location.ToString()
                    Await DownloadFileAsync(redirectUri, localPath)
                Else
                    ' Ensure the HTTP GET request was successful before processing the response
                    response.EnsureSuccessStatusCode()

                    ' Copy the response content to the local file stream
                    Using fileStream As New FileStream(localPath, FileMode.Create, FileAccess.Write, FileShare.None)
                        Await response.Content.CopyToAsync(fileStream)
                    End Using

                    ' Notify the user that the download is completed
                    MessageBox.Show("Download completed successfully.")
                End If
            End Using
            ' Handle specific exceptions and provide useful error messages
        Catch ex As HttpRequestException
            MessageBox.Show($"HttpRequestException occurred: {ex.Message}")
        Catch ex As IOException
            MessageBox.Show($"IOException occurred: {ex.Message}")
        Catch ex As Exception
            MessageBox.Show($"Unexpected error: {ex.Message}")
        End Try
    End Function



    Public Shared Async Function DownloadAndRunInstallerAsync(installerUrl As String, zipPath As String, extractPath As String, installerExeName As String) As Task
        Try
            ' Set security protocol to Tls12
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' Download the ZIP file from the specified URL
            Await DownloadFileAsync(installerUrl, zipPath)

            ' FileMode.Create in DownloadFileAsync overwrites any earlier archive. This existence
            ' check is the only gate between the download and the extraction.
            If File.Exists(zipPath) Then
                ' ExtractToDirectory throws an IOException when a file it would write already
                ' exists in extractPath. A failed extraction is reported but does not end the
                ' method, so control still reaches RunApplication, which looks for
                ' installerExeName inside extractPath.
                Try
                    ' Extract the ZIP file to the specified directory
                    ZipFile.ExtractToDirectory(zipPath, extractPath)
                    MessageBox.Show("Extraction completed successfully.")
                Catch ex As IOException
                    ' Handle IO exceptions during extraction
                    MessageBox.Show($"IOException occurred during extraction: {ex.Message}")
                Catch ex As Exception
                    ' Catch any other unexpected exceptions during extraction
                    MessageBox.Show($"Unexpected error during extraction: {ex.Message}")
                End Try
            Else
                ' Notify the user if the downloaded ZIP file is not found
                MessageBox.Show("Downloaded ZIP file not found.")
                Return
            End If

            ' Run the installer from the extracted folder
            Dim installerPath As String = Path.Combine(extractPath, installerExeName)
            RunApplication(installerPath)

        Catch ex As Exception
            ' Catch any other unexpected exceptions
            MessageBox.Show($"Error: {ex.Message}")
        End Try
    End Function

End Class
