Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports MySql.Data.MySqlClient
Imports System.Diagnostics
Imports System.IO
Imports System.Windows

''' <summary>
''' Premium licence activation. A key found in WV_license is written to the local licence file, then
''' PowerPoint is closed so it reloads with the licence.
''' </summary>
Public Class Activate

    'Declare the folder and file where the License key will be save
    Private appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    ''' <summary>
    ''' Ends with a backslash so the file name can be appended directly.
    ''' </summary>
    Private defaultFolder As String = $"{appData}\Wellelin Inc\WellelinSetup\Resources\"
    Private LicenseKey As String = "LicenseKey.txt"

    'Invokes a function that gets the name of the tag used to identify the Client Group
    Private groupVersion As String = GlobalData.GlobalGroupClient

    ''' <summary>
    ''' True only when a row matches the key. Any connection or query error returns False, so a
    ''' database failure looks the same as a wrong key.
    ''' </summary>
    Public Function CheckLKInDB(LicenseKey As String) As Boolean
        '  Check if the SelroTro is premium after activation.
        If String.IsNullOrEmpty(LicenseKey) Then
            MessageBox.Show("Please insert Premium License Key")
        End If

        Using connection As New MySqlConnection(GlobalData.connectionString)
            Try
                connection.Open()

                ' License Key Verification Logic
                Dim query As String = "SELECT license_key FROM WV_license WHERE license_key = @LK"

                Using command As New MySqlCommand(query, connection)
                    ' The key is sent as a parameter value, not as part of the SQL text.
                    command.Parameters.AddWithValue("@LK", LicenseKey)

                    Using reader As MySqlDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            Return True
                        Else
                            Return False
                        End If
                    End Using
                End Using

            Catch ex As Exception
                Return False
            Finally
                If connection.State = ConnectionState.Open Then
                    connection.Close()
                End If
            End Try
        End Using

    End Function

    Private Sub btnActivate_Click(sender As Object, e As RoutedEventArgs) Handles btnActivate.Click

        'Makes the Activation button write the license key or network password to the LicenseKey.text file.
        'Activation key or network password verification
        Dim EnterKey As New CCloading1 With {
               .LoadingMessage = "Activating"
               }
        EnterKey.Show()

        Dim licenseKeyNDT As String = txtActivationKey.Text

        ' Blank keys are rejected before any database call. A failed check closes the window, so
        ' retrying means opening it again.
        If String.IsNullOrWhiteSpace(licenseKeyNDT) OrElse Not CheckLKInDB(licenseKeyNDT) Then
            MessageBox.Show("Incorrect license key. Please try again.", "Error")
            EnterKey.Close()
            Close()
            Return

        End If
        ' Reached only after the database check succeeded.
        WriteLicenseKey.WriteLK(defaultFolder & LicenseKey, licenseKeyNDT)


        MessageBox.Show("The license has been successfully verified and is now active. PowerPoint will close to apply the changes. Please reopen it to continue.")
        ' Close PowerPoint completely
        For Each proc As Process In System.Diagnostics.Process.GetProcessesByName("POWERPNT")
            ' Ends every process named POWERPNT, including the one hosting this add-in.
            proc.Kill()
        Next
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        'Closes the activation window
        Close()
    End Sub

    Private Sub Border_MouseDown(sender As Object, e As Windows.Input.MouseButtonEventArgs)
        ' This function is needed to enable the window to be draggable to a new location
        If e.LeftButton = Windows.Input.MouseButtonState.Pressed Then Me.DragMove()
    End Sub

End Class
