' Lets the user pick slides from the open PowerPoint presentation, copies them in click order into
' a new file, and opens an Outlook mail with that file attached. The constructor fills SlideList
' with one thumbnail per slide and seeds the name box from the active presentation. The checkbox
' handlers use the shared selectionCounter to keep each selected item's CheckOrder a gapless 1..n
' sequence. OK_Click hands off to ProcessSlidesAndSendEmailAsync, which runs the name, license,
' recipient lookup, deck, mail and cleanup steps in that order and stops at the first step that
' returns Nothing or False. Background steps reach WPF controls and PowerPoint only through
' Dispatcher.Invoke, so the COM and UI work stays on the window's thread.
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.IO
Imports MySql.Data.MySqlClient
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Partial Public Class SlidePicker
    Inherits Window

    Public Property PresentationName As String
    Public Property IncludeDateTime As Boolean
    ''' <summary>
    ''' Bound list shown in the window; each item carries a 1-based slide index, a thumbnail path, a
    ''' selection flag and a click order.
    ''' </summary>
    Public Property SlideList As ObservableCollection(Of SlidePickerVM)
    ''' <summary>
    ''' Set by PopulateSlideList to the full path of the active presentation.
    ''' </summary>
    Public Property PresentationFilePath As String
    ''' <summary>
    ''' Shared across all instances, which is why Window_Loaded resets it to 1; it holds the next
    ''' CheckOrder to hand out.
    ''' </summary>
    Private Shared selectionCounter As Integer = 1
    Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    ''' <summary>
    ''' Folder holding the license key file, under the user's local application data;
    ''' ValidateLicenseKeyAsync joins it with LicenseKey.
    ''' </summary>
    Dim defaultFolder As String = appData & "\Wellelin Inc\WellelinSetup\Resources\"
    Dim LicenseKey As String = "LicenseKey.txt"
    ''' <summary>
    ''' Connection string for the MySQL lookup in GetEmailAddressAsync, read once when the window is
    ''' created.
    ''' </summary>
    Private connectionString As String = GlobalData.connectionString
    Private pptApp As PowerPoint.Application
    ''' <summary>
    ''' Set only when PowerPoint has at least one open presentation; SetDefaultPresentationName
    ''' reads it for the default name.
    ''' </summary>
    Private presentation As PowerPoint.Presentation
    ''' <summary>
    ''' Name box text without any date suffix. AppendDateAndTime and RemoveDateAndTime rebuild the
    ''' text from it, so toggling never stacks suffixes, and any hand edits in the box are replaced.
    ''' </summary>
    Private originalName As String
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()


        ' The collection must exist before PopulateSlideList adds to it and before DataContext
        ' makes the bindings read it.
        SlideList = New ObservableCollection(Of SlidePickerVM)()
        PopulateSlideList()

        ' The window is its own binding source, so the XAML binds directly to SlideList and the
        ' other properties.
        Me.DataContext = Me

        ' Initialize PowerPoint application and presentation
        InitializePowerPoint()

        ' Must follow InitializePowerPoint, which sets the presentation this reads; with no open
        ' presentation the name box keeps its designed text and originalName stays Nothing.
        SetDefaultPresentationName()

        ' Add event handlers for the checkbox
        AddHandler DateAndTime.Checked, AddressOf DateAndTime_Checked
        ' The handlers are attached after the default name is set, so originalName is already
        ' known when the box is first ticked.
        AddHandler DateAndTime.Unchecked, AddressOf DateAndTime_Unchecked
    End Sub

    ''' <summary>
    ''' Uses the add-in's own PowerPoint instance; ActivePresentation is read only when at least one
    ''' presentation is open.
    ''' </summary>
    Private Sub InitializePowerPoint()
        pptApp = Globals.ThisAddIn.Application
        If pptApp IsNot Nothing AndAlso pptApp.Presentations.Count > 0 Then
            presentation = pptApp.ActivePresentation
        End If
    End Sub
    Private Sub SetDefaultPresentationName()
        If presentation IsNot Nothing Then
            ' FullName includes the folder and the extension; stripping both turns "C:\Decks\Q3
            ' Review.pptx" into "Q3 Review".
            originalName = IO.Path.GetFileNameWithoutExtension(presentation.FullName)
            NameOfPresentation.Text = originalName
        End If
    End Sub

    Private Sub DateAndTime_Checked(sender As Object, e As RoutedEventArgs)
        AppendDateAndTime()
    End Sub

    Private Sub DateAndTime_Unchecked(sender As Object, e As RoutedEventArgs)
        RemoveDateAndTime()
    End Sub

    ''' <summary>
    ''' Nothing is appended while the box is empty. Example: with originalName "Deck" at 14:05, the
    ''' text becomes "Deck (MM-dd-yyyy 1405)", with the current month, day and year filled in.
    ''' </summary>
    Private Sub AppendDateAndTime()
        If Not String.IsNullOrEmpty(NameOfPresentation.Text) Then
            Dim dateTimeString As String = DateTime.Now.ToString("MM-dd-yyyy HHmm")
            NameOfPresentation.Text = $"{originalName} ({dateTimeString})"
        End If
    End Sub

    ''' <summary>
    ''' Restores the bare name, again only when the box is not empty.
    ''' </summary>
    Private Sub RemoveDateAndTime()
        If Not String.IsNullOrEmpty(NameOfPresentation.Text) Then
            NameOfPresentation.Text = originalName
        End If
    End Sub
  

    ''' <summary>
    ''' Finds the running PowerPoint through the COM running object table and exports one thumbnail
    ''' per slide. Clear runs only after the presence check, so a PowerPoint with no presentations
    ''' leaves any existing items untouched.
    ''' </summary>
    Private Sub PopulateSlideList()
        Dim currentPresentation As PowerPoint.Presentation

        Dim pptApp As PowerPoint.Application
        pptApp = CType(Marshal.GetActiveObject("PowerPoint.Application"), PowerPoint.Application)
        ' With no presentation open, the list stays empty.
        If pptApp.Presentations.Count = 0 Then Return
        currentPresentation = pptApp.ActivePresentation
        PresentationFilePath = currentPresentation.FullName

        SlideList.Clear()

        ' Slides are visited in deck order, so SlideIndex runs 1..n and matches the positions that
        ' CreatePresentationSafe later looks up.
        For Each slide As PowerPoint.Slide In currentPresentation.Slides
            Dim slideItem As New SlidePickerVM() With {
                .SlideIndex = slide.SlideIndex,
                .ImageSource = GetSlideImagePath(slide),
                .IsSelected = False
            }
            SlideList.Add(slideItem)
        Next
    End Sub

    ''' <summary>
    ''' Exports the slide as a JPEG at PowerPoint's default size (0, 0) into a folder under
    ''' Documents and returns the file path for the thumbnail binding.
    ''' </summary>
    Private Function GetSlideImagePath(slide As PowerPoint.Slide) As String
        Dim tempImagesDir As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "PowerPointSlideImages", "TempImages")
        If Not IO.Directory.Exists(tempImagesDir) Then
            IO.Directory.CreateDirectory(tempImagesDir)
        End If

        ' The tick count gives each export a distinct name, so repeated exports of the same slide
        ' never collide; slide 3 becomes Slide_3_<ticks>.jpg.
        Dim imagePath As String = IO.Path.Combine(tempImagesDir, "Slide_" & slide.SlideIndex.ToString() & "_" & DateTime.Now.Ticks.ToString() & ".jpg")

        ' Makes up to three attempts one second apart; the path is returned whether or not an
        ' export succeeded.
        Dim retryCount As Integer = 0
        While retryCount < 3
            Try
                slide.Export(imagePath, "JPG", 0, 0)
                Exit While
            Catch ex As Exception
                retryCount += 1
                System.Threading.Thread.Sleep(1000) ' Wait for 1 second before retrying
            End Try
        End While

        Return imagePath
    End Function

    ''' <summary>
    ''' Runs on the UI thread and builds the new deck. It attaches to the running PowerPoint or
    ''' starts a visible one, copies the selected slides in click order, labels each one and saves
    ''' the result to tempFilePath. Each failure path shows a message and returns False. The Finally
    ''' block releases the COM references and closes the loading window on every exit.
    ''' </summary>
    Private Function CreatePresentationSafe(tempFilePath As String, loadingWindow As CCloading1) As Boolean
        Dim PowerPointApp As PowerPoint.Application = Nothing
        Dim presentation As PowerPoint.Presentation = Nothing
        Try
            Try
                PowerPointApp = CType(Marshal.GetActiveObject("PowerPoint.Application"), PowerPoint.Application)
            Catch
                PowerPointApp = New PowerPoint.Application()
                PowerPointApp.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
            End Try

            ' A freshly started instance has no presentations, so this branch quits it again and
            ' stops.
            If PowerPointApp.Presentations.Count = 0 Then
                MessageBox.Show("No active presentation found.")
                PowerPointApp.Quit()
                Marshal.ReleaseComObject(PowerPointApp)
                loadingWindow.Close()
                Return False
            End If

            Dim activePresentation As PowerPoint.Presentation = PowerPointApp.ActivePresentation
            ' Sorting by CheckOrder gives the new deck the order in which the boxes were ticked.
            ' Example: ticking slide 5 and then slide 2 gives them orders 1 and 2, so slide 5
            ' comes first.
            Dim selectedSlides As List(Of SlidePickerVM) = SlideList.Where(Function(s) s.IsSelected) _
                                                          .OrderBy(Function(s) s.CheckOrder) _
                                                          .ToList()

            If selectedSlides.Count = 0 Then
                MessageBox.Show("Please select at least one slide.")
                loadingWindow.Close()
                Return False
            End If

            ' Adding a presentation can fail while PowerPoint is busy, so the call goes through
            ' Retry (five tries, one second apart).
            presentation = Retry(Function() PowerPointApp.Presentations.Add(), retries:=5, delay:=1000)
            ' Copying the source dimensions gives the new deck the same page size as the source.
            presentation.PageSetup.SlideWidth = activePresentation.PageSetup.SlideWidth
            presentation.PageSetup.SlideHeight = activePresentation.PageSetup.SlideHeight

            For Each slidePickerItem In selectedSlides
                ' Skips any item whose index no longer exists, for example after slides were
                ' deleted while the window was open.
                If slidePickerItem.SlideIndex >= 1 AndAlso slidePickerItem.SlideIndex <= activePresentation.Slides.Count Then
                    Dim slide As PowerPoint.Slide = activePresentation.Slides(slidePickerItem.SlideIndex)
                    ' Copy puts the slide on the clipboard, and the paste below reads it from
                    ' there.
                    slide.Copy()
                    Dim pastedSlide As PowerPoint.Slide = Nothing

                    For retryCount As Integer = 1 To 5
                        Try
                            ' Paste(-1) appends at the end of the new deck, and (1) takes the
                            ' first slide of the returned range. Only the busy error is retried;
                            ' any other error leaves the loop at once and reaches the outer Catch.
                            pastedSlide = presentation.Slides.Paste(-1)(1)
                            Exit For
                        Catch ex As COMException When ex.HResult = &H8001010A 'Error for When powerpoint is busy
                            System.Threading.Thread.Sleep(1000)
                        End Try
                    Next

                    ' After five busy failures pastedSlide is still Nothing; the throw sends
                    ' control to the outer Catch, which reports the error and returns False.
                    If pastedSlide Is Nothing Then
                        Throw New Exception("Paste operation failed after multiple attempts.")
                    End If

                    ' Reassigning the source design keeps the pasted slide's look instead of the
                    ' new deck's default design.
                    pastedSlide.Design = slide.Design

                    ' Add a textbox with the slide index at the top left of the pasted slide
                    Dim slideLabel As PowerPoint.Shape = pastedSlide.Shapes.AddTextbox(Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 10, 10, 100, 60)
                    ' The label uses the source SlideIndex, such as "Slide 7", so each slide can
                    ' be traced back to the original deck; it is placed at 10,10 points in a 100
                    ' by 60 box, in bold 18-point black on the yellow fill set below.
                    With slideLabel.TextFrame.TextRange
                        .Text = "Slide " & slide.SlideIndex
                        .Font.Size = 18
                        .Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                        .Font.Color.RGB = RGB(0, 0, 0)
                    End With
                    ' Set the fill color of the textbox to yellow
                    slideLabel.Fill.ForeColor.RGB = RGB(255, 255, 0)
                    slideLabel.Fill.Solid()
                    ' Remove the border from the textbox
                    slideLabel.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse

                    ' Release COM objects to free resources
                    Try
                        ' Each release sits in its own Try, so a failure on one still lets the
                        ' others run.
                        Marshal.ReleaseComObject(slide)
                    Catch : End Try
                    Try
                        Marshal.ReleaseComObject(pastedSlide)
                    Catch : End Try
                    Try
                        Marshal.ReleaseComObject(slideLabel)
                    Catch : End Try
                End If
            Next

            ' Saves as Open XML to a path whose name already ends in ".pptx", then closes the deck
            ' so the file is complete before the mail step attaches it.
            presentation.SaveAs(tempFilePath, PowerPoint.PpSaveAsFileType.ppSaveAsOpenXMLPresentation, Microsoft.Office.Core.MsoTriState.msoTriStateMixed)
            presentation.Close()

            Return True
        Catch ex As Exception
            ' Any error from the steps above lands here; the Finally block still runs, releasing
            ' the COM references and closing the loading window.
            MessageBox.Show("Failed to create presentation: " & ex.Message)
            Return False
        Finally
            ' Nothing when the run stopped before Presentations.Add.
            If presentation IsNot Nothing Then
                Try : Marshal.ReleaseComObject(presentation) : Catch : End Try
            End If
            If PowerPointApp IsNot Nothing Then
                Try : Marshal.ReleaseComObject(PowerPointApp) : Catch : End Try
            End If
            ' This also runs after the early returns above, which have already closed the window
            ' themselves.
            loadingWindow.Close()
        End Try
    End Function

    ''' <summary>
    ''' Retries only on the PowerPoint-busy COM error and sleeps delay milliseconds between tries;
    ''' any other exception goes straight to the caller. With the defaults, a generic exception is
    ''' thrown after five tries and five one-second sleeps.
    ''' </summary>
    Private Function Retry(Of T)(operation As Func(Of T), Optional retries As Integer = 5, Optional delay As Integer = 1000) As T
        For i As Integer = 1 To retries
            Try
                Return operation()
            Catch ex As COMException When ex.HResult = &H8001010A 'Error for When powerpoint is busy
                System.Threading.Thread.Sleep(delay)
            End Try
        Next
        Throw New Exception("Operation failed after multiple retries.")
    End Function
    ''' <summary>
    ''' Same pattern as Retry, but it matches on ErrorCode and uses lighter defaults: three tries
    ''' 500 ms apart, about 1.5 seconds of waiting before it gives up.
    ''' </summary>
    Private Function RetryComCall(Of T)(operation As Func(Of T), Optional retries As Integer = 3, Optional delayMs As Integer = 500) As T
        For i As Integer = 1 To retries
            Try
                Return operation()
            Catch ex As COMException When ex.ErrorCode = &H8001010A
                ' Error 0x8001010A occurs when the application is busy.
                ' Retry after a short delay.
                System.Threading.Thread.Sleep(delayMs)
            End Try
        Next
        Throw New Exception("Operation failed after multiple retries due to application being busy.")
    End Function


    ''' <summary>
    ''' Clears every selection and restarts numbering at 1 each time the window loads, because
    ''' selectionCounter is shared and may still hold a value from an earlier window.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' Reset the selection counter
        selectionCounter = 1
        For Each slidePickerItem As SlidePickerVM In SlideList
            slidePickerItem.IsSelected = False
            slidePickerItem.CheckOrder = Nothing

        Next
    End Sub


    ''' <summary>
    ''' The item is the SlidePickerVM bound to the checkbox's row. The HasValue check keeps a
    ''' repeated Checked event from giving the same item a second number.
    ''' </summary>
    Private Sub SlideCheckBox_Checked(sender As Object, e As RoutedEventArgs)
        Dim slideCheckBox As CheckBox = CType(sender, CheckBox)
        Dim slidePickerItem As SlidePickerVM = CType(slideCheckBox.DataContext, SlidePickerVM)
        slidePickerItem.IsSelected = True

        ' Assign the current value of selectionCounter to CheckOrder if it's not already set
        If Not slidePickerItem.CheckOrder.HasValue Then
            slidePickerItem.CheckOrder = selectionCounter
            ' Increment the selectionCounter for the next checked item
            selectionCounter += 1
        End If
    End Sub
    ''' <summary>
    ''' Keeps the orders gapless: removing an item's number shifts every higher number down by one
    ''' and lowers the counter. Example: with A=1, B=2, C=3 and the counter at 4, unchecking B
    ''' leaves A=1, C=2 and the counter at 3.
    ''' </summary>
    Private Sub SlideCheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        Dim slideCheckBox As CheckBox = CType(sender, CheckBox)
        Dim slidePickerItem As SlidePickerVM = CType(slideCheckBox.DataContext, SlidePickerVM)
        slidePickerItem.IsSelected = False

        If slidePickerItem.CheckOrder.HasValue Then
            Dim uncheckedOrder As Integer = slidePickerItem.CheckOrder.Value
            slidePickerItem.CheckOrder = Nothing
            selectionCounter -= 1

            ' Update the CheckOrder for all slides with a higher check order
            For Each slide In SlideList.Where(Function(s) s.CheckOrder.HasValue AndAlso s.CheckOrder.Value > uncheckedOrder)
                ' The Where filter ensures CheckOrder has a value here, so the subtraction never
                ' acts on Nothing.
                slide.CheckOrder -= 1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Clears the bound list before closing; nothing is built or sent.
    ''' </summary>
    Private Sub Cancel_Click(sender As Object, e As RoutedEventArgs)
        SlideList.Clear()
        Close()
    End Sub

    ' Code to pick slides and send the email
    Private Async Sub OK_Click(sender As Object, e As RoutedEventArgs)
        ' The loading window is shown first, and the 200 ms delay yields the UI thread so the
        ' window can render before the work starts.
        Dim loadingWindow As New CCloading1()
        loadingWindow.LoadingMessage = "Preparing Slides"

        loadingWindow.Show()
        ' Wait briefly before starting the process
        Await Task.Delay(200)

        Try
            ' Async Sub gives its caller no task to observe, so this Catch is the last place an
            ' escaping exception can be reported.
            Await ProcessSlidesAndSendEmailAsync(loadingWindow)
        Catch ex As Exception
            MessageBox.Show("An unexpected error occurred: " & ex.Message)
            loadingWindow.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the send pipeline in a fixed order: name, temp path, license key, recipient, deck,
    ''' mail, cleanup. A helper that fails has already shown its message and closed the loading
    ''' window, so an empty or False result simply exits here.
    ''' </summary>
    Private Async Function ProcessSlidesAndSendEmailAsync(loadingWindow As CCloading1) As Task
        Dim presentationCreated As Boolean = False
        Dim tempFilePath As String
        Try
            ' Update the custom window's message on the UI thread
            Dispatcher.Invoke(Sub()
                                  loadingWindow.LoadingMessage = "Preparing Slides"
                              End Sub)
            ' Get presentation name from text box and validate it
            Dim fileName As String = Await GetAttachmentNameAsync()
            ' A blank name stops the run before any file, license or database work.
            If String.IsNullOrWhiteSpace(fileName) Then
                Dispatcher.Invoke(Sub()
                                      MessageBox.Show("Please enter a name for the presentation.")
                                      loadingWindow.Close()
                                  End Sub)
                Exit Function
            End If

            ' Ensure the file name ends with ".pptx"
            If Not fileName.EndsWith(".pptx") Then
                ' EndsWith is case-sensitive here, so "Deck" becomes "Deck.pptx" and "Deck.PPTX"
                ' becomes "Deck.PPTX.pptx".
                fileName &= ".pptx"
            End If

            ' Generate the full file path with filename
            tempFilePath = IO.Path.Combine(IO.Path.GetTempPath(), System.Guid.NewGuid().ToString() & "_" & fileName)

            ' Validate license key and get email address
            Dim licenseValue = Await ValidateLicenseKeyAsync(loadingWindow)
            ' The temp path above puts a new GUID before the name, so two runs with the same name
            ' never share a file. The license text read here is the key for the recipient lookup.
            If String.IsNullOrEmpty(licenseValue) Then Exit Function

            Dim emailAddress = Await GetEmailAddressAsync(licenseValue, loadingWindow)
            If String.IsNullOrEmpty(emailAddress) Then Exit Function

            ' Create presentation
            presentationCreated = Await CreatePresentationAsync(tempFilePath, loadingWindow)
            ' The deck is created before the mail so the attachment file already exists on disk.
            If Not presentationCreated Then Exit Function

            ' Prepare email
            Await PrepareOutlookEmailAsync(emailAddress, tempFilePath, fileName)

            ' Close windows after email preparation
            Dispatcher.Invoke(Sub()
                                  ' Both windows close once Outlook shows the mail, and cleanup
                                  ' runs afterwards.
                                  loadingWindow.Close()
                                  Me.Close()
                              End Sub)

            ' Cleanup temp files
            Await CleanupTempFileAsync(tempFilePath)
        Catch ex As Exception
            ' Reports errors that escape the helpers, then tries to remove the temp file; if the
            ' failure came before tempFilePath was set, the delete fails and is ignored.
            Dispatcher.Invoke(Sub()
                                  MessageBox.Show("An error occurred: " & ex.Message)
                                  loadingWindow.Close()
                              End Sub)
            ' Remove the saved copy if it was already written.
            Try : IO.File.Delete(tempFilePath) : Catch : End Try
        End Try
    End Function

    ''' <summary>
    ''' Reads the TextBox on the UI thread through Dispatcher.Invoke from a pool thread.
    ''' </summary>
    Private Async Function GetAttachmentNameAsync() As Task(Of String)
        Return Await Task.Run(Function()
                                  Dim attachmentName As String = Nothing
                                  Dispatcher.Invoke(Sub()
                                                        attachmentName = NameOfPresentation.Text
                                                    End Sub)
                                  Return attachmentName
                              End Function)
    End Function

    ''' <summary>
    ''' Looks up the license row with a parameterized key and returns its department column as the
    ''' mail recipient. The Using blocks dispose the reader, command and connection even on the
    ''' early Return. When no row is found, it shows a message, closes the loading window and
    ''' returns Nothing, which makes the caller stop.
    ''' </summary>
    Private Async Function GetEmailAddressAsync(licenseValue As String, loadingWindow As CCloading1) As Task(Of String)
        Return Await Task.Run(Function()
                                  ' Connect to MySQL and get the email address
                                  Using connection As New MySqlConnection(connectionString)
                                      connection.Open()

                                      ' Query by license_key
                                      Dim query As String = "SELECT department FROM WV_license WHERE license_key = @LicenseKey LIMIT 1"
                                      Using command As New MySqlCommand(query, connection)
                                          command.Parameters.AddWithValue("@LicenseKey", licenseValue)

                                          Using reader As MySqlDataReader = command.ExecuteReader()
                                              If reader.Read() Then
                                                  Return reader("department").ToString()
                                              End If
                                          End Using
                                      End Using
                                  End Using

                                  Dispatcher.Invoke(Sub()
                                                        MessageBox.Show("No email address found for the department.")
                                                        loadingWindow.Close()
                                                    End Sub)
                                  Return Nothing
                              End Function)
    End Function
    ''' <summary>
    ''' Reads the key file from defaultFolder and trims surrounding whitespace and line breaks; a
    ''' missing file or blank content shows a message, closes the loading window and returns
    ''' Nothing.
    ''' </summary>
    Private Async Function ValidateLicenseKeyAsync(loadingWindow As CCloading1) As Task(Of String)
        Return Await Task.Run(Function()
                                  Dim filePath As String = IO.Path.Combine(defaultFolder, LicenseKey)
                                  If Not IO.File.Exists(filePath) Then
                                      Dispatcher.Invoke(Sub()
                                                            MessageBox.Show("License key file not found.")
                                                            loadingWindow.Close()
                                                        End Sub)
                                      Return Nothing
                                  End If

                                  Dim userId As String = File.ReadAllText(filePath).Trim()
                                  If String.IsNullOrEmpty(userId) Then
                                      Dispatcher.Invoke(Sub()
                                                            MessageBox.Show("License key is empty.")
                                                            loadingWindow.Close()
                                                        End Sub)
                                      Return Nothing
                                  End If

                                  Return userId
                              End Function)
    End Function
    ''' <summary>
    ''' The pool thread only waits: Dispatcher.Invoke runs CreatePresentationSafe on the UI thread,
    ''' where the COM calls and SlideList reads happen. An exception rethrown by Invoke is caught
    ''' here and turned into False.
    ''' </summary>
    Private Async Function CreatePresentationAsync(tempFilePath As String, loadingWindow As CCloading1) As Task(Of Boolean)
        Return Await Task.Run(Function()
                                  Dim presentationCreated As Boolean = False
                                  Try
                                      ' Use the class-level CreatePresentationSafe method directly
                                      Dispatcher.Invoke(Sub()
                                                            presentationCreated = CreatePresentationSafe(tempFilePath, loadingWindow)
                                                        End Sub)
                                  Catch ex As Exception
                                      Dispatcher.Invoke(Sub()
                                                            MessageBox.Show("Failed to create presentation: " & ex.Message)
                                                            loadingWindow.Close()
                                                        End Sub)
                                      Return False
                                  End Try

                                  Return presentationCreated
                              End Function)
    End Function

    ''' <summary>
    ''' Builds the mail through late-bound calls on Object. CreateItem(0) makes a mail item.
    ''' Attachments.Add passes type 1, position 1 and attachmentName as the display name, so the
    ''' recipient sees the chosen name instead of the GUID-prefixed temp file name.
    ''' </summary>
    Private Async Function PrepareOutlookEmailAsync(emailAddress As String, tempFilePath As String, attachmentName As String) As Task
        Await Task.Run(Sub()
                           Dim OutlookApp As Object = CreateObject("Outlook.Application")
                           Dim email As Object = OutlookApp.CreateItem(0)

                           ' Set the email subject
                           email.Subject = "Due " & DateTime.Now.ToString("MM/dd/yyyy hh:mm tt")

                           ' Set the recipient
                           email.To = emailAddress

                           ' Add the attachment with the custom name
                           email.Attachments.Add(tempFilePath, 1, 1, attachmentName)

                           ' Display the email
                           email.Display()

                           ' Add the description to the email body
                           Try
                               ' Use the retry mechanism for the GetInspector and WordEditor calls
                               Dim inspector As Object = RetryComCall(Function() email.GetInspector(), retries:=3, delayMs:=500)
                               ' GetInspector and WordEditor are retried because they can report
                               ' busy right after Display; the Word document gives access to the
                               ' mail body.
                               Dim wordDoc As Object = RetryComCall(Function() inspector.WordEditor(), retries:=3, delayMs:=500)
                               Dim description As String = "<Description>"
                               Dispatcher.Invoke(Sub()
                                                     ' DateAndTime belongs to the UI thread, hence the
                                                     ' Invoke. When it is ticked, the added line uses a
                                                     ' 24-hour time with seconds, unlike the 12-hour time
                                                     ' in the subject.
                                                     If Me.DateAndTime.IsChecked Then
                                                         description = description & vbCr & "Due: " & DateTime.Now.ToString("MM/dd/yyyy HH:mm:ss")
                                                     End If
                                                 End Sub)

                               ' Insert the text at the start of the email body
                               wordDoc.Range().InsertBefore(description)
                           Catch ex As Exception
                               ' A body failure only shows a message; the mail is already
                               ' displayed with its subject, recipient and attachment.
                               MessageBox.Show("Failed to insert email body: " & ex.Message)
                           End Try
                       End Sub)
    End Function

    ''' <summary>
    ''' Forces a collection and waits for finalizers so released COM wrappers that may still
    ''' reference the file are cleaned up. The delete is then queued on the UI thread at Background
    ''' priority, so it runs after pending UI work. Errors are ignored, which leaves the file in the
    ''' temp folder if it is still in use.
    ''' </summary>
    Private Async Function CleanupTempFileAsync(tempFilePath As String) As Task
        Await Task.Run(Sub()
                           GC.Collect()
                           GC.WaitForPendingFinalizers()

                           ' Now try to delete the file
                           Dispatcher.BeginInvoke(Sub()
                                                      Try
                                                          If IO.File.Exists(tempFilePath) Then
                                                              IO.File.Delete(tempFilePath)
                                                          End If
                                                      Catch
                                                      End Try
                                                  End Sub, System.Windows.Threading.DispatcherPriority.Background)
                       End Sub)
    End Function
End Class
