Imports System.IO
Imports Newtonsoft.Json
Imports System.Net
Imports System.Net.Http
Imports System.Threading.Tasks
Imports Newtonsoft.Json.Linq
Imports System.Windows
Imports Microsoft.Office.Interop.PowerPoint


''' <summary>
''' A WPF dialog for a PowerPoint add-in that translates slide text through an HTTP translation
''' service and marks the results with a red label. The OK handler maps the chosen language name to
''' a code and passes it, with the chosen scope, to UpdateSlideTextAsync. That method either copies
''' the whole presentation to a new file or duplicates the current slide, then walks every shape
''' through ProcessShapeAsync. ProcessShapeAsync recurses into groups and hands text frames and
''' table cells to TranslateTextFrameAsync. TranslateTextFrameAsync sends one paragraph at a time
''' through CallTranslateAPIAsync and TranslateTextAsync. Errors are mostly logged with Debug.Print,
''' so one failing shape or paragraph does not stop the rest.
''' </summary>
Public Class TranslateUI


    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' WPF's DragMove only works while the left button is down, so the check lets the user drag the
    ''' borderless window by its grid without a stray right-click causing an error.
    ''' </summary>
    Private Sub Grid_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        If e.LeftButton = System.Windows.Input.MouseButtonState.Pressed Then Me.DragMove()
    End Sub

    ''' <summary>
    ''' Adds the same 150 by 50 point red banner at (10, 10) as AddTranslatedLabel, but catches and
    ''' logs its own errors, so one slide that cannot take the label does not end the
    ''' whole-presentation loop.
    ''' </summary>
    Private Sub AddTranslatedLabel_AllPresentation(slide As Slide)
        Try
            Dim MARGIN As Single = 5.0
            Dim LEFT As Single = 10.0
            Dim TOP As Single = 10.0
            Dim WIDTH As Single = 150.0
            Dim HEIGHT As Single = 50.0

            Dim labelShape As Microsoft.Office.Interop.PowerPoint.Shape = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, LEFT, TOP, WIDTH, HEIGHT)
            With labelShape.TextFrame
                ' Auto-sizing is turned off on both TextFrame and TextFrame2 so the rectangle
                ' keeps its fixed size whatever the text length.
                .AutoSize = PpAutoSize.ppAutoSizeNone
                .WordWrap = MsoTriState.msoTrue
                .TextRange.Text = "Translated Slide"
                .MarginLeft = MARGIN
                .MarginTop = MARGIN
                .MarginRight = MARGIN
                .MarginBottom = MARGIN
                .TextRange.Font.Size = 14.0
                .TextRange.Font.Name = "Visby CF Bold"
                .TextRange.Font.Color.RGB = RGB(255, 255, 255)
                .TextRange.Font.Bold = MsoTriState.msoFalse
                .TextRange.ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
                .VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
                .TextRange.ParagraphFormat.SpaceAfter = 0.0
                .TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
            End With
            labelShape.TextFrame2.AutoSize = MsoAutoSize.msoAutoSizeNone
            With labelShape
                .Fill.ForeColor.RGB = RGB(255, 0, 0)
                .Line.Visible = MsoTriState.msoFalse
            End With
        Catch ex As Exception
            Debug.Print("Error adding translated label: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the whole-presentation variant, this version has no Try block, so a failure here
    ''' reaches the catch in UpdateSlideTextAsync and makes the slide translation report failure.
    ''' </summary>
    Private Sub AddTranslatedLabel(slide As Slide)
        Dim POWER_APP As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
        Dim MARGIN As Single = 5.0
        Dim LEFT As Single = 10.0
        Dim TOP As Single = 10.0
        Dim WIDTH As Single = 150.0
        Dim HEIGHT As Single = 50.0

        Dim labelShape As Microsoft.Office.Interop.PowerPoint.Shape = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, LEFT, TOP, WIDTH, HEIGHT)
        With labelShape.TextFrame
            .AutoSize = PpAutoSize.ppAutoSizeNone
            .WordWrap = MsoTriState.msoTrue
            .TextRange.Text = "Translated Slide"
            .MarginLeft = MARGIN
            .MarginTop = MARGIN
            .MarginRight = MARGIN
            .MarginBottom = MARGIN
            .TextRange.Font.Size = 14.0
            .TextRange.Font.Name = "Visby CF Bold"
            .TextRange.Font.Color.RGB = RGB(255, 255, 255)
            .TextRange.Font.Bold = MsoTriState.msoFalse
            .TextRange.ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
            .VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
            .TextRange.ParagraphFormat.SpaceAfter = 0.0
            .TextRange.ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        End With
        labelShape.TextFrame2.AutoSize = MsoAutoSize.msoAutoSizeNone
        With labelShape
            .Fill.ForeColor.RGB = RGB(255, 0, 0)
            .Line.Visible = MsoTriState.msoFalse
        End With
        ' The shape's COM reference is released once formatting is done; the slide still owns the
        ' shape, so it stays on the slide.
        System.Runtime.InteropServices.Marshal.ReleaseComObject(labelShape)
    End Sub

    ''' <summary>
    ''' Returns True at the first shape or table cell whose text is not just whitespace, and False
    ''' when none is found or when any COM call throws.
    ''' </summary>
    Private Function SlideHasTranslatableText(slide As Slide) As Boolean
        Try
            For Each shape As Microsoft.Office.Interop.PowerPoint.Shape In slide.Shapes
                If shape.HasTextFrame = MsoTriState.msoTrue AndAlso shape.TextFrame.HasText = MsoTriState.msoTrue Then
                    If Not String.IsNullOrWhiteSpace(shape.TextFrame.TextRange.Text) Then
                        Return True
                    End If
                End If
                ' A shape can pass the text-frame test and still be checked here, so a table is
                ' scanned cell by cell, with 1-based row and column indexes as PowerPoint
                ' requires.
                If shape.HasTable = MsoTriState.msoTrue Then
                    Dim table = shape.Table
                    For rowIndex As Integer = 1 To table.Rows.Count
                        For colIndex As Integer = 1 To table.Columns.Count
                            Dim cell = table.Cell(rowIndex, colIndex)
                            If cell.Shape.HasTextFrame = MsoTriState.msoTrue AndAlso
                               cell.Shape.TextFrame.HasText = MsoTriState.msoTrue Then
                                If Not String.IsNullOrWhiteSpace(cell.Shape.TextFrame.TextRange.Text) Then
                                    Return True
                                End If
                            End If
                        Next
                    Next
                End If
            Next
        Catch ex As Exception
            Debug.Print("Error checking slide for text: " & ex.Message)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Call DeepL API asynchronously and return
    ''' the translated string. 
    ''' </summary>
    Public Async Function CallTranslateAPIAsync(ByVal Text As String, ByVal targetLanguage As String) As Task(Of String)
        Try
            ' Any failure leaves the caller with usable text: cancellation gives a fixed message
            ' and every other exception, including a bad response format, gives back the
            ' untranslated input.
            Return Await TranslateTextAsync(Text, targetLanguage)

        Catch ocEx As OperationCanceledException
            Return "Translation Canceled"
        Catch ex As Exception
            Return Text
        End Try
    End Function

    ''' <summary>
    ''' Posts the text and target code as JSON and returns the "text" fields of the reply's
    ''' "translations" array joined by single spaces; for example,
    ''' [{"text":"Hallo"},{"text":"Welt"}] becomes "Hallo Welt".
    ''' </summary>
    Public Async Function TranslateTextAsync(text As String, targetLanguage As String) As Task(Of String)
        Try
            ' List of translations
            Dim translatedTexts As New List(Of String)

            ' API endpoint URL
            Dim endpoint = "http://203.0.113.10:8000/api/translate"
            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(endpoint)
            request.Method = "POST"
            request.ContentType = "application/json"

            ' Prepare the request data
            Dim data As New Dictionary(Of String, Object) From {
        {"text", text},
        {"target_lang", targetLanguage}
    }
            ' The body has the form {"text": ..., "target_lang": ...}; an unmatched language
            ' reaches this point as the code "Unknown".
            Dim json = JsonConvert.SerializeObject(data)

            ' Send the request
            Using writer = New StreamWriter(Await request.GetRequestStreamAsync)
                writer.Write(json)
                writer.Flush()
            End Using

            ' Wait for the response
            Dim response As System.Net.HttpWebResponse = Await request.GetResponseAsync
            Using reader = New StreamReader(response.GetResponseStream)
                Dim responseBody = Await reader.ReadToEndAsync

                ' Parse the JSON 
                Dim jsonResponse = JObject.Parse(responseBody)

                If jsonResponse("translations") IsNot Nothing AndAlso jsonResponse("translations").HasValues Then
                    Dim translationsArray = jsonResponse("translations")
                    ' Items without a "text" field are skipped, so an array whose items all lack
                    ' it yields an empty string instead of an error.
                    For Each translationItem As JObject In translationsArray
                        If translationItem("text") IsNot Nothing Then
                            translatedTexts.Add(translationItem("text").ToString())
                        End If
                    Next

                    Return String.Join(" ", translatedTexts)
                Else
                    ' A missing or empty "translations" array is turned into an exception, which
                    ' CallTranslateAPIAsync converts into the original text.
                    Throw New Exception("Unexpected DeepL response format.")
                End If
            End Using

        Catch ex As Exception
            ' The caller falls back to the original text.
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Shows the loading window and closes this dialog before the slow work starts, then waits for
    ''' the whole translation and reports the outcome in a message box.
    ''' </summary>
    Private Async Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click
        Dim Loading As New CCloading1
        Loading.LoadingMessage = "Translating"
        Loading.Show()
        Me.Close()
        ' Selected options
        Dim selectedLanguage As String = String.Empty
        Dim targetLanguage As String = String.Empty
        Dim selectedAction As String = String.Empty


        If cmbTranslate.SelectedItem IsNot Nothing Then
            selectedLanguage = CType(cmbTranslate.SelectedItem, System.Windows.Controls.ComboBoxItem).Content.ToString()
        End If

        ' What to translate options
        If RBPresentation.IsChecked.GetValueOrDefault Then
            ' The radio buttons' Tag values must match the Case labels in UpdateSlideTextAsync,
            ' "PresentationValue" and "SelectedSlidesValue"; with neither checked, selectedAction
            ' stays empty and that method returns True without changing anything.
            selectedAction = RBPresentation.Tag.ToString()
        ElseIf RBSelectedSlide.IsChecked.GetValueOrDefault Then
            selectedAction = RBSelectedSlide.Tag.ToString
        End If

        ' Display names from the combo box map to uppercase language codes, for example "English
        ' (British)" to "EN-GB" and "Norwegian (Bokmål)" to "NB"; the strings must match the combo
        ' items exactly.
        Select Case selectedLanguage
            Case "Arabic"
                targetLanguage = "AR"
            Case "Bulgarian"
                targetLanguage = "BG"
            Case "Czech"
                targetLanguage = "CS"
            Case "Danish"
                targetLanguage = "DA"
            Case "Dutch"
                targetLanguage = "NL"
            Case "English (American)"
                targetLanguage = "EN-US"
            Case "English (British)"
                targetLanguage = "EN-GB"
            Case "Estonian"
                targetLanguage = "ET"
            Case "Finnish"
                targetLanguage = "FI"
            Case "French"
                targetLanguage = "FR"
            Case "German"
                targetLanguage = "DE"
            Case "Greek"
                targetLanguage = "EL"
            Case "Hungarian"
                targetLanguage = "HU"
            Case "Indonesian"
                targetLanguage = "ID"
            Case "Italian"
                targetLanguage = "IT"
            Case "Japanese"
                targetLanguage = "JA"
            Case "Korean"
                targetLanguage = "KO"
            Case "Latvian"
                targetLanguage = "LV"
            Case "Lithuanian"
                targetLanguage = "LT"
            Case "Norwegian (Bokmål)"
                targetLanguage = "NB"
            Case "Polish"
                targetLanguage = "PL"
            Case "Portuguese"
                targetLanguage = "PT"
            Case "Portuguese (Brazilian)"
                targetLanguage = "PT-BR"
            Case "Romanian"
                targetLanguage = "RO"
            Case "Russian"
                targetLanguage = "RU"
            Case "Slovak"
                targetLanguage = "SK"
            Case "Slovenian"
                targetLanguage = "SL"
            Case "Spanish"
                targetLanguage = "ES"
            Case "Swedish"
                targetLanguage = "SV"
            Case "Turkish"
                targetLanguage = "TR"
            Case "Ukrainian"
                targetLanguage = "UK"
            Case Else
                targetLanguage = "Unknown"
        End Select

        ' Update slide text based on the selected action
        Dim translationsuccessful As Boolean = Await UpdateSlideTextAsync(targetLanguage, selectedAction)
        ' The loading window closes only after UpdateSlideTextAsync finishes, whether it succeeded
        ' or not, because that method catches its own exceptions.
        Loading.Close()
        ' Check if the translation was successful
        If translationsuccessful Then
            System.Windows.MessageBox.Show("Translation completed successfully!")
        Else
            System.Windows.MessageBox.Show("Translation failed or was skipped due to missing shapes or text.",
            "Translation Skipped", MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the chosen scope was processed and False when the slide has no text,
    ''' duplication yields no slide, or any exception escapes the per-shape handlers.
    ''' </summary>
    Private Async Function UpdateSlideTextAsync(targetLanguage As String, selectedAction As String) As Task(Of Boolean)
        Dim POWER_APP As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
        Dim TRANSLATED_PRESENTATION As Presentation
        Try
            Select Case selectedAction
                Case "PresentationValue"
                    ' Save the current presentation with a new name prefixed by 'Translated_'
                    Dim sourcePresentation = POWER_APP.ActivePresentation
                    Dim currentFilePath As String = sourcePresentation.FullName
                    Dim fileDirectory As String = System.IO.Path.GetDirectoryName(currentFilePath)
                    Dim fileNameWithoutExtension As String = System.IO.Path.GetFileNameWithoutExtension(currentFilePath)
                    ' The copy goes into the source file's folder as "Translated_" plus the base
                    ' name with a .pptx extension, so "Q1.pptm" becomes "Translated_Q1.pptx".
                    Dim newFilePath As String = System.IO.Path.Combine(fileDirectory, String.Format("Translated_{0}.pptx", fileNameWithoutExtension))

                    ' Save the translated presentation as a new file
                    sourcePresentation.SaveCopyAs(newFilePath, PpSaveAsFileType.ppSaveAsDefault, MsoTriState.msoTriStateMixed)
                    ' The copy is opened read-write, as a titled file and in its own window, so
                    ' all edits land on the copy and the source presentation is left as it was.
                    TRANSLATED_PRESENTATION = POWER_APP.Presentations.Open(newFilePath, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue)

                    For Each translatedSlide As Slide In TRANSLATED_PRESENTATION.Slides
                        ' The VB For loop reads Shapes.Count once, before the label is added, so
                        ' the label added afterwards is never sent for translation.
                        For shapeIndex As Integer = 1 To translatedSlide.Shapes.Count
                            Await ProcessShapeAsync(translatedSlide.Shapes(shapeIndex), targetLanguage)
                        Next
                        AddTranslatedLabel_AllPresentation(translatedSlide)
                    Next

                Case "SelectedSlidesValue"
                    Dim selectedSlide As Slide = CType(POWER_APP.ActiveWindow.View.Slide, Slide)
                    ' Empty slides and slides without visible text are rejected before any
                    ' duplicate is made, so no untranslated copy is left behind.
                    If selectedSlide.Shapes.Count = 0 OrElse Not SlideHasTranslatableText(selectedSlide) Then
                        MsgBox("The selected slide does not contain any text or table text to translate.", MsgBoxStyle.OkOnly, "Translation Skipped")
                        Return False
                    End If

                    ' Create a duplicate of the selected slide
                    Dim duplicatedSlideRange As SlideRange = selectedSlide.Duplicate
                    ' A short pause follows the duplication before the new slide is used.
                    Await Task.Delay(200)

                    If duplicatedSlideRange IsNot Nothing AndAlso duplicatedSlideRange.Count > 0 Then
                        ' Duplicate returns a range whose first item is the new copy, which
                        ' PowerPoint inserts after the source slide; the view then jumps to it so
                        ' the user watches it change.
                        Dim duplicatedSlide As Slide = duplicatedSlideRange(1)
                        POWER_APP.ActiveWindow.View.GotoSlide(duplicatedSlide.SlideIndex)
                        For shapeIndex As Integer = 1 To duplicatedSlide.Shapes.Count
                            Await ProcessShapeAsync(duplicatedSlide.Shapes(shapeIndex), targetLanguage)
                        Next

                        AddTranslatedLabel(duplicatedSlide)
                    Else
                        Debug.Print("Error: Slide duplication failed.")
                        Return False
                    End If

                Case Else
                    Return True
            End Select

            Return True

        Catch ex As Exception
            Debug.Print("Error processing slides: " & ex.Message)
            Return False
        End Try
    End Function

    Private Async Function ProcessShapeAsync(shape As Microsoft.Office.Interop.PowerPoint.Shape, targetLanguage As String) As Task
        Try
            ' Groups are checked first and their items processed recursively, so text inside
            ' nested groups is reached at any depth.
            If shape.Type = MsoShapeType.msoGroup Then
                ' Handle grouped shapes
                For Each subShape As Microsoft.Office.Interop.PowerPoint.Shape In shape.GroupItems
                    Await ProcessShapeAsync(subShape, targetLanguage)
                Next
            ElseIf shape.HasTextFrame = MsoTriState.msoTrue AndAlso shape.TextFrame.HasText = MsoTriState.msoTrue Then
                ' Handle individual shape text with formatting preservation
                Await TranslateTextFrameAsync(shape.TextFrame, targetLanguage)
            ElseIf shape.HasTable = MsoTriState.msoTrue Then
                ' Handle shape tables
                Await TranslateTableAsync(shape.Table, targetLanguage)
            End If
        Catch ex As Exception
            ' Logging here instead of rethrowing lets the caller's loop carry on with the next
            ' shape.
            Debug.Print("Error processing shape: " & ex.Message)
        End Try
    End Function

    Private Async Function TranslateTextFrameAsync(textFrame As Microsoft.Office.Interop.PowerPoint.TextFrame, targetLanguage As String) As Task
        Dim textRange As Microsoft.Office.Interop.PowerPoint.TextRange = textFrame.TextRange
        ' Paragraphs(-1, -1) returns every paragraph, and its count fixes the loop length before
        ' any text is replaced.
        Dim totalParagraphs As Integer = textRange.Paragraphs(-1, -1).Count

        For i As Integer = 1 To totalParagraphs
            Dim paragraphRange As Microsoft.Office.Interop.PowerPoint.TextRange = textRange.Paragraphs(i, -1)
            ' Bullet type, character, size and indent level are captured before the text is
            ' replaced so they can be reapplied afterwards, keeping list formatting on the new
            ' text.
            Dim hasBullet As Boolean = paragraphRange.ParagraphFormat.Bullet.Type <> PpBulletType.ppBulletNone
            Dim bulletType As PpBulletType = paragraphRange.ParagraphFormat.Bullet.Type
            Dim bulletChar As String = ""
            Dim bulletSize As Single = 0
            Dim indentLevel As Integer = paragraphRange.IndentLevel

            If hasBullet Then
                bulletChar = paragraphRange.ParagraphFormat.Bullet.Character
                bulletSize = paragraphRange.ParagraphFormat.Bullet.RelativeSize
            End If

            ' Trim strips the trailing carriage return along with spaces, so for "Hello" + vbCr
            ' the service gets "Hello", and a reply of "Hallo" is written back as "Hallo" + vbCr.
            Dim originalText As String = paragraphRange.Text.Trim()
            ' Blank or whitespace-only paragraphs are skipped entirely, saving a service call and
            ' leaving them as they were.
            If Not String.IsNullOrEmpty(originalText) Then
                ' Translate the text
                Dim translatedText As String = Await CallTranslateAPIAsync(originalText, targetLanguage)
                ' Keep the paragraph break that the trimmed translation lacks.
                paragraphRange.Text = translatedText & If(paragraphRange.Text.EndsWith(vbCr), vbCr, "")

                If hasBullet Then
                    paragraphRange.ParagraphFormat.Bullet.Type = bulletType
                    paragraphRange.ParagraphFormat.Bullet.Character = bulletChar
                    paragraphRange.ParagraphFormat.Bullet.RelativeSize = bulletSize
                    paragraphRange.IndentLevel = indentLevel
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Each cell with visible text is translated in place through TranslateTextFrameAsync, so cell
    ''' paragraphs get the same bullet and line-break handling as ordinary text boxes.
    ''' </summary>
    Private Async Function TranslateTableAsync(table As Microsoft.Office.Interop.PowerPoint.Table, targetLanguage As String) As Task
        Try
            For rowIndex As Integer = 1 To table.Rows.Count
                For colIndex As Integer = 1 To table.Columns.Count
                    Dim cell As Microsoft.Office.Interop.PowerPoint.Cell = table.Cell(rowIndex, colIndex)
                    If cell.Shape.HasTextFrame = MsoTriState.msoTrue AndAlso cell.Shape.TextFrame.HasText = MsoTriState.msoTrue Then
                        If Not String.IsNullOrWhiteSpace(cell.Shape.TextFrame.TextRange.Text) Then
                            Await TranslateTextFrameAsync(cell.Shape.TextFrame, targetLanguage)
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            ' One cell that throws ends the scan of the rest of this table, but the error is
            ' logged and not passed on, so the other shapes on the slide are still processed.
            Debug.Print("Error processing table: " & ex.Message)
        End Try
    End Function
End Class
