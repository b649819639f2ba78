' Looks up the license holder's details and shows them in a draggable window. When the window
' loads, Window_Loaded builds a path to a license key file and passes it to GetEmailDetails, which
' maps the key in that file to an email address in the license table. That address then feeds
' GetFullName and GetExpiryDate, which query the user and license tables. The three lookups run
' off the UI thread, and their results reach the text fields through the dispatcher while a
' loading overlay stays visible. Each lookup opens its own MySQL connection from the shared
' connection string and closes it in a Finally block.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Deployment.Application
Imports MySql.Data
Imports MySql.Data.MySqlClient
Imports System.Data
Imports System.IO
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Windows.Forms


Partial Public Class UserInfoUI

    Public Class EmailDetails
        Public Property EmailAddress As String
        Public Property ExpiryDate As String
    End Class

    ''' <summary>
    ''' Resolves a license key file to the email address registered for that key, so the caller can
    ''' run further lookups by address.
    ''' </summary>
    Public Function GetEmailDetails(FileName As String)
        Dim details As New EmailDetails()
        Try
            ' Open the file and read the license key
            Dim storedKey As String
            ' Only the first line of the file is read as the key, so any text after it is ignored.
            Using reader As New StreamReader(FileName)
                storedKey = reader.ReadLine()
            End Using

            Using conn As New MySqlConnection(connectionString)
                Try
                    ' Open the connection
                    conn.Open()

                    ' Prepare the SQL query
                    Dim query As String = "SELECT emailAddress, CAST(expiryDate as DATE) as expiryDate FROM WV_license WHERE license_key = @licenseKey"
                    Dim emailAddress As String
                    Dim expiryDate As String

                    Using cmd As New MySqlCommand(query, conn)
                        ' The key is sent as a bound parameter, so its contents are never spliced
                        ' into the SQL text.
                        cmd.Parameters.AddWithValue("@licenseKey", storedKey)
                        Using reader As MySqlDataReader = cmd.ExecuteReader()
                            ' Only the first matching row is used. The expiry date is read here,
                            ' but only the address is returned.
                            If reader.Read() Then
                                emailAddress = reader("emailAddress").ToString
                                expiryDate = reader("expiryDate").ToString
                                Return emailAddress  ' Return the user information

                            End If
                        End Using
                    End Using

                Catch ex As Exception
                    ' Handle any exceptions that occur
                    Return False
                Finally
                    ' Ensure the connection is closed
                    If conn.State = ConnectionState.Open Then
                        conn.Close()
                        Debug.Print("Database Connection Closed")
                    End If
                End Try
            End Using
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Builds a display name from the user table row whose email address matches. If no row
    ''' matches, the function reaches End Function and returns Nothing.
    ''' </summary>
    Public Function GetFullName(emailAdd As String)
        Dim firstName As String = String.Empty
        Dim middleName As String = String.Empty
        Dim lastName As String = String.Empty
        Dim fullName As String = String.Empty

        Using conn As New MySqlConnection(connectionString)
            Try
                conn.Open()
                Dim query As String = "SELECT first_name, middle_name, last_name FROM WV_userInfo WHERE email_address = @emailAdd"
                Using cmd As New MySqlCommand(query, conn)
                    cmd.Parameters.AddWithValue("@emailAdd", emailAdd)
                    Using reader As MySqlDataReader = cmd.ExecuteReader()
                        If reader.Read() Then
                            firstName = reader("first_name").ToString()
                            middleName = reader("middle_name").ToString()
                            lastName = reader("last_name").ToString()

                            ' Combine names skipping empty fields
                            fullName = String.Join(" ", {firstName, middleName, lastName}.Where(Function(name) Not String.IsNullOrWhiteSpace(name)))
                            ' A blank middle name is dropped rather than leaving a double space:
                            ' "Ann", "" and "Lee" become "Ann Lee".
                            Return fullName
                        End If
                    End Using
                End Using

            Catch ex As Exception
                ' Handle any exceptions that occur
            Finally
                ' Ensure the connection is closed
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                    Debug.Print("Database Connection Closed")
                End If
            End Try
        End Using

    End Function


    ''' <summary>
    ''' Finds the license row by email address rather than by key, and returns its expiry date as
    ''' day-month-year text.
    ''' </summary>
    Public Function GetExpiryDate(EmailAdd As String)
        Dim cValidity As String = String.Empty

        Using conn As New MySqlConnection(connectionString)
            Try
                ' Open the connection
                conn.Open()

                ' Prepare the SQL query
                Dim query As String = "SELECT CAST(expiryDate as DATE) as expiryDate FROM WV_license WHERE emailAddress = @emailAdd"

                Using cmd As New MySqlCommand(query, conn)
                    cmd.Parameters.AddWithValue("@emailAdd", EmailAdd)
                    Using reader As MySqlDataReader = cmd.ExecuteReader()
                        If reader.Read() Then
                            ' The query already casts the value to a date, and this line formats
                            ' it as two-digit day, two-digit month and four-digit year, joined by
                            ' hyphens.
                            cValidity = Convert.ToDateTime(reader("expiryDate")).ToString("dd-MM-yyyy")
                        End If
                    End Using
                End Using

            Catch ex As Exception
                ' Handle any exceptions that occur
                Return False
            Finally
                ' Ensure the connection is closed
                If conn.State = ConnectionState.Open Then
                    conn.Close()
                    Debug.Print("Database Connection Closed")
                End If
            End Try

        End Using

        ' Stays an empty string when no license row matches the address, so the caller shows the
        ' label with nothing after it.
        Return cValidity
    End Function

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' DragMove lets the borderless window be dragged by this border. It is called only while the
    ''' left button is down, because WPF raises an error from DragMove otherwise.
    ''' </summary>
    Private Sub Border_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        If e.LeftButton = Input.MouseButtonState.Pressed Then Me.DragMove()
    End Sub

    Private Async Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        loadingUI.Visibility = Visibility.Visible
        ' The three lookups run in order on a worker thread, because each one after the first
        ' depends on the address found by the first.
        Await Task.Run(
            Sub()
                Dim eAdd As String = GetEmailDetails(defaultFolder & LicenseKey)
                Dim UserFullName As String = GetFullName(eAdd)
                Dim expiryDate As String = GetExpiryDate(eAdd)

                ' WPF controls can only be changed on the thread that created them, so every text
                ' update and the hiding of the overlay are sent back through the dispatcher.
                Me.Dispatcher.Invoke(
                    Sub()
                        Validity.Text = "License valid until: " & expiryDate
                        UserEmail.Text = eAdd
                        If groupClient = "CustomClient" Then
                            ' For a version value of 3, the text reads "Version 3.0.0 | " followed
                            ' by the client name and a trailing space. In this branch the name
                            ' field shows the client name instead of the looked-up full name.
                            Version.Text = "Version " & CustomClientVersion & ".0.0 | " & clientName & " "
                            UserName.Text = clientName
                        Else
                            ' Only the three listed group names fill the version and name fields
                            ' here. Any other group leaves both fields unchanged, but the overlay
                            ' is still hidden below.
                            If groupClient = "Free" OrElse groupClient = "Premium" OrElse groupClient = "Wellelin" Then
                                Version.Text = "Version " & VersionNow & ".0.0 | Wellelin + | " & groupClient
                                UserName.Text = UserFullName
                            End If
                        End If
                        loadingUI.Visibility = Visibility.Hidden
                    End Sub
                )
            End Sub
        )
    End Sub
End Class
