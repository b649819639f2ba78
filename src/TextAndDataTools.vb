' PowerPoint add-in macros that act on the active window's selection: they draw elbow connectors
' between selected shapes, and set, clear, merge and split text in shapes and table cells. Another
' macro fetches a help presentation from S3-compatible storage and opens it. Each macro reads the
' selection fresh from the application and works on its own, with no state passed between them.
' For the help file, InstructionAsync awaits DownloadInstructionFileAsync, which writes a temp
' file, and then hands that file to the shell.
Imports System.IO
Imports System.Diagnostics
Imports System.Net.Http
Imports System.Threading.Tasks
Imports Amazon.S3
Imports Amazon.S3.Model
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Office = Microsoft.Office

Module TextAndDataTools

    ''' <summary>
    ''' Connects each selected shape except the last-selected one to that last shape with an elbow
    ''' connector, from connection site 1 of each shape to site 3 of the last. Because On Error
    ''' Resume Next is active, any failing call is skipped and the loop carries on.
    ''' </summary>
    Sub Top_Down()
        On Error Resume Next
        Dim objApp As Microsoft.Office.Interop.PowerPoint.Application
        Dim objSlide As PowerPoint.Slide
        Dim objShape As PowerPoint.Shape, objLastShape As PowerPoint.Shape, objConnector As PowerPoint.Shape

        objApp = New Microsoft.Office.Interop.PowerPoint.Application()
        objSlide = objApp.ActiveWindow.View.Slide

        If objApp.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes AndAlso objApp.ActiveWindow.Selection.ShapeRange.Count >= 2 Then
            ' ShapeRange is 1-based, so Item(Count) is the last shape in the selection, and it
            ' becomes the common target. With shapes A, B and C selected, two connectors are made:
            ' A to C and B to C.
            objLastShape = objApp.ActiveWindow.Selection.ShapeRange.Item(objApp.ActiveWindow.Selection.ShapeRange.Count)
            For Each objShape In objApp.ActiveWindow.Selection.ShapeRange
                ' Shapes are matched by Name, so any other selected shape with the same name as
                ' the target is skipped too.
                If objShape.Name <> objLastShape.Name Then
                    ' The connector is created with zero coordinates, and BeginConnect and
                    ' EndConnect then move its ends onto the two shapes.
                    objConnector = objSlide.Shapes.AddConnector(Office.Core.MsoConnectorType.msoConnectorElbow, 0, 0, 0, 0)
                    With objConnector
                        .ConnectorFormat.BeginConnect(objShape, 1)
                        .ConnectorFormat.EndConnect(objLastShape, 3)
                    End With
                End If
            Next objShape
        Else
            MsgBox("Please select at least two shapes before running this macro.", vbExclamation, "No Shapes Selected")
        End If
        On Error GoTo 0
    End Sub

    ''' <summary>
    ''' Adds a small unfilled square at the bottom-left corner of the last-selected shape, then
    ''' draws an elbow connector from site 2 of every other selected shape to site 3 of that square.
    ''' </summary>
    Sub Down_Left()
        Dim objApp As Microsoft.Office.Interop.PowerPoint.Application
        Dim objPres As PowerPoint.Presentation
        Dim objSlide As PowerPoint.Slide
        Dim objShape As PowerPoint.Shape
        Dim objSelectionShape As PowerPoint.Shape
        Dim iShapeCount As Integer
        Dim objConnector As PowerPoint.Shape
        Dim IX As Single
        Dim IY As Single
        ' Side of the square in points. It is also subtracted from the bottom edge, so the square
        ' sits inside the last shape's bottom-left corner.
        Const dblConnectorLength As Double = 14.175

        objApp = New Microsoft.Office.Interop.PowerPoint.Application()

        If objApp IsNot Nothing AndAlso objApp.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            If objApp.ActiveWindow.Selection.ShapeRange.Count > 0 Then
                objSelectionShape = objApp.ActiveWindow.Selection.ShapeRange.Item(objApp.ActiveWindow.Selection.ShapeRange.Count)
                IX = objSelectionShape.Left
                ' IX and IY mark the last shape's bottom-left corner. For a shape at Top 100 with
                ' Height 50, IY is 150 and the square spans 135.825 to 150 vertically.
                IY = objSelectionShape.Top + objSelectionShape.Height
                objShape = objApp.ActiveWindow.View.Slide.Shapes.AddShape(Type:=Office.Core.MsoAutoShapeType.msoShapeRectangle, Left:=IX, Top:=IY - dblConnectorLength, Width:=dblConnectorLength, Height:=dblConnectorLength)
                With objShape
                    ' Only the fill is hidden, so the square's outline stays visible.
                    .Fill.Visible = Office.Core.MsoTriState.msoFalse
                End With
                ' The loop stops at Count - 1, so the last-selected shape gets no connector. With
                ' one shape selected, only the square is added.
                For iShapeCount = 1 To objApp.ActiveWindow.Selection.ShapeRange.Count - 1
                    Dim objCurrentShape As PowerPoint.Shape = objApp.ActiveWindow.Selection.ShapeRange.Item(iShapeCount)
                    objConnector = objApp.ActiveWindow.View.Slide.Shapes.AddConnector(Type:=Office.Core.MsoConnectorType.msoConnectorElbow, BeginX:=0, BeginY:=0, EndX:=0, EndY:=0)
                    With objConnector
                        .ConnectorFormat.BeginConnect(objCurrentShape, 2)
                        .ConnectorFormat.EndConnect(objShape, 3)
                    End With
                Next
            End If
        Else
            MessageBox.Show("Please make sure PowerPoint is running and at least one shape is selected.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Puts the text the user types onto the current selection and reports how many text ranges
    ''' were set. Blank input ends the macro before anything is changed.
    ''' </summary>
    Public Sub ReplaceText()
        Dim ppApp As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim ppPres As PowerPoint.Presentation = ppApp.ActivePresentation
        If ppPres Is Nothing Then Exit Sub
        Dim ppSel As PowerPoint.Selection = ppApp.ActiveWindow.Selection
        If ppSel Is Nothing Then Exit Sub

        Dim inputText As String = InputBox("Enter the text to apply to the selection:", "Set Text")
        ' InputBox returns an empty string on Cancel, so this check covers both Cancel and
        ' whitespace-only input.
        If String.IsNullOrWhiteSpace(inputText) Then Exit Sub

        Dim applied As Integer = 0

        Select Case ppSel.Type
            Case PowerPoint.PpSelectionType.ppSelectionText
                ' For a text selection, only the selected characters are replaced, and this counts
                ' as one element.
                ppSel.TextRange.Text = inputText
                applied += 1

            Case PowerPoint.PpSelectionType.ppSelectionShapes
                Dim shapeRange As PowerPoint.ShapeRange = ppSel.ShapeRange
                For i As Integer = 1 To shapeRange.Count
                    Dim oShape As PowerPoint.Shape = shapeRange(i)

                    ' Check for table
                    If oShape.HasTable = Office.Core.MsoTriState.msoTrue AndAlso shapeRange.Count = 1 Then
                        ' A table is filled cell by cell only when it is the only selected shape.
                        ' In a multi-shape selection a table goes to the text-frame test instead.
                        Dim oTable As PowerPoint.Table = oShape.Table
                        For row As Integer = 1 To oTable.Rows.Count
                            For col As Integer = 1 To oTable.Columns.Count
                                ' Every cell with a text frame gets the same text, so a 2 by 3
                                ' table adds 6 to applied.
                                Dim cellShape As PowerPoint.Shape = oTable.Cell(row, col).Shape
                                If cellShape.HasTextFrame = Office.Core.MsoTriState.msoTrue Then
                                    cellShape.TextFrame.TextRange.Text = inputText
                                    applied += 1
                                End If
                            Next
                        Next

                    ElseIf oShape.HasTextFrame = Office.Core.MsoTriState.msoTrue AndAlso oShape.TextFrame.HasText = Office.Core.MsoTriState.msoTrue Then
                        ' In a multi-shape selection, shapes whose frame holds no text yet are
                        ' skipped, so empty text boxes stay empty.
                        oShape.TextFrame.TextRange.Text = inputText
                        applied += 1
                    End If
                Next

            ' Any other selection type shows a warning and exits without the summary message.
            Case Else
                MessageBox.Show("Please select a shape, table, or text inside a table cell.", "Invalid Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
        End Select

        ' The count includes assignments whose text was already equal to the input.
        MessageBox.Show($"Text applied to {applied} element(s).", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Clears the text of every selected shape. In tables, only cells marked as selected are
    ''' emptied, so a table with no selected cells keeps its text.
    ''' </summary>
    Public Sub Remove_Text()
        Dim objApp As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objSelect As PowerPoint.Selection = objApp.ActiveWindow.Selection

        If objSelect.Type = PowerPoint.PpSelectionType.ppSelectionShapes Or
       objSelect.Type = PowerPoint.PpSelectionType.ppSelectionText Then

            ' A text selection is also walked through ShapeRange, so for a plain shape the whole
            ' frame is cleared, not just the highlighted characters.
            For Each shp As PowerPoint.Shape In objSelect.ShapeRange
                If shp.HasTable Then
                    Dim oTable As PowerPoint.Table = shp.Table
                    For row As Integer = 1 To oTable.Rows.Count
                        For col As Integer = 1 To oTable.Columns.Count
                            Dim cell As PowerPoint.Cell = oTable.Cell(row, col)
                            If cell.Shape.HasTextFrame And cell.Selected Then
                                cell.Shape.TextFrame.TextRange.Text = ""
                            End If
                        Next
                    Next
                Else
                    If shp.HasTextFrame = Office.Core.MsoTriState.msoTrue Then
                        shp.TextFrame.TextRange.Text = ""
                    End If
                End If
            Next
        Else
        End If
    End Sub
    ''' <summary>
    ''' Appends the text of every other selected shape that has a text frame to the first such
    ''' shape, in ShapeRange order, and deletes those other shapes. Shapes without a text frame are
    ''' neither merged nor deleted.
    ''' </summary>
    Public Sub Mergetext()
        Try
            Dim ppsApp As PowerPoint.Application = Globals.ThisAddIn.Application
            Dim oSel As PowerPoint.Selection = ppsApp.ActiveWindow.Selection

            If oSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes AndAlso oSel.ShapeRange.Count > 1 Then
                Dim combinedText As String = ""
                Dim firstTextBox As PowerPoint.Shape = Nothing

                ' Loop through selected shapes and merge text
                For Each shape As PowerPoint.Shape In oSel.ShapeRange
                    If shape.HasTextFrame = Office.Core.MsoTriState.msoTrue Then
                        ' The first shape with a text frame becomes the target. It adds nothing to
                        ' combinedText because its own text stays in place.
                        If firstTextBox Is Nothing Then
                            firstTextBox = shape
                        Else
                            combinedText &= vbCrLf & shape.TextFrame.TextRange.Text
                            shape.Delete()
                        End If
                    End If
                Next

                ' Merge text into the first textbox
                If firstTextBox IsNot Nothing Then
                    With firstTextBox.TextFrame.TextRange
                        ' combinedText already starts with a line break. Merging "A", "B" and "C"
                        ' therefore gives "A", "B", "C".
                        .Text &= combinedText
                    End With
                Else
                    ' Reached when none of the selected shapes has a text frame, for example when
                    ' only pictures are selected.
                    MsgBox("No textboxes found in the selection.", MsgBoxStyle.Exclamation, "Merge Text")
                End If
            Else
                MsgBox("Please select two or more textboxes to merge.", MsgBoxStyle.Exclamation, "Merge Text")
            End If
        Catch ex As Exception
            ' Any exception is shown in a message box and does not propagate to the caller.
            MsgBox("An error occurred: " & ex.Message, MsgBoxStyle.Critical, "Merge Text")
        End Try
    End Sub

    ''' <summary>
    ''' Splits the first selected text box at the caret. The original keeps the text before the
    ''' caret, and a duplicate placed 10 points below it gets the rest and becomes the selection.
    ''' </summary>
    Sub SplitText()
        Dim objApp As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objSlide As PowerPoint.Slide
        Dim objShape As PowerPoint.Shape
        Dim objText As PowerPoint.TextRange

            Try
                ' Check if application is running and a slide is active
                If objApp.ActiveWindow Is Nothing OrElse objApp.ActiveWindow.Selection Is Nothing Then
                    MsgBox("Please select a slide and a text box first.")
                    Exit Sub
                End If


            ' Get the selected shape (text box)
            objShape = objApp.ActiveWindow.Selection.ShapeRange.Item(1)

            ' Not HasTextFrame treats msoFalse (0) as no frame, and any nonzero tri-state counts
            ' as having one.
            If objShape Is Nothing OrElse Not objShape.HasTextFrame Then
                MsgBox("Please select a text box.")
                Exit Sub
            End If

            ' originalText covers the whole frame, while selectionText is only the caret or
            ' highlighted range, whose Start gives the split point.
            Dim originalText As PowerPoint.TextRange = objShape.TextFrame.TextRange
            Dim selectionText As PowerPoint.TextRange = objApp.ActiveWindow.Selection.TextRange

            ' A Start of 0 is treated as no usable caret position, so the macro stops without
            ' changing anything.
            If selectionText Is Nothing OrElse selectionText.Start = 0 Then
                MsgBox("Please position the cursor inside the text box.")
                Exit Sub
            End If

            ' Start is 1-based and points at the character just after the caret. For "HelloWorld"
            ' with the caret before W, Start is 6, which gives "Hello" and "World".
            Dim splitPosition As Integer = selectionText.Start

            ' Get text before and after the split point
            Dim textBeforeSplit As String = originalText.Text.Substring(0, splitPosition - 1)
            ' Both parts are taken before the frame is shortened, because the next assignment
            ' overwrites the original text.
            Dim textAfterSplit As String = originalText.Text.Substring(splitPosition - 1)

            ' Update the original text box with text before the split
            originalText.Text = textBeforeSplit

            ' Create a new shape (duplicate the original text box)
            Dim newShape As PowerPoint.Shape = objShape.Duplicate().Item(1)

            ' Move the new shape below the original one
            newShape.Top = objShape.Top + objShape.Height + 10 ' Adjust spacing if needed

            ' Set the new text box with the remaining text
            newShape.TextFrame.TextRange.Text = textAfterSplit

            ' Select the new text box
            newShape.Select()

        Catch ex As Exception
            MsgBox("Error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a loading window, downloads the help presentation to the temp folder, opens it with
    ''' the shell's default handler and schedules the temp copy for deletion. As an Async Sub it
    ''' cannot be awaited by a caller, so failures are turned into message boxes here.
    ''' </summary>
    Async Sub InstructionAsync()
        Dim fileName As String = "Instruction_Guestimate.pptx"
        ' The fixed file name means every run writes to the same temp path and replaces any
        ' earlier copy.
        Dim tempFilePath As String = Path.Combine(Path.GetTempPath(), fileName)
        Dim loadingScreen As New CCloading1 With {.LoadingMessage = "Opening..."}
        loadingScreen.Show()

        Try
            ' DownloadInstructionFileAsync rethrows on failure, so the Catch below can show the
            ' reason.
            Await DownloadInstructionFileAsync(tempFilePath)

            If System.IO.File.Exists(tempFilePath) Then
                ' Open in PowerPoint
                Dim psi As New ProcessStartInfo(tempFilePath) With {.UseShellExecute = True}
                Process.Start(psi)

                ' Wait briefly before deleting (give time for file to open)
                Dim deleteTask = Task.Run(Async Sub()
                                              Await Task.Delay(10000) ' wait 10 seconds
                                              Try
                                                  If File.Exists(tempFilePath) Then File.Delete(tempFilePath)
                                              Catch ex As Exception
                                                  Debug.WriteLine("Could not delete temp file: " & ex.Message)
                                              End Try
                                          End Sub)
            Else
                MessageBox.Show("The user manual could not be found after download.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            MessageBox.Show("The user manual could not be downloaded: " & ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally closes the loading window after both success and failure. It goes through
            ' the window's Dispatcher so the close runs on that window's own thread.
            loadingScreen?.Dispatcher.Invoke(Sub() loadingScreen.Close())
        End Try
    End Sub

    ''' <summary>
    ''' Streams one fixed object key from the configured bucket into localFilePath, creating or
    ''' truncating that file. Errors are logged to debug output and rethrown so the caller decides
    ''' how to report them.
    ''' </summary>
    Private Async Function DownloadInstructionFileAsync(localFilePath As String) As Task
        Try
            ' ForcePathStyle puts the bucket name in the URL path instead of as a host name prefix
            ' on ServiceURL.
            Dim config As New AmazonS3Config With {
            .ServiceURL = endpointUrl,
            .ForcePathStyle = True
        }

            Using client As New AmazonS3Client(accessKey, secretKey, config)
                Dim remoteFilePath = "Wellelin_Prod/AddIn_Files/Instruction_Guestimate.pptx"
                Dim request As New GetObjectRequest With {
                .BucketName = spaceName,
                .Key = remoteFilePath
            }

                ' The nested Using blocks dispose the file, the response stream and the response
                ' in reverse order. The file is therefore closed before InstructionAsync checks
                ' that it exists.
                Using response As GetObjectResponse = Await client.GetObjectAsync(request)
                    Using responseStream = response.ResponseStream
                        Using fileStream As New FileStream(localFilePath, FileMode.Create, FileAccess.Write)
                            Await responseStream.CopyToAsync(fileStream)
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Debug.WriteLine("Error downloading user manual: " & ex.Message)
            ' A bare Throw keeps the original stack trace for the caller.
            Throw
        End Try
    End Function
End Module
