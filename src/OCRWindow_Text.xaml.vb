' Lets the user drag out a screen region, sends the capture to the OpenAI chat completions API for
' text extraction, and delivers the reply to PowerPoint, Word or Notepad. BtnStart_Click drives
' the flow: CaptureImage returns a bitmap, RunOcrWithOpenAI encodes it as PNG and posts it with a
' prompt chosen by the output tag, and a Select Case hands the returned string to one send
' routine. Text targets write the reply as it is. Table targets split it into rows of cells,
' either through ParseSimpleTsv or, when it looks like Tesseract word-level TSV, through ParseTsv
' and BuildRowData. Window_Loaded fills the combo whose item Tag picks both the prompt and the
' destination.
Imports System.Drawing
Imports System.IO
Imports System.Net.Http
Imports System.Text.Json
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports ImageMagick
Imports ImageMagick.Formats
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Core
Imports MySql.Data.MySqlClient
Imports Newtonsoft.Json

Public Class OCRWindow_Text
    Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Dim defaultFolder As String = appData & "\Wellelin Inc\WellelinSetup\Resources\TessData\"
    Private Function CaptureImage() As Bitmap
        ' Shows the region-selection overlay modally and returns Nothing if the dialog does not
        ' return True. The caller owns the returned bitmap and must dispose it, as BtnStart_Click
        ' does in its Finally.
        Dim overlay As New ScreenCaptureOverlay()
        If overlay.ShowDialog() = True Then
            Dim region = overlay.SelectedRegion
            Dim bmp As New Bitmap(region.Width, region.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(New System.Drawing.Point(region.X, region.Y), System.Drawing.Point.Empty, region.Size)
            End Using
            Return bmp
        Else
            Return Nothing
        End If
    End Function


    Private Function BitmapToBytes(bmp As Bitmap) As Byte()
        Using bmpStream As New MemoryStream()
            ' PNG is used because RunOcrWithOpenAI labels the base64 payload as image/png in its
            ' data URL.
            bmp.Save(bmpStream, System.Drawing.Imaging.ImageFormat.Png)
            Return bmpStream.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Minimal shape of the chat completions reply: only choices, then message, then content are
    ''' mapped. Newtonsoft ignores every other JSON field during deserialization.
    ''' </summary>
    Private Class OpenAiResponse
        Public Property choices As Choice()
    End Class

    Private Class Choice
        Public Property message As Message
    End Class

    Private Class Message
        Public Property content As String
    End Class

    '========================================================================================
    ' 2) SEND TEXT TO POWERPOINT / WORD / CLIPBOARD (INSTEAD OF TABLES)
    '========================================================================================

    Private Sub SendToPowerPointTextMode(text As String)
        Dim app As PowerPoint.Application = Globals.ThisAddIn.Application
        ' Takes the slide shown in the active window directly and has none of the fallbacks
        ' SendToPowerPoint uses, so it needs an open window showing a slide.
        Dim slide As PowerPoint.Slide = app.ActiveWindow.View.Slide

        Dim targetPlaceholder As PowerPoint.Shape = Nothing
        ' Picks the first body or title placeholder in the slide's shape order. Whichever of the
        ' two comes first wins.
        For Each shp As PowerPoint.Shape In slide.Shapes
            If shp.Type = MsoShapeType.msoPlaceholder Then
                If shp.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderBody _
                    Or shp.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderTitle Then
                    targetPlaceholder = shp
                    Exit For
                End If
            End If
        Next

        If targetPlaceholder IsNot Nothing Then
            ' Replaces any existing text in the placeholder rather than appending to it.
            targetPlaceholder.TextFrame.TextRange.Text = text
        Else
            ' If no body/title placeholder found, add a textbox
            Dim newTextBox As PowerPoint.Shape = slide.Shapes.AddTextbox(
    Microsoft.Office.Core.MsoTextOrientation.msoTextOrientationHorizontal, 100, 100, 500, 300)
            newTextBox.TextFrame.TextRange.Text = text
        End If
    End Sub


    Private Sub SendToPowerPoint(tsvContent As String)
        Dim app As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim slide As PowerPoint.Slide

        ' Slide choice: in normal view the current slide is used; otherwise the first slide of the
        ' active presentation; if the presentation is empty, a blank slide is inserted at position
        ' 1.
        If app.ActiveWindow IsNot Nothing AndAlso app.ActiveWindow.View.Type = PowerPoint.PpViewType.ppViewNormal Then
            slide = app.ActiveWindow.View.Slide
        ElseIf app.ActivePresentation.Slides.Count > 0 Then
            slide = app.ActivePresentation.Slides(1)
        Else
            slide = app.ActivePresentation.Slides.Add(1, PowerPoint.PpSlideLayout.ppLayoutBlank)
        End If

        ' Decide parsing style:
        '  - If it looks like "Text\tNumber\tText", use ParseSimpleTsv (3-cell rows).
        '  - Otherwise, use Tesseract hOCR => ParseTsv => BuildRowData (dynamic columns).
        Dim rowData As List(Of List(Of String))

        ' Any tab with no "level" substring selects the three-column path. A reply that contains
        ' "level" anywhere, even inside a cell, goes down the Tesseract path instead.
        If tsvContent.Contains(vbTab) AndAlso Not tsvContent.Contains("level") Then
            ' Our custom TSV approach (3-col).
            rowData = ParseSimpleTsv(tsvContent)
        Else
            ' A real Tesseract hOCR TSV, which includes "level" or many columns.
            Dim words = ParseTsv(tsvContent)          ' parse "word" info from columns 11 of hOCR
            If words.Count = 0 Then
                System.Windows.MessageBox.Show("OCR detected no words to place on the slide.")
                Return
            End If
            ' Reaching BuildRowData only with a non-empty word list matters, because BuildRowData
            ' reads lineWords(0) of each group.
            rowData = BuildRowData(words)
        End If

        Dim rowCount As Integer = rowData.Count
        ' Rows can differ in length, so the table is sized to the widest row; cells beyond a
        ' shorter row's length stay empty.
        Dim colCount As Integer = rowData.Max(Function(r) r.Count)

        ' Insert table
        Dim shp As PowerPoint.Shape = slide.Shapes.AddTable(rowCount, colCount, 100, 100, 600, Math.Max(60, rowCount * 24))
        Dim tbl As PowerPoint.Table = shp.Table

        For i = 0 To rowData.Count - 1
            For j = 0 To rowData(i).Count - 1
                tbl.Cell(i + 1, j + 1).Shape.TextFrame.TextRange.Text = rowData(i)(j)
                ' Wrap and autosize settings are best effort: any error they raise is swallowed so
                ' the text already written to the cell is kept.
                Try
                    tbl.Cell(i + 1, j + 1).Shape.TextFrame.WordWrap = MsoTriState.msoTrue
                    tbl.Cell(i + 1, j + 1).Shape.TextFrame.AutoSize = PowerPoint.PpAutoSize.ppAutoSizeShapeToFitText
                Catch
                End Try
            Next
        Next
    End Sub

    ' ------------------------------------------------------------------------------------
    ' (4) SEND TO EXCEL
    ' ------------------------------------------------------------------------------------
    Private Sub SendToExcelFromTSV(tsvContent As String)
        ' Starts a new, visible Excel instance with a fresh workbook on every call instead of
        ' reusing an open one.
        Dim xlApp As New Excel.Application()
        xlApp.Visible = True
        Dim wb As Excel.Workbook = xlApp.Workbooks.Add()
        Dim ws As Excel.Worksheet = CType(wb.Sheets(1), Excel.Worksheet)

        Dim rowData As List(Of List(Of String))

        If tsvContent.Contains(vbTab) AndAlso Not tsvContent.Contains("level") Then
            ' Our custom TSV approach (3-col).
            rowData = ParseSimpleTsv(tsvContent)
        Else
            ' A real Tesseract hOCR TSV, which includes "level" or many columns.
            Dim words = ParseTsv(tsvContent)          ' parse "word" info from columns 11 of hOCR
            If words.Count = 0 Then
                System.Windows.MessageBox.Show("OCR detected no words to place in Excel.")
                Return
            End If
            rowData = BuildRowData(words)
        End If

        ' Fill cells
        For i = 0 To rowData.Count - 1
            For j = 0 To rowData(i).Count - 1
                ' Office cell indexes are 1-based, hence the +1 on both row and column.
                ws.Cells(i + 1, j + 1).Value = rowData(i)(j)
            Next
        Next
    End Sub

    ' ------------------------------------------------------------------------------------
    ' (5) SEND TO WORD
    ' ------------------------------------------------------------------------------------
    Private Sub SendToWord(tsvContent As String)
        ' Like the Excel path, this opens a new visible Word instance and document each time.
        Dim wordApp As New Word.Application()
        wordApp.Visible = True
        Dim doc As Word.Document = wordApp.Documents.Add()

        ' Decide parsing style
        Dim rowData As List(Of List(Of String))
        If tsvContent.Contains(vbTab) AndAlso Not tsvContent.Contains("level") Then
            rowData = ParseSimpleTsv(tsvContent)
        Else
            Dim words = ParseTsv(tsvContent)
            If words.Count = 0 Then
                ' In the Tesseract path with no words, the new document gets a placeholder message
                ' and no table is created.
                doc.Content.Text = "(OCR detected no words)"
                Return
            End If
            rowData = BuildRowData(words)
        End If

        Dim rowCount As Integer = rowData.Count
        Dim colCount As Integer = rowData.Max(Function(r) r.Count)

        ' Inserts the table at the very start of the new, empty document.
        Dim tbl As Word.Table = doc.Tables.Add(doc.Range(0, 0), rowCount, colCount)

        For i = 0 To rowData.Count - 1
            For j = 0 To rowData(i).Count - 1
                tbl.Cell(i + 1, j + 1).Range.Text = rowData(i)(j)
            Next
        Next
    End Sub

    Private Sub SendToWordTextMode(text As String)
        Dim wordApp As New Word.Application()
        wordApp.Visible = True
        Dim doc As Word.Document = wordApp.Documents.Add()

        ' Line endings are normalized to LF before splitting, so CRLF, lone CR and lone LF all
        ' count as a break.
        Dim formattedText = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        ' RemoveEmptyEntries drops blank lines, so paragraph gaps in the reply do not appear in
        ' the document.
        Dim lines = formattedText.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)

        For Each line In lines
            ' Each line is appended at the end of the document with its own CRLF, which gives one
            ' paragraph per line.
            doc.Content.InsertAfter(line & vbCrLf)
        Next
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        OutputCombo.Items.Clear()
        ' The Tag strings are what BtnStart_Click and RunOcrWithOpenAI switch on; PowerPoint is
        ' preselected so SelectedItem starts out non-null.
        OutputCombo.Items.Add(New ComboBoxItem With {
        .Content = "PowerPoint",
        .Tag = "ppt_text",
        .IsSelected = True
    })
        OutputCombo.Items.Add(New ComboBoxItem With {
        .Content = "Word",
        .Tag = "word_text"
    })
        OutputCombo.Items.Add(New ComboBoxItem With {
        .Content = "Notepad",
        .Tag = "clipboard_text"
    })
    End Sub

    ' ---------------------------------------------------------------------------
    ' 1) PARSE TESSERACT'S hOCR TSV
    '    We skip row 0 (the header line labeled "level\tpage_num\t...\ttext").
    '    Each row i >= 1 has columns:
    '       [0]=level, [1]=page_num, [2]=block_num, [3]=par_num, [4]=line_num,
    '       [5]=word_num, [6]=left, [7]=top, [8]=width, [9]=height, [10]=conf,
    '       [11]=text
    ' ---------------------------------------------------------------------------
    Private Function ParseTsv(tsvContent As String) _
        As List(Of Tuple(Of Integer, Integer, String, Integer))

        '  Item1 = Left
        '  Item2 = Top
        '  Item3 = Word text
        '  Item4 = Word width

        Dim result As New List(Of Tuple(Of Integer, Integer, String, Integer))

        ' Each line in hOCR TSV
        Dim lines() As String = tsvContent.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)

        ' Skip row 0 => the header "level\tpage_num\t..."
        For Each line As String In lines.Skip(1)
            ' Rows with 11 or fewer columns, or with a blank text column, are skipped. These cover
            ' Tesseract's page, block, paragraph and line rows, which carry no word text.
            Dim parts() As String = line.Split(vbTab)
            If parts.Length > 11 Then
                Dim wordStr As String = parts(11)
                If Not String.IsNullOrWhiteSpace(wordStr) Then
                    ' Integer.Parse throws on a non-numeric coordinate; from the send routines
                    ' that exception reaches the catch in BtnStart_Click and is shown as "OCR
                    ' failed".
                    Dim leftPos As Integer = Integer.Parse(parts(6))
                    Dim topPos As Integer = Integer.Parse(parts(7))
                    Dim wordW As Integer = Integer.Parse(parts(8))  ' width
                    result.Add(Tuple.Create(leftPos, topPos, wordStr, wordW))
                End If
            End If
        Next

        Return result
    End Function

    ' ---------------------------------------------------------------------------
    ' 2) BUILD ROW DATA GROUPED BY TOP Y & X SORTING
    '    - Group by top/20 => one "virtual" row if they're within 20px
    '    - Sort lines, then sort words by left
    '    - Insert them with dynamic columns
    ' ---------------------------------------------------------------------------
    Private Function BuildRowData(words As List(Of Tuple(Of Integer, Integer, String, Integer))) _
    As List(Of List(Of String))

        ' Words are bucketed by Math.Round(top / 20). For example, tops 41 and 49 give 2.05 and
        ' 2.45, both rounding to 2, so they share a row; tops 38 and 52 give 2 and 3 and land in
        ' different rows. Math.Round rounds halves to even, so 50 gives 2 and 70 gives 4.
        Dim grouped = words.GroupBy(Function(w) Math.Round(w.Item2 / 20.0))

        Dim rowList As New List(Of List(Of String))

        For Each lineGroup In grouped.OrderBy(Function(g) g.Key)
            ' Within a row the words are ordered left to right by their left edge.
            Dim lineWords = lineGroup.OrderBy(Function(w) w.Item1).ToList()

            Dim thisRow As New List(Of String)
            Dim accum As String = lineWords(0).Item3
            ' Tracks the right edge of the previous word so the horizontal gap to the next word
            ' can be measured.
            Dim lastRight As Integer = lineWords(0).Item1 + lineWords(0).Item4

            For i = 1 To lineWords.Count - 1
                Dim w As Tuple(Of Integer, Integer, String, Integer) = lineWords(i)
                Dim gap As Integer = w.Item1 - lastRight
                ' A gap under 20 pixels joins the word into the current cell; a wider gap starts a
                ' new cell. For example, a word at left 100 with width 40 ends at 140: a next word
                ' at 155 (gap 15) joins it, while one at 170 (gap 30) opens a new column.
                If gap < 20 Then
                    accum &= " " & w.Item3
                Else
                    thisRow.Add(accum)
                    accum = w.Item3
                End If
                lastRight = w.Item1 + w.Item4
            Next

            ' The last accumulated cell is flushed after the loop, so every row has at least one
            ' cell.
            thisRow.Add(accum)
            rowList.Add(thisRow)
        Next

        Return rowList
    End Function

    ' ---------------------------------------------------------------------------
    ' 3) PARSE SIMPLE TSV WITHOUT HEADER (TAB SEPARATED)
    '    If you ask GPT for "Text\tNumber\tText," you can parse each row easily:
    '    e.g. "Alice\t29\tNew York"
    ' ---------------------------------------------------------------------------
    Private Function ParseSimpleTsv(tsvContent As String) As List(Of List(Of String))
        ' This is for a custom TSV format:
        '   Column1\tColumn2\tColumn3...
        '   e.g. "Name\tAge\tCity"
        Dim lines() As String = tsvContent.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim result As New List(Of List(Of String))

        For Each line In lines
            ' Potentially skip the first row if it's a header, but we assume GPT doesn't include a header.
            Dim cells = line.Split(vbTab).ToList()
            result.Add(cells)
        Next
        Return result
    End Function


    Private Sub Grid_MouseDown(sender As Object, e As MouseButtonEventArgs)
        ' Lets the borderless window be moved by dragging with the left mouse button.
        If e.LeftButton = MouseButtonState.Pressed Then Me.DragMove()
    End Sub
    Private Sub Btn_Close_Click(sender As Object, e As RoutedEventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub
    Private Sub BtnClose2_Click(sender As Object, e As RoutedEventArgs) Handles BtnClose2.Click
        Me.Close()
    End Sub

    Private Async Sub BtnStart_Click(sender As Object, e As RoutedEventArgs) Handles BtnStart.Click
        Dim ocrLanguage As String = "eng"
        Dim selectedItem As ComboBoxItem = CType(OutputCombo.SelectedItem, ComboBoxItem)
        ' The Tag of the selected combo item drives both the prompt wording and the destination
        ' chosen below.
        Dim outputTarget As String = selectedItem.Tag.ToString()

        Dim bmp As Bitmap = CaptureImage()
        If bmp IsNot Nothing Then
            ' The loading window is shown only after a region has been captured, so cancelling the
            ' overlay does nothing further.
            Dim loading As New CCloading1
            loading.LoadingMessage = "Scanning"
            loading.Show()

            Try
                ' Get OCR output from OpenAI
                Dim ocrText As String
                If outputTarget.Contains("table") Then
                    ' Both branches make the same call; RunOcrWithOpenAI itself chooses the prompt
                    ' from the tag.
                    ocrText = Await RunOcrWithOpenAI(bmp, outputTarget)
                Else
                    ocrText = Await RunOcrWithOpenAI(bmp, outputTarget)
                End If

                Select Case outputTarget
                    Case "ppt_table"
                        SendToPowerPoint(ocrText)

                    Case "excel_table"
                        SendToExcelFromTSV(ocrText)
                    Case "word_table"
                        SendToWord(ocrText)

                    Case "ppt_text"
                        SendToPowerPointTextMode(ocrText)

                    Case "word_text"
                        SendToWordTextMode(ocrText)

                    Case "clipboard_text"
                        System.Windows.Clipboard.SetText(ocrText)
                        ' Puts the reply on the clipboard, launches Notepad, waits until it is
                        ' ready for input, then sends Ctrl+V. The keystroke goes to whichever
                        ' window has focus at that moment.
                        Dim clipProc As New Process()
                        clipProc.StartInfo.FileName = "notepad.exe"
                        clipProc.Start()
                        clipProc.WaitForInputIdle()
                        System.Windows.Forms.SendKeys.SendWait("^v")

                End Select
                ' Reached only if the request and the output step succeed.
                loading.Close()
                ' The OCR window closes only after a successful request and delivery. On an
                ' exception the window stays open and the error message is shown instead.
                Me.Close()
            Catch ex As Exception
                loading.Close()
                System.Windows.MessageBox.Show("OCR failed: " & ex.Message)
            Finally
                ' The captured bitmap is released whether the request succeeded or failed.
                bmp.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Returns the trimmed text of the first choice, or the literal "(No OCR text found)" when the
    ''' reply has no choices. Non-success HTTP statuses throw instead of returning.
    ''' </summary>
    Public Async Function RunOcrWithOpenAI(bmp As Bitmap, outputTarget As String) As Task(Of String)
        ' 1) Force TLS1.2 (prevents SSL handshake errors)
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        ' 2) Convert the Bitmap to PNG bytes
        Dim bitmapBytes = BitmapToBytes(bmp)

        ' 3) Prepare an HttpClient
        Using client As New HttpClient()
            ' The usual "Authorization" header with your key
            client.DefaultRequestHeaders.Add("Authorization", $"Bearer {GlobalData.OpenAIKey}")

            ' 4) Switch logic based on outputTarget
            '    If it's "table", we ask GPT for TSV output
            '    Otherwise (text), we ask GPT for normal plain text
            Dim promptText As String
            ' The check is case-insensitive. Table tags ask for bare TSV, which contains tabs and
            ' is therefore parsed by ParseSimpleTsv in the send routines.
            If outputTarget.ToLower().Contains("table") Then
                promptText = "Extract the table from this image and return it as plain tab-separated values (TSV). Rows should be separated by newline, columns separated by tabs. No extra commentary."
            Else
                promptText = "Please extract all readable text from this image."
            End If

            ' 5) Build the request body
            Dim requestBody = New With {
            .model = "gpt-4o-mini",
            .messages = New Object() {
                New With {
                    .role = "user",
                    .content = New Object() {
                        New With {.type = "text", .text = promptText},
                        New With {.type = "image_url", .image_url = New With {.url = "data:image/png;base64," & Convert.ToBase64String(bitmapBytes)}}
                    }
                }
            }
        }

            Dim requestJson = JsonConvert.SerializeObject(requestBody)
            Dim content = New StringContent(requestJson, System.Text.Encoding.UTF8, "application/json")

            ' 6) POST to OpenAI
            Dim response = Await client.PostAsync("https://api.openai.com/v1/chat/completions", content)
            ' Throws HttpRequestException on any non-2xx status, which BtnStart_Click catches and
            ' reports.
            response.EnsureSuccessStatusCode()

            ' 7) Parse response
            Dim jsonResponse = Await response.Content.ReadAsStringAsync()
            Dim parsedResponse = JsonConvert.DeserializeObject(Of OpenAiResponse)(jsonResponse)

            If parsedResponse.choices IsNot Nothing AndAlso parsedResponse.choices.Length > 0 Then
                ' Only the first choice is used, and Trim strips the leading and trailing
                ' whitespace or newlines that would otherwise add empty rows or lines.
                Return parsedResponse.choices(0).message.content.Trim()
            Else
                Return "(No OCR text found)"
            End If
        End Using
    End Function

End Class
