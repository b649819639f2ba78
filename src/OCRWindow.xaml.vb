' Captures a screen region the user selects, sends it as a PNG to a chat-completion vision API,
' and places the returned text in PowerPoint, Excel, Word or Notepad. BtnStart_Click drives the
' flow: CaptureImage, then RunOcrWithOpenAI, then the Send routine chosen by the Tag of the
' selected OutputCombo item, which Window_Loaded fills. Each table routine turns the reply into
' rows in one of two ways. A plain tab-separated grid goes through ParseSimpleTsv. A Tesseract TSV
' goes through ParseTsv and then BuildRowData, which groups words into rows and cells by their
' pixel positions. The same Tag string also picks the prompt, so tags containing "table" ask for
' TSV.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Word
Imports Newtonsoft.Json
Imports System.Drawing.Imaging
Imports System.Net.Http
Imports System.Text
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing
Imports System.Net
Imports System.Threading.Tasks
Imports System.Text.Json

Public Class OCRWindow
    ''' <summary>
    ''' Per-user local application data folder, used as the root of defaultFolder.
    ''' </summary>
    Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Dim defaultFolder As String = appData & "\Wellelin Inc\WellelinSetup\Resources\TessData\"
    ''' <summary>
    ''' Shows the selection overlay modally and returns Nothing when the dialog is not confirmed.
    ''' Otherwise it copies exactly the selected screen rectangle into a new bitmap that the caller
    ''' must dispose.
    ''' </summary>
    Private Function CaptureImage() As Bitmap
        Dim overlay As New ScreenCaptureOverlay()
        If overlay.ShowDialog() = True Then
            Dim selection As System.Drawing.Rectangle = overlay.SelectedRegion
            Dim bmp As New Bitmap(selection.Width, selection.Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.CopyFromScreen(New System.Drawing.Point(selection.X, selection.Y), Drawing.Point.Empty, selection.Size)
            End Using
            Return bmp
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Encodes as PNG so the bytes match the "data:image/png;base64" URL built in RunOcrWithOpenAI.
    ''' </summary>
    Private Function BitmapToBytes(bmp As Bitmap) As Byte()
        Using ms As New MemoryStream()
            bmp.Save(ms, ImageFormat.Png)
            Return ms.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Writes the text into the first body or title placeholder on the current slide, replacing
    ''' what it held, and falls back to a new 500x300 point text box at (100,100).
    ''' </summary>
    Private Sub SendToPowerPointTextMode(text As String)
        Dim ppt As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim slide As Slide = ppt.ActiveWindow.View.Slide
        Dim targetShape As PowerPoint.Shape = Nothing
        For Each shape As PowerPoint.Shape In slide.Shapes
            If shape.Type = MsoShapeType.msoPlaceholder Then
                If shape.PlaceholderFormat.Type = PpPlaceholderType.ppPlaceholderBody _
                Or shape.PlaceholderFormat.Type = PpPlaceholderType.ppPlaceholderTitle Then
                    targetShape = shape
                    Exit For
                End If
            End If
        Next
        If targetShape IsNot Nothing Then
            targetShape.TextFrame.TextRange.Text = text
        Else
            'Add manually if no placeholder found
            Dim textBox As PowerPoint.Shape = slide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 100, 100, 500, 300)
            textBox.TextFrame.TextRange.Text = text
        End If

    End Sub
    ''' <summary>
    ''' Chooses a slide in one of three ways: the visible slide when a window is in normal view,
    ''' otherwise the first slide, or a new blank slide when the presentation is empty.
    ''' </summary>
    Private Sub SendToPowerPoint(tsvContent As String)
        Dim ppt As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim slide As Slide
        'Add slide if needed
        If ppt.ActiveWindow IsNot Nothing AndAlso ppt.ActiveWindow.View.Type = PpViewType.ppViewNormal Then
            slide = ppt.ActiveWindow.View.Slide
        Else
            If ppt.ActivePresentation.Slides.Count > 0 Then
                slide = ppt.ActivePresentation.Slides(1)
            Else
                slide = ppt.ActivePresentation.Slides.Add(1, PpSlideLayout.ppLayoutBlank)
            End If
        End If

        Dim rowData As List(Of List(Of String))


        ' Any reply that does not start with the Tesseract header "level<TAB>" is read as a plain
        ' grid, a single column included. An empty reply or a Tesseract TSV goes to ParseTsv.
        If tsvContent <> "" AndAlso Not tsvContent.StartsWith("level" & vbTab) Then
            'OpenAI TSV with headers
            rowData = ParseSimpleTsv(tsvContent)
        Else
            'Tesseract TSV with geometry
            Dim words As List(Of System.Tuple(Of Integer, Integer, String, Integer)) = ParseTsv(tsvContent)
            If words.Count = 0 Then
                System.Windows.MessageBox.Show("OCR detected no words to place on the slide.")
                Exit Sub
            End If
            rowData = BuildRowData(words)

        End If

        Dim rowCount As Integer = rowData.Count
        ' rowData is non-empty at this point. The grid path always has at least one line, since
        ' the content is not empty. The geometry path exits on zero words. Shorter rows leave
        ' their trailing cells empty.
        Dim colCount As Integer = rowData.Max(Function(r) r.Count)
        ' The table height grows 24 points per row with a 60-point floor, so 2 rows give 60 and 5
        ' rows give 120.
        Dim shapeTbl As PowerPoint.Shape = slide.Shapes.AddTable(rowCount, colCount, 100, 100, 600, Math.Max(60, rowCount * 24))
        Dim table As PowerPoint.Table = shapeTbl.Table

        For rowIdx As Integer = 0 To rowData.Count - 1
            ' Loops only to this row's own length, so cells past a short row's end keep the empty
            ' text AddTable gives them.
            For colIdx As Integer = 0 To rowData(rowIdx).Count - 1
                table.Cell(rowIdx + 1, colIdx + 1).Shape.TextFrame.TextRange.Text = rowData(rowIdx)(colIdx)
                'Add word wrapping for table cells
                Try
                    table.Cell(rowIdx + 1, colIdx + 1).Shape.TextFrame.WordWrap = MsoTriState.msoTrue
                    table.Cell(rowIdx + 1, colIdx + 1).Shape.TextFrame.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
                Catch
                    'if word wrapping fails, just leave it standard
                End Try
            Next
        Next
    End Sub

    ''' <summary>
    ''' Opens a new visible Excel instance and workbook, then writes each parsed cell into the first
    ''' sheet at the 1-based position matching its row and column index.
    ''' </summary>
    Private Sub SendToExcelFromTSV(tsvContent As String)
        Dim excelApp As Excel.Application
        excelApp = New Excel.Application()
        excelApp.Visible = True
        Dim book As Excel.Workbook = excelApp.Workbooks.Add
        Dim sheet As Excel.Worksheet = book.Sheets(1)

        Dim rowData As List(Of List(Of String))

        If tsvContent <> "" AndAlso Not tsvContent.StartsWith("level" & vbTab) Then
            rowData = ParseSimpleTsv(tsvContent)
        Else
            Dim words As List(Of System.Tuple(Of Integer, Integer, String, Integer)) = ParseTsv(tsvContent)
            If words.Count = 0 Then
                System.Windows.MessageBox.Show("OCR detected no words to place in Excel.")
                Exit Sub
            End If
            rowData = BuildRowData(words)

        End If

        For r As Integer = 0 To rowData.Count - 1
            For c As Integer = 0 To rowData(r).Count - 1
                sheet.Cells(r + 1, c + 1).Value = rowData(r)(c)
            Next
        Next

    End Sub

    ''' <summary>
    ''' Starts a new visible Word instance and document. It builds one table sized to the row count
    ''' and the widest row, anchored at the start of the document.
    ''' </summary>
    Private Sub SendToWord(tsvContent As String)
        Dim wordApp As Word.Application = New Word.Application()
        wordApp.Visible = True
        Dim wordDoc As Word.Document = wordApp.Documents.Add()
        Dim rowData As List(Of List(Of String))
        Dim rowCount As Integer
        Dim colCount As Integer
        Dim table As Word.Table

        If tsvContent <> "" AndAlso Not tsvContent.StartsWith("level" & vbTab) Then
            rowData = ParseSimpleTsv(tsvContent)
        Else
            Dim words As List(Of Tuple(Of Integer, Integer, String, Integer)) = ParseTsv(tsvContent)
            ' Unlike the PowerPoint and Excel routines, an empty result is reported inside the new
            ' document instead of in a message box.
            If words.Count = 0 Then
                wordDoc.Content.Text = "(OCR detected no words)"
                Exit Sub
            End If

            rowData = BuildRowData(words)
        End If
        rowCount = rowData.Count
        colCount = rowData.Max(Function(r) r.Count)
        table = wordDoc.Tables.Add(wordDoc.Range(Start:=0, End:=0), rowCount, colCount)

        For r As Integer = 0 To rowData.Count - 1
            For c As Integer = 0 To rowData(r).Count - 1
                table.Cell(r + 1, c + 1).Range.Text = rowData(r)(c)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Normalises CRLF and lone CR to LF before splitting, so each source line becomes one
    ''' paragraph. Blank lines are dropped, and each kept line is appended with CRLF.
    ''' </summary>
    Private Sub SendToWordTextMode(text As String)
        Dim wordApp As Word.Application = New Word.Application()
        wordApp.Visible = True
        Dim wordDocuments As Word.Documents = wordApp.Documents
        Dim wordDoc As Word.Document = wordDocuments.Add()
        Dim flatText As String = text.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf)
        Dim lines As String() = flatText.Split(New String() {vbLf}, StringSplitOptions.RemoveEmptyEntries)

        For Each line As String In lines
            wordDoc.Content.InsertAfter(line & vbCrLf)
        Next

    End Sub
    ''' <summary>
    ''' Every tag added here contains "table", which makes RunOcrWithOpenAI ask for TSV and makes
    ''' BtnStart_Click dispatch to a table routine.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        OutputCombo.Items.Clear()
        OutputCombo.Items.Add(New System.Windows.Controls.ComboBoxItem With {.Content = "PowerPoint", .Tag = "ppt_table", .IsSelected = True})
        OutputCombo.Items.Add(New System.Windows.Controls.ComboBoxItem With {.Content = "Excel", .Tag = "excel_table"})
        OutputCombo.Items.Add(New System.Windows.Controls.ComboBoxItem With {.Content = "Word", .Tag = "word_table"})

    End Sub
    ''' <summary>
    ''' Reads Tesseract TSV: the header line is skipped, and only lines with at least 12
    ''' tab-separated columns and non-blank text in column 11 become words. Columns 6 and 7 supply
    ''' left and top, and column 8 supplies the fourth item, which BuildRowData adds to left as the
    ''' word's right edge. A non-numeric coordinate makes Integer.Parse throw, which the caller
    ''' reports as "OCR failed".
    ''' </summary>
    Private Function ParseTsv(tsvContent As String) As List(Of System.Tuple(Of Integer, Integer, String, Integer))
        Dim words As New List(Of System.Tuple(Of Integer, Integer, String, Integer))
        ' An empty input yields no lines, so an empty reply returns zero words and the callers
        ' report that nothing was found.
        Dim lines As String() = tsvContent.Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        For Each line As String In lines.Skip(1)
            Dim cols() As String = line.Split(vbTab)
            If cols.Length > 11 Then
                Dim text As String = cols(11)
                If Not String.IsNullOrWhiteSpace(text) Then
                    Dim x As Integer = Integer.Parse(cols(6))
                    Dim y As Integer = Integer.Parse(cols(7))
                    Dim h As Integer = Integer.Parse(cols(8))
                    words.Add(System.Tuple.Create(x, y, text, h))
                End If
            End If
        Next
        Return words

    End Function
    ''' <summary>
    ''' Groups words into rows by their top coordinate in 20-pixel bands. Within a row, a word joins
    ''' the current cell with a space when it starts less than 20 pixels after the previous word's
    ''' right edge. Otherwise the word starts a new cell.
    ''' </summary>
    Private Function BuildRowData(words As List(Of System.Tuple(Of Integer, Integer, String, Integer))) As List(Of List(Of String))
        'Group words by row, reassemble word order as columns
        Dim rows = words _
        .GroupBy(Function(w) Math.Round(w.Item2 / 20)) _
        .OrderBy(Function(g) g.Key)
        Dim tableData As New List(Of List(Of String))
        For Each row In rows
            Dim sortedWords = row.OrderBy(Function(w) w.Item1).ToList()
            Dim rowList As New List(Of String)
            ' Every group has at least one word, so index 0 always exists.
            Dim cell As String = sortedWords(0).Item3
            Dim lastX As Integer = sortedWords(0).Item1 + sortedWords(0).Item4
            For i = 1 To sortedWords.Count - 1
                ' Example: a word at left 10 with width 40 ends at 50, so a next word at 60 has
                ' gap 10 and joins the cell. If that word has width 30 it ends at 90, and a word
                ' at 120 has gap 30 and starts a new cell.
                Dim gap = sortedWords(i).Item1 - lastX
                If gap < 20 Then
                    cell += " " & sortedWords(i).Item3
                Else
                    rowList.Add(cell)
                    cell = sortedWords(i).Item3
                End If
                lastX = sortedWords(i).Item1 + sortedWords(i).Item4
            Next
            rowList.Add(cell)
            tableData.Add(rowList)
        Next
        Return tableData
    End Function
    ''' <summary>
    ''' Splits on CRLF or LF and discards blank lines. Each remaining line becomes one row of its
    ''' tab-separated fields. Empty fields between tabs are kept, and a line without tabs gives a
    ''' one-cell row.
    ''' </summary>
    Private Function ParseSimpleTsv(tsvContent As String) As List(Of List(Of String))
        Dim lines As String() = tsvContent.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Dim rows As New List(Of List(Of String))
        For Each line As String In lines
            Dim cols As List(Of String) = line.Split(vbTab).ToList()
            rows.Add(cols)
        Next
        Return rows
    End Function
    ''' <summary>
    ''' DragMove only works while the left button is held, which is why other buttons are ignored.
    ''' </summary>
    Private Sub Grid_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.ChangedButton = MouseButton.Left Then
            Me.DragMove()
        End If
    End Sub
    Private Sub Btn_Close_Click(sender As Object, e As RoutedEventArgs) Handles Btn_Close.Click
        ' Close the window
        Me.Close()
    End Sub
    Private Sub BtnClose2_Click(sender As Object, e As RoutedEventArgs) Handles BtnClose2.Click
        ' Close the window
        Me.Close()
    End Sub
    ''' <summary>
    ''' Mirrors only the part of the JSON reply that is read, choices[0].message.content. Other
    ''' fields in the reply are ignored during deserialization.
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

    ''' <summary>
    ''' The combo's Tag value selects both the prompt and the output routine. Any exception from the
    ''' request, the parsing or the Office calls is caught here, so the loading window closes and
    ''' this window stays open. The Finally block disposes the captured bitmap on both outcomes.
    ''' </summary>
    Private Async Sub BtnStart_Click(sender As Object, e As RoutedEventArgs) Handles BtnStart.Click
        Dim language As String = "eng"
        Dim selectedItem As ComboBoxItem = CType(OutputCombo.SelectedItem, ComboBoxItem)
        Dim selection As String = selectedItem.Tag.ToString()
        Dim bitmap As Bitmap = CaptureImage()
        If bitmap IsNot Nothing Then
            Dim loading = New CCloading1 With {.LoadingMessage = "Scanning"}
            loading.Show()

            Try
                Dim finalOutText As String
                If selection.Contains("table") Then
                    finalOutText = Await RunOcrWithOpenAI(bitmap, selection)
                Else
                    finalOutText = Await RunOcrWithOpenAI(bitmap, selection)
                End If

                Select Case selection
                    Case Is = "ppt_table"
                        SendToPowerPoint(finalOutText)
                    Case Is = "excel_table"
                        SendToExcelFromTSV(finalOutText)
                    Case Is = "word_table"
                        SendToWord(finalOutText)
                    Case Is = "ppt_text"
                        SendToPowerPointTextMode(finalOutText)
                    Case Is = "word_text"
                        SendToWordTextMode(finalOutText)
                    ' The text is put on the clipboard, then Notepad is started. Once Notepad is
                    ' idle, Ctrl+V is sent to whichever window has focus.
                    Case Is = "clipboard_text"
                        System.Windows.Clipboard.SetText(finalOutText)
                        Dim process As New Process()
                        process.StartInfo.FileName = "notepad.exe"
                        process.Start()
                        process.WaitForInputIdle()
                        SendKeys.SendWait("^v")
                End Select

                loading.Close()
                ' The window closes only after the output step succeeds.
                Me.Close()
            Catch ex As Exception
                loading.Close()
                System.Windows.MessageBox.Show("OCR failed: " & ex.Message)
            Finally
                bitmap.Dispose()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Builds a single user message containing the prompt and the capture as a base64 PNG data URL,
    ''' and posts it with a bearer token taken from GlobalData. It returns the first choice's
    ''' trimmed content.
    ''' </summary>
    Public Async Function RunOcrWithOpenAI(bmp As Bitmap, outputTarget As String) As Task(Of String)
        ' Sets the process-wide protocol to TLS 1.2 before the request is made.
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

        Dim imageBytes As Byte() = BitmapToBytes(bmp)

        Using client As New HttpClient()
            client.DefaultRequestHeaders.Add("Authorization", $"Bearer {GlobalData.OpenAIKey}")

            Dim prompt As String
            ' The check ignores case, so any target naming "table" gets the TSV prompt and every
            ' other target gets the free-text prompt.
            If outputTarget.ToLower().Contains("table") Then
                prompt = "Extract the table from this image and return it as plain tab-separated values (TSV). Rows should be separated by newline, columns separated by tabs. No extra commentary."
            Else
                prompt = "Please extract all readable text from this image."
            End If

            Dim requestData = New With {
            .model = "gpt-4o-mini",
            .messages = New Object() {
                New With {
                    .role = "user",
                    .content = New Object() {
                        New With {.type = "text", .text = prompt},
                        New With {.type = "image_url", .image_url = New With {
                            .url = "data:image/png;base64," & Convert.ToBase64String(imageBytes)
                        }}
                    }
                }
            }
        }

            Dim jsonData = JsonConvert.SerializeObject(requestData)
            Dim requestContent = New StringContent(jsonData, Encoding.UTF8, "application/json")

            Dim response = Await client.PostAsync("https://api.openai.com/v1/chat/completions", requestContent)
            ' A non-success status throws here, and BtnStart_Click shows that error as "OCR
            ' failed".
            response.EnsureSuccessStatusCode()
            Dim responseContent = Await response.Content.ReadAsStringAsync()
            Dim parsed = JsonConvert.DeserializeObject(Of OpenAiResponse)(responseContent)

            If parsed.choices IsNot Nothing AndAlso parsed.choices.Length > 0 Then
                ' Trimming removes surrounding whitespace and blank lines, so the callers' empty
                ' check and "level" prefix check see the content itself.
                Return parsed.choices(0).message.content.Trim()
            Else
                ' This placeholder is neither empty nor Tesseract TSV, so the table routines place
                ' it as a single 1x1 cell.
                Return "(No OCR text found)"
            End If
        End Using

    End Function
End Class
