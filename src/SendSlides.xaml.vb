Imports System.IO
Imports System.Windows
Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports System.Runtime
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports System.Windows.Media.Animation
Imports System.Windows.Media.Effects

''' <summary>
''' Names the active deck, saves a copy to the temp folder, looks up the address for the installed
''' licence key, and opens an Outlook mail with the copy attached.
''' </summary>
Public Class SendSlides
    ' Global variable
    Private appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Private defaultFolder As String = appData & "\Wellelin Inc\WellelinSetup\Resources\"
    Private LicenseKey As String = "LicenseKey.txt"
    Private connectionString As String = GlobalData.connectionString

    Private pptApp As Microsoft.Office.Interop.PowerPoint.Application
    Private presentation As Presentation
    Private originalName As String

    Public Sub New()
        InitializeComponent()
        InitializePowerPoint()
        SetDefaultPresentationName()

        'add event handlers for dateAndTime 
        AddHandler DateAndTime.Checked, AddressOf DateAndTime_Checked
        AddHandler DateAndTime.Unchecked, AddressOf DateAndTime_Unchecked

    End Sub

    Private Sub InitializePowerPoint()
        pptApp = Globals.ThisAddIn.Application

        ' Check if there is an active presentation
        If pptApp IsNot Nothing AndAlso pptApp.Presentations.Count > 0 Then
            presentation = pptApp.ActivePresentation
        End If
    End Sub

    Private Sub SetDefaultPresentationName()
        If presentation IsNot Nothing Then
            originalName = Path.GetFileNameWithoutExtension(presentation.FullName)
            NameOfPresentation.Text = originalName
        End If
    End Sub

    Private Sub DateAndTime_Checked(sender As Object, e As RoutedEventArgs)
        AppendDateAndTime()
    End Sub

    Private Sub DateAndTime_Unchecked(sender As Object, e As RoutedEventArgs)
        RemoveDateAndTime()
    End Sub
    Private Sub AppendDateAndTime()
        If Not String.IsNullOrEmpty(NameOfPresentation.Text) Then
            ' The name is always rebuilt from originalName, so anything typed into the box is
            ' replaced. The time has no colon, which keeps it valid in a file name. For example,
            ' Deck becomes "Deck (MM-dd-yyyy HHmm)".
            NameOfPresentation.Text = $"{originalName} ({DateTime.Now.ToString("MM-dd-yyyy HHmm")})"
        End If
    End Sub

    Private Sub RemoveDateAndTime()
        If Not String.IsNullOrEmpty(NameOfPresentation.Text) Then
            ' Unchecking also discards any edits and restores the deck's own name.
            NameOfPresentation.Text = originalName
        End If
    End Sub
    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        ' push the window back to background
        Close()
    End Sub

    Private Sub ComposeEmail_Click(sender As Object, e As RoutedEventArgs) Handles ComposeEmail.Click
        Dim fileName As String = NameOfPresentation.Text

        If String.IsNullOrWhiteSpace(fileName) Then
            MessageBox.Show("Please enter a name for the presentation.")
            Return
        End If

        ' Ensure the file name ends with .pptx
        If Not fileName.EndsWith(".pptx") Then
            fileName &= ".pptx"
        End If

        Dim saveFilePath As String = Path.Combine(Path.GetTempPath(), fileName)

        Dim rdpEmailAddress As String = String.Empty
        Dim copySaved As Boolean = False

        Try
            If pptApp Is Nothing OrElse pptApp.Presentations.Count = 0 Then
                MessageBox.Show("No active presentation found.")
                Return
            End If

            Dim activePresentation As Presentation = pptApp.ActivePresentation

            If Entire_Presentation.IsChecked = True Then
                ' Save the entire presentation as a new file
                activePresentation.SaveCopyAs(saveFilePath)
                copySaved = True
            ElseIf Selected_Slide.IsChecked = True Then
                Dim customFileName As String = NameOfPresentation.Text
                Dim includeDateTime As Boolean = CBool(DateAndTime.IsChecked)
                Dim slidePicker As New SlidePicker()
                slidePicker.PresentationName = customFileName
                slidePicker.IncludeDateTime = includeDateTime
                slidePicker.Show()
                Return
            End If

            ' Get the license key from the file
            Dim licenseKeyFilePath As String = Path.Combine(defaultFolder, "LicenseKey.txt")
            ' A missing file is treated the same as an empty one, and Trim drops a trailing
            ' newline.
            Dim licenseKeyValue As String = If(File.Exists(licenseKeyFilePath), File.ReadAllText(licenseKeyFilePath).Trim(), String.Empty)

            ' Make sure the license key is not empty
            If String.IsNullOrEmpty(licenseKeyValue) Then
                MessageBox.Show("License key file not found or empty.")
                Return
            End If

            ' Open the database connection
            Using conn As New MySqlConnection(connectionString)
                conn.Open()

                ' Query the database to get the email address for the department
                Dim query As String = "SELECT department FROM WV_license WHERE license_key = @LicenseKey LIMIT 1"
                Using cmd As New MySqlCommand(query, conn)
                    cmd.Parameters.AddWithValue("@LicenseKey", licenseKeyValue)

                    Using reader As MySqlDataReader = cmd.ExecuteReader()
                        If reader.HasRows Then
                            reader.Read()
                            ' Only the first matching row is read, and its department column
                            ' becomes the mail's To address. A NULL value reads back as an empty
                            ' string.
                            rdpEmailAddress = reader("department").ToString()
                        End If
                    End Using
                End Using
            End Using

            ' Make sure the RDP email address is not empty
            If String.IsNullOrEmpty(rdpEmailAddress) Then
                MessageBox.Show("No email address found for the department.")
                Return
            End If

            ' Create an instance of Outlook Application
            Dim outlookApp As Object = CreateObject("Outlook.Application")
            ' Late-bound call, so Outlook must be installed. Any failure is caught below and the
            ' window stays open.
            Dim mailItem As Object = outlookApp.CreateItem(0) '0 = olMailItem

            ' Display the mail
            mailItem.Display()

            ' Set the properties of the mail item
            With mailItem
                .Subject = "Due mm/dd/yyyy at time"
                .To = rdpEmailAddress

                ' Add the attachment
                .Attachments.Add(saveFilePath, 1, 1, fileName)

                ' Insert the description at the top of the body
                Dim inspector As Object = .GetInspector
                Dim wordDoc As Object = inspector.WordEditor
                Dim description As String = "<Description>"
                If DateAndTime.IsChecked = True Then
                    description = description & vbCr & "Due: " & DateTime.Now.ToString("MM/dd/yyyy HH:mm:ss")
                End If
                ' InsertBefore puts the text ahead of any existing body content.
                wordDoc.Range.InsertBefore(description)
            End With

            ' Force garbage collection
            GC.Collect()
            ' Gathers released COM wrappers before the temp file is deleted.
            GC.WaitForPendingFinalizers()

            ' Delete the file from the temp folder right away
            File.Delete(saveFilePath)

            ' Close the send slides window
            Close()

        Catch ex As System.Exception
            MsgBox("An error occurred: " & ex.Message)
        Finally
            ' Every other exit also removes the saved copy.
            If copySaved Then
                Try : File.Delete(saveFilePath) : Catch : End Try
            End If
        End Try

    End Sub

#Region "Additional Methods - Border Dragging & Min/Max/Close"
    ' Border - Events - To allow the user to drag the window since we've set
    ' the WindowStyle to "None." We've done this because if we allow the Windows
    ' default border/titlebar, the dimensions will be off because of the toolbar
    ' at the top of the TaskPaine
    Private Sub Border_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' DragMove works only while the left button is held down.
        If e.LeftButton = System.Windows.Input.MouseButtonState.Pressed Then DragMove() ' WPF method that allows a window to be dragged if the WindowStyle is set to none
    End Sub

#End Region

    Private Sub Cancel_Click(sender As Object, e As RoutedEventArgs) Handles Cancel.Click
        Close()
    End Sub
End Class
