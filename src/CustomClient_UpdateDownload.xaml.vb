Imports System.Net
Imports System.IO
Imports System.IO.Compression
Imports MySql.Data.MySqlClient
Imports System.Windows
Imports System.Security.Authentication

''' <summary>
''' Window that shows the custom client version available for the current user's email and, on
''' request, downloads, extracts and starts its installer. It then records the new version in
''' WV_Config and restarts PowerPoint. The database lookups use GlobalData.connectionString and
''' match on GlobalData.clientName or GlobalData.emailAddress.
''' </summary>
Public Class CustomClient_UpdateDownload
    Private query As String = "SELECT VersionDescription FROM WV_CustomClient WHERE Email = @Email"

    ''' <summary>
    ''' Copies the client's Version from WV_CustomClient into WV_Config.CustomClientVersion, running
    ''' both commands over one shared connection. Errors are shown in a message box and not passed
    ''' up, so Button_Click goes on to the delay and restart either way.
    ''' </summary>
    Private Sub UpdateClientVersionInConfig()
        Dim retrieveVersionQuery As String = "SELECT Version FROM WV_CustomClient WHERE `Client Name` = @ClientName"
        Dim updateQuery As String = "UPDATE WV_Config SET CustomClientVersion = @Version WHERE `Client Name` = @ClientName"
        Try
            Using con As New MySqlConnection(GlobalData.connectionString)
                con.Open()

                ' Retrieve the version from WV_CustomClient
                Dim versionValue As String = String.Empty
                Using retrieveCmd As New MySqlCommand(retrieveVersionQuery, con)
                    retrieveCmd.Parameters.AddWithValue("@ClientName", GlobalData.clientName)
                    ' ExecuteScalar gives Nothing when no row matches. A DBNull value passes this
                    ' check, but its ToString gives an empty string, which the whitespace test
                    ' below then skips.
                    Dim result = retrieveCmd.ExecuteScalar()
                    If result IsNot Nothing Then
                        versionValue = result.ToString()
                    End If
                End Using

                ' Update the version in WV_Config
                If Not String.IsNullOrWhiteSpace(versionValue) Then
                    Using updateCmd As New MySqlCommand(updateQuery, con)
                        updateCmd.Parameters.AddWithValue("@Version", versionValue)
                        updateCmd.Parameters.AddWithValue("@ClientName", GlobalData.clientName)
                        updateCmd.ExecuteNonQuery()
                    End Using
                End If
            End Using
        Catch ex As Exception
            MsgBox("Error updating version in config: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first UpdateLink for the client name. It returns an empty string when no row
    ''' matches or the query fails, and Button_Click treats empty as "not found".
    ''' </summary>
    Private Function GetUpdateLinkFromDatabase() As String
        Dim query As String = "SELECT UpdateLink FROM WV_CustomClient WHERE `Client Name` = @ClientName"
        Try
            Using con As New MySqlConnection(GlobalData.connectionString)
                con.Open()
                Using cmd As New MySqlCommand(query, con)
                    cmd.Parameters.AddWithValue("@ClientName", GlobalData.clientName)
                    Dim result = cmd.ExecuteScalar()
                    If result IsNot Nothing Then
                        Return result.ToString()
                    End If
                End Using
            End Using
        Catch ex As Exception
            MsgBox("Database error: " & ex.Message)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Kills every running POWERPNT process before starting a fresh one. If killing any one of them
    ''' throws, the rest of the loop and the restart are skipped.
    ''' </summary>
    Private Sub RestartPowerPoint()
        Try
            ' Close all instances of PowerPoint
            For Each proc As Process In Process.GetProcessesByName("POWERPNT")
                proc.Kill()
            Next

            ' Restart PowerPoint
            Process.Start("POWERPNT.EXE")
        Catch ex As Exception
            MsgBox("Error closing PowerPoint: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears leftovers from an earlier run in the temp folder: &lt;clientName&gt;.zip,
    ''' &lt;clientName&gt;.exe and the &lt;clientName&gt; extraction folder. Removing the folder
    ''' matters because ExtractAndRunInstaller only extracts when that folder is absent. Any failure
    ''' is reported and swallowed, so the download still goes ahead.
    ''' </summary>
    Private Sub CheckExistingFolder()
        Try
            Dim name As String = GlobalData.clientName
            Dim zipFilePath As String = IO.Path.Combine(IO.Path.GetTempPath(), String.Format("{0}.zip", name))
            Dim exeFilePath As String = IO.Path.Combine(IO.Path.GetTempPath(), String.Format("{0}.exe", name))
            Dim folderPath As String = IO.Path.Combine(IO.Path.GetTempPath(), name)

            If File.Exists(zipFilePath) Then
                File.Delete(zipFilePath)
            End If
            If File.Exists(exeFilePath) Then
                File.Delete(exeFilePath)
            End If
            If Directory.Exists(folderPath) Then
                Directory.Delete(folderPath, True)
            End If
        Catch ex As Exception
            MsgBox("Error Deleting File: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Expects the download to have left &lt;clientName&gt;.zip in the temp folder. If extraction,
    ''' finding the installer or starting it fails, it shows the error and returns False, which
    ''' stops Button_Click before the config update.
    ''' </summary>
    Private Function InstallUpdate() As Boolean
        Try
            Dim name As String = GlobalData.clientName
            Dim zipPath As String = IO.Path.Combine(IO.Path.GetTempPath(), String.Format("{0}.zip", name))


            ' Extract the zip and execute the installer
            Dim extractedInstallerPath As String = ExtractAndRunInstaller(zipPath)

            ' Start the installer
            Process.Start(extractedInstallerPath)
            Return True

        Catch ex As Exception
            MsgBox("Error starting the installation: " & ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Extracts the zip into %TEMP%\&lt;clientName&gt; and returns the installer's path. It looks
    ''' first in a nested folder of the same name, then at the extraction root. For a client named
    ''' ABC it tries %TEMP%\ABC\ABC\ABC.exe, then %TEMP%\ABC\ABC.exe.
    ''' </summary>
    Private Function ExtractAndRunInstaller(zipPath As String) As String
        Dim name As String = GlobalData.clientName
        Dim extractionPath As String = IO.Path.Combine(IO.Path.GetTempPath(), name)

        ' Check if the extraction path exists, if not, extract the zip
        If Not Directory.Exists(extractionPath) Then
            ZipFile.ExtractToDirectory(zipPath, extractionPath)
        End If

        ' Find the installer executable
        Dim installerPath As String = Path.Combine(extractionPath, name, String.Format("{0}.exe", name))
        Dim alternativeInstallerPath As String = Path.Combine(extractionPath, String.Format("{0}.exe", name))

        If File.Exists(installerPath) Then
            Return installerPath
        ElseIf File.Exists(alternativeInstallerPath) Then
            Return alternativeInstallerPath
        Else
            ' InstallUpdate catches this and reports it, returning False.
            Throw New FileNotFoundException("Installer executable not found.")
        End If
    End Function

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Loads the description text as soon as the window appears, keyed on the signed-in email.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        LoadDescriptionFromDatabase(GlobalData.emailAddress)
    End Sub

    ''' <summary>
    ''' Fills Description and Version from the first WV_CustomClient row matching the email. A
    ''' missing row, NULL columns or any database error produce fallback text instead of an
    ''' exception.
    ''' </summary>
    Private Sub LoadDescriptionFromDatabase(clientEmail As String)
        Dim connectionString As String = GlobalData.connectionString
        Dim query As String = "SELECT VersionDescription, Version FROM WV_CustomClient WHERE Email = @Email"

        Using connection As New MySqlConnection(connectionString)
            Using command As New MySqlCommand(query, connection)
                ' Add parameterized query for security
                command.Parameters.AddWithValue("@Email", clientEmail)

                Try
                    connection.Open()
                    Using reader As MySqlDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            ' Handle potential NULL values
                            Dim descriptionText As String = If(Not IsDBNull(reader("VersionDescription")), reader("VersionDescription").ToString(), "No version description found.")
                            ' A NULL version becomes an empty string so the check below can pick
                            ' the "No version found." text.
                            Dim versionText As String = If(Not IsDBNull(reader("Version")), reader("Version").ToString(), "")

                            Description.Text = descriptionText
                            If Not String.IsNullOrEmpty(versionText) Then
                                Me.Version.Text = $"Version {versionText} is now available"
                            Else
                                Me.Version.Text = "No version found."
                            End If
                        Else
                            Description.Text = "No version description found."
                            Me.Version.Text = "No version found."
                        End If
                    End Using
                Catch ex As Exception
                    ' The exception message is shown in place of the description so the window
                    ' still opens with something readable.
                    Description.Text = $"Error: {ex.Message}"
                    Me.Version.Text = "Error loading version."
                End Try
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Lets the window be dragged from its border while the left mouse button is held.
    ''' </summary>
    Private Sub Border_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        If e.LeftButton = Input.MouseButtonState.Pressed Then Me.DragMove()
    End Sub

    ''' <summary>
    ''' Closes without downloading or changing any stored data.
    ''' </summary>
    Private Sub Remind_Click(sender As Object, e As RoutedEventArgs)
        Close()
    End Sub

    ''' <summary>
    ''' Runs the update in a fixed order: link lookup, temp cleanup, download, install, version
    ''' record, then a delay and the PowerPoint restart. A failed download or install returns early,
    ''' which leaves the window open and WV_Config unchanged.
    ''' </summary>
    Private Async Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Dim updateUrl As String = GetUpdateLinkFromDatabase()

        If String.IsNullOrWhiteSpace(updateUrl) Then
            MsgBox("Update link not found.")
            Return
        End If
        CheckExistingFolder()
        ' Download and install the update
        If Not Await DownloadUpdateAsync(updateUrl) Then Return
        If Not InstallUpdate() Then Return
        UpdateClientVersionInConfig()

        ' Add a delay to ensure all processes are completed
        Await Task.Delay(2000)

        ' Restart PowerPoint
        RestartPowerPoint()

        Me.Close()
    End Sub


    ''' <summary>
    ''' Downloads through UpdateLoader.LoadUpdateAsync and returns True when that gives a non-empty
    ''' value. A WebException whose message mentions the SSL/TLS channel triggers one retry with TLS
    ''' 1.2 added. Other errors are reported and yield False.
    ''' </summary>
    Private Async Function DownloadUpdateAsync(url As String) As Task(Of Boolean)
        Dim updateLoader As New UpdateLoader()
        Dim webClient As WebClient = New WebClient()
        Dim downloadedFile As String = String.Empty
        Dim retryWithTls12 As Boolean = False

        Try
            ' Download the update
            downloadedFile = Await updateLoader.LoadUpdateAsync(url)
            MsgBox("Download completed successfully.")

        Catch wex As WebException When wex.Message.Contains("Could not create SSL/TLS secure channel")
            ' Handle specific SSL/TLS error with a fallback mechanism
            MsgBox("SSL/TLS error detected. Retrying the download with TLS 1.2.")
            ' The When filter lets only this specific message reach here; other WebExceptions fall
            ' through to the general handler below and get no retry.
            retryWithTls12 = True

        Catch ex As AuthenticationException
            MsgBox($"Authentication error during download: {ex.Message}")
        Catch ex As Exception
            MsgBox($"An unexpected error occurred: {ex.Message}")
        End Try

        ' The Or keeps the protocols already enabled and adds Tls12. ServicePointManager is
        ' process-wide, so the change stays in effect for later connections too.
        If retryWithTls12 Then
            Try
                ' Enable TLS 1.2 for the secure channel
                ServicePointManager.SecurityProtocol = ServicePointManager.SecurityProtocol Or SecurityProtocolType.Tls12

                ' Attempt download again
                downloadedFile = Await updateLoader.LoadUpdateAsync(url)
                MsgBox("Download completed successfully after enabling TLS 1.2.")

            Catch ex As Exception
                MsgBox($"Error during fallback download: {ex.Message}")
            End Try
        End If

        ' downloadedFile is still empty when the first attempt failed and either no retry was made
        ' or the retry also failed.
        Return downloadedFile <> String.Empty
    End Function
End Class
