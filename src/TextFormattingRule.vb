' Checks PowerPoint shapes, table cells and charts for three text problems: fonts that differ from
' an expected font, runs of two or more spaces, and spaces at the start of a paragraph. For each
' problem there are routines that test a shape, list matches with a context snippet and character
' position, fix them, and draw coloured rectangles on the slide. Each rectangle gets a fixed name
' per problem, and the Clear routines delete shapes by that name on the active window's slide. The
' font name captured by the constructor is shared by IsTextFontNameCorrect and FixTextFontName.
' The table and chart font checks take the heading and body fonts from the slide's layout instead,
' and hand the body font back through a ByRef argument for the matching Fix routine.
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports System.Text.RegularExpressions

Public Class TextFormattingRule

    ''' <summary>
    ''' Set once by the constructor and read by IsTextFontNameCorrect and FixTextFontName; it stays
    ''' Nothing when the reference shape has no text.
    ''' </summary>
    Private ExpectedFontName As String
    Private overlayShapes As New List(Of PowerPoint.Shape)

    ''' <summary>
    ''' Reads the font of the reference shape's whole text range, so the expected name is whatever
    ''' Font.Name reports for that range.
    ''' </summary>
    Public Sub New(referenceShape As PowerPoint.Shape)
        If referenceShape IsNot Nothing AndAlso referenceShape.HasTextFrame AndAlso referenceShape.TextFrame2.HasText Then
            ' Set the expected font name based on the font of the reference shape
            ExpectedFontName = referenceShape.TextFrame2.TextRange.Font.Name
        End If
    End Sub

    ' Determines if the text font in a shape is correct
    Public Function IsTextFontNameCorrect(shape As PowerPoint.Shape) As Boolean
        Dim currentFont As String

        ' Title, slide number, footer and date placeholders are exempt from the check, so they
        ' always pass whatever font they use.
        If shape.Type = Core.MsoShapeType.msoPlaceholder Then
            Select Case shape.PlaceholderFormat.Type
                Case PowerPoint.PpPlaceholderType.ppPlaceholderTitle,
                     PowerPoint.PpPlaceholderType.ppPlaceholderSlideNumber,
                     PowerPoint.PpPlaceholderType.ppPlaceholderFooter,
                     PowerPoint.PpPlaceholderType.ppPlaceholderDate
                    Return True
            End Select
        End If

        ' Shapes whose name contains "footer" or "title" in any letter case also pass, e.g.
        ' "Footer Placeholder 3" or "Subtitle 2".
        If shape.Name.ToLower.Contains("footer") Then
            Return True
        ElseIf shape.Name.ToLower.Contains("title") Then
            Return True
        End If

        ' A shape with no text frame or no text has nothing to compare, so it counts as correct.
        If Not shape.HasTextFrame OrElse Not shape.TextFrame2.HasText Then
            Return True
        End If


        ' Each paragraph is compared on its own, and the first paragraph whose font name differs
        ' from ExpectedFontName ends the scan with False.
        For i As Integer = 1 To shape.TextFrame2.TextRange.Paragraphs.Count
            With shape.TextFrame2.TextRange.Paragraphs(i)
                currentFont = .Font.Name
            End With

            If currentFont <> ExpectedFontName Then
                Return False
            End If
        Next

        Return True

    End Function

    ' Fixes the font name in a shape
    Public Sub FixTextFontName(shape As PowerPoint.Shape)
        ' Shapes without text are left alone; otherwise every paragraph is set to
        ' ExpectedFontName, whether or not it passed IsTextFontNameCorrect.
        If Not shape.HasTextFrame OrElse Not shape.TextFrame2.HasText Then Return
        For i As Integer = 1 To shape.TextFrame2.TextRange.Paragraphs.Count
            With shape.TextFrame2.TextRange.Paragraphs(i)
                .Font.Name = ExpectedFontName
            End With
        Next
    End Sub

    ''' <summary>
    ''' Works paragraph by paragraph through the legacy TextFrame and collapses every run of spaces,
    ''' including runs at the start or end of a paragraph.
    ''' </summary>
    Public Sub FixDoubleSpaces(shape As PowerPoint.Shape)
        Dim para As TextRange
        If shape.HasTextFrame AndAlso shape.TextFrame.HasText Then



            For i As Integer = 1 To shape.TextFrame.TextRange.Paragraphs.Count
                para = shape.TextFrame.TextRange.Paragraphs(i)
                ' The loop repeats until the paragraph holds no pair of spaces, so a run of any
                ' length ends as a single space, e.g. "a    b" becomes "a b".
                While para.Text.Contains("  ")
                    para.Replace("  ", " ")
                End While
            Next
        End If

    End Sub
    ''' <summary>
    ''' Collapses only the first run of two or more spaces that starts at or after the 1-based
    ''' position charIndex, and replaces it with one space in place.
    ''' </summary>
    Public Sub FixDoubleSpaceAt(shape As PowerPoint.Shape, charIndex As Integer)
        If Not shape.HasTextFrame OrElse Not shape.TextFrame.HasText Then Exit Sub

        Dim textRange = shape.TextFrame.TextRange
        Dim fullText = textRange.Text

        ' charIndex is 1-based, so it must lie between 1 and the text length; anything outside
        ' returns without a change.
        If charIndex < 1 OrElse charIndex > fullText.Length Then Exit Sub

        ' The search starts at the character charIndex points to. Unlike the detection patterns,
        ' this one has no lookbehind or lookahead, so a run at the very start or end of the text
        ' is collapsed too.
        Dim match = Regex.Match(fullText.Substring(charIndex - 1), " {2,}")

        If Not match.Success Then Exit Sub

        ' match.Index is relative to the substring, so it is moved back to a zero-based offset in
        ' the full text. Example: text "ab   cd" with charIndex 1 gives match.Index 2 and length
        ' 3, so characters 3 to 5 become one space.
        Dim startIndex = charIndex - 1 + match.Index
        Dim length = match.Length

        ' Writing through Characters keeps the surrounding character formatting.
        textRange.Characters(startIndex + 1, length).Text = " "
    End Sub

    ''' <summary>
    ''' For a table, every cell is tested and the first cell with a match returns True; for other
    ''' shapes, the whole text is tested once.
    ''' </summary>
    Public Function HasDoubleSpaces(shape As PowerPoint.Shape) As Boolean
        If shape.HasTable Then
            Dim tbl As PowerPoint.Table = shape.Table
            For row = 1 To tbl.Rows.Count
                For col = 1 To tbl.Columns.Count
                    Dim cellShape As PowerPoint.Shape = tbl.Cell(row, col).Shape
                    If cellShape.HasTextFrame AndAlso cellShape.TextFrame2.HasText Then
                        Dim fullText As String = cellShape.TextFrame2.TextRange.Text
                        ' The run must follow a non-space character. A run of exactly two spaces
                        ' right before a line break does not match, while a longer run there
                        ' matches all but its last space: "a   \r" yields a two-space match.
                        If Regex.IsMatch(fullText, "(?<=\S) {2,}(?![\r\n])") Then
                            Return True
                        End If
                    End If
                Next
            Next
        ElseIf shape.HasTextFrame AndAlso shape.TextFrame2.HasText Then
            Dim fullText As String = shape.TextFrame2.TextRange.Text
            If Regex.IsMatch(fullText, "(?<=\S) {2,}(?![\r\n])") Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns one tuple per run: a snippet, the zero-based start of the run in the shape's text,
    ''' and the run length. The start is one less than the 1-based position that Characters and
    ''' FixDoubleSpaceAt take.
    ''' </summary>
    Public Function GetDoubleSpaceMatches(shape As PowerPoint.Shape) As List(Of (String, Integer, Integer))
        Dim matchesList As New List(Of (String, Integer, Integer))

        If shape.HasTextFrame AndAlso shape.TextFrame.HasText Then
            Dim fullText As String = shape.TextFrame.TextRange.Text

            ' Allow line breaks around double spaces
            Dim matches As MatchCollection = Regex.Matches(fullText, "(?<=\S) {2,}(?![\r\n])")

            ' Uses the same pattern as HasDoubleSpaces, so both routines agree on which runs
            ' count.
            For Each match As Match In matches
                Dim start = match.Index
                Dim length = match.Length

                ' The snippet covers up to ten characters on each side, clipped to the text.
                ' Example: start 20 and length 2 in a 25-character text give characters 10 through
                ' 24. The snippet is trimmed and then wrapped in "...".
                Dim contextStart = Math.Max(0, start - 10)
                Dim contextEnd = Math.Min(fullText.Length, start + length + 10)
                Dim snippet = fullText.Substring(contextStart, contextEnd - contextStart).Trim()

                matchesList.Add(("..." & snippet & "...", start, length))
            Next
        End If

        Return matchesList
    End Function

    ''' <summary>
    ''' Draws one red, semi-transparent rectangle over the 1-based character range. It is named
    ''' "DoubleSpaceHighlight" so that ClearDoubleSpaceBoxes can remove it.
    ''' </summary>
    Public Sub ShowDoubleSpaceBox(shape As PowerPoint.Shape, charIndex As Integer, Optional length As Integer = 1)
        Try
            If shape Is Nothing OrElse Not shape.HasTextFrame OrElse Not shape.TextFrame.HasText Then Exit Sub

            ' charIndex is passed straight to Characters, so it must be 1-based.
            Dim tr = shape.TextFrame2.TextRange.Characters(charIndex, length)

            Dim left = tr.BoundLeft
            Dim top = tr.BoundTop
            Dim width = tr.BoundWidth
            Dim height = tr.BoundHeight

            ' Ensure minimum visibility if BoundWidth is invalid (e.g., 0 or negative)
            If width < 1 Then width = 5 * length
            If height < 1 Then height = 10

            ' The cast assumes the shape sits directly on a slide; any failure here or below is
            ' caught and shown in a message box, and nothing is drawn.
            Dim slide = CType(shape.Parent, PowerPoint.Slide)

            ' The box takes the bounds of the text range. When those bounds are zero, the
            ' fallbacks above give width 5 per character and height 10, e.g. 15 points wide for a
            ' three-space run.
            Dim highlight = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, left, top, width, height)
            With highlight
                .Fill.Visible = Core.MsoTriState.msoTrue
                .Fill.ForeColor.RGB = RGB(255, 0, 0) ' Red
                .Fill.Transparency = 0.2
                .Line.Visible = Core.MsoTriState.msoFalse
                .Name = "DoubleSpaceHighlight"
                .ZOrder(Core.MsoZOrderCmd.msoBringToFront)
            End With

        Catch ex As Exception
            MsgBox("Highlight error (double space): " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Works on the slide shown in the active window, not on the slide of any particular shape, so
    ''' boxes on other slides stay until that slide is active.
    ''' </summary>
    Public Sub ClearDoubleSpaceBoxes()
        Dim slide As Object = Globals.ThisAddIn.Application.ActiveWindow.View.Slide
        ' The loop counts down, because deleting a shape shifts the indexes of later shapes;
        ' counting up would skip the shape after each deletion.
        For i As Object = slide.Shapes.Count To 1 Step -1
            If slide.Shapes(i).Name = "DoubleSpaceHighlight" Then
                slide.Shapes(i).Delete()
            End If
        Next
    End Sub

#Region "Double Spaces - Slide-Wide Highlight"


    ''' <summary>
    ''' Scans every shape with text on the active slide and draws a red box over each run of spaces
    ''' between two non-space characters. Table cells are not covered here, because they are not
    ''' direct text frames.
    ''' </summary>
    Public Sub HighlightAllDoubleSpacesOnSlide()
        Try
            Dim slide As Object = Globals.ThisAddIn.Application.ActiveWindow.View.Slide
            If slide Is Nothing Then Exit Sub

            For Each shape As PowerPoint.Shape In slide.Shapes
                If shape.HasTextFrame AndAlso shape.TextFrame2.HasText Then
                    Dim fullText As String = shape.TextFrame2.TextRange.Text

                    ' Both lookarounds need a non-space neighbour, so runs at the start or end of
                    ' the text or next to a line break are not highlighted. Example: "a   b"
                    ' matches at index 1 with length 3.
                    Dim matches As MatchCollection = Regex.Matches(fullText, "(?<=\S) {2,}(?=\S)")
                    For Each match As Match In matches
                        ' match.Index is zero-based, while Characters is 1-based, hence the +1.
                        Dim start = match.Index + 1
                        Dim length = match.Length

                        Dim tr = shape.TextFrame2.TextRange.Characters(start, length)
                        Dim left = tr.BoundLeft
                        Dim top = tr.BoundTop
                        Dim width = tr.BoundWidth
                        Dim height = tr.BoundHeight

                        ' Avoid excessively large highlight boxes
                        If width > 100 OrElse height > 100 Then Continue For
                        ' Boxes wider or taller than 100 points are skipped, because a run that
                        ' wraps across lines can report bounds much larger than the spaces
                        ' themselves.
                        With slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, left, top, width, height)
                            .Fill.Visible = MsoTriState.msoTrue
                            .Fill.ForeColor.RGB = RGB(255, 0, 0)
                            .Fill.Transparency = 0.2
                            .Line.Visible = MsoTriState.msoFalse
                            .Name = "DoubleSpaceHighlight"
                            .ZOrder(MsoZOrderCmd.msoBringToFront)
                        End With
                    Next
                End If
            Next
        Catch ex As Exception
            MsgBox("Highlight error across slide: " & ex.Message)
        End Try
    End Sub
#End Region
#Region "Fonts - Slide-Wide Highlight"

    ''' <summary>
    ''' Draws a dashed red outline with no fill over the shape's full bounds, so the text stays
    ''' readable. The outline is named "FontMismatchHighlight" so ClearFontMismatchBoxes can find
    ''' it.
    ''' </summary>
    Public Sub HighlightFontMismatchBox(shape As PowerPoint.Shape)
        Try
            If shape Is Nothing Then Exit Sub

            Dim slide = CType(shape.Parent, PowerPoint.Slide)

            ' The outline copies the shape's Left, Top, Width and Height, so it matches the
            ' shape's unrotated frame.
            Dim outlineBox = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, shape.Left, shape.Top, shape.Width, shape.Height)
            With outlineBox

                .Line.Visible = MsoTriState.msoTrue
                .Line.ForeColor.RGB = RGB(255, 0, 0)
                .Line.Weight = 1.5
                .Line.DashStyle = MsoLineDashStyle.msoLineDash
                .Fill.Visible = MsoTriState.msoFalse
                .Name = "FontMismatchHighlight"
                .ZOrder(MsoZOrderCmd.msoBringToFront)
            End With
        Catch ex As Exception
            MsgBox("HighlightFontMismatchBox error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same countdown delete as ClearDoubleSpaceBoxes, for the font outlines on the active slide.
    ''' </summary>
    Public Sub ClearFontMismatchBoxes()
        Dim slide As Object = Globals.ThisAddIn.Application.ActiveWindow.View.Slide
        For i As Object = slide.Shapes.Count To 1 Step -1
            If slide.Shapes(i).Name = "FontMismatchHighlight" Then
                slide.Shapes(i).Delete()
            End If
        Next
    End Sub
#End Region
#Region "Leading Space - Slide-wide"
    Public Function HasLeadingSpaces(shape As PowerPoint.Shape) As Boolean
        If shape.HasTextFrame AndAlso shape.TextFrame2.HasText Then
            Dim fullText As String = shape.TextFrame2.TextRange.Text
            ' Paragraphs are separated by vbCr, so spaces at the start of the text or after a
            ' vbCr are tested, as the match and fix routines look at every paragraph.
            Return Regex.IsMatch(fullText, "(^|\r) +")
        End If
        Return False
    End Function

    ''' <summary>
    ''' Returns one tuple per paragraph that begins with spaces: the shape, a snippet, the
    ''' zero-based start of the paragraph in the shape's text, and the number of leading spaces.
    ''' </summary>
    Public Function GetLeadingSpaceMatches(shape As PowerPoint.Shape) As List(Of (PowerPoint.Shape, String, Integer, Integer))
        Dim matches As New List(Of (PowerPoint.Shape, String, Integer, Integer))

        If shape.HasTextFrame AndAlso shape.TextFrame.HasText Then
            For i As Integer = 1 To shape.TextFrame.TextRange.Paragraphs.Count
                Dim para = shape.TextFrame.TextRange.Paragraphs(i)
                Dim text = para.Text
                Dim match = System.Text.RegularExpressions.Regex.Match(text, "^ +")

                If match.Success Then
                    Dim spaceCount = match.Length
                    ' para.Start is 1-based within the shape's text, so subtracting 1 gives an
                    ' offset usable with Substring.
                    Dim paraStart = para.Start - 1  ' Zero-based character start in the shape's text
                    Dim fullText = shape.TextFrame.TextRange.Text

                    ' The snippet starts at the paragraph and runs ten characters past the spaces,
                    ' clipped to the text. Example: a paragraph at offset 30 with 3 spaces gives
                    ' characters 30 to 42, which are then trimmed.
                    Dim ctxStart = Math.Max(0, paraStart)
                    Dim ctxEnd = Math.Min(fullText.Length, paraStart + spaceCount + 10)
                    Dim snippet = fullText.Substring(ctxStart, ctxEnd - ctxStart).Trim()

                    matches.Add((shape, "..." & snippet & "...", paraStart, spaceCount))
                End If
            Next
        End If

        Return matches
    End Function

    ''' <summary>
    ''' Strips leading spaces from every paragraph but leaves tabs and other whitespace in place.
    ''' </summary>
    Public Sub FixLeadingSpaces(shape As PowerPoint.Shape)
        If shape.HasTextFrame AndAlso shape.TextFrame.HasText Then
            For i As Integer = 1 To shape.TextFrame.TextRange.Paragraphs.Count
                Dim para = shape.TextFrame.TextRange.Paragraphs(i)
                ' The text starts with the matched run, so the first occurrence found by Replace
                ' is that run. The loop re-checks until the paragraph no longer starts with a
                ' space.
                While Regex.IsMatch(para.Text, "^ +") ' remove all leading spaces
                    Dim match = Regex.Match(para.Text, "^ +")
                    para.Replace(match.Value, "")
                End While
            Next
        End If
    End Sub
    ''' <summary>
    ''' Scans every text shape on the active slide and draws an orange box over the leading spaces
    ''' of each paragraph, using ShowLeadingSpaceBox.
    ''' </summary>
    Public Sub HighlightAllLeadingSpacesOnSlide()
        Try
            Dim slide As Object = Globals.ThisAddIn.Application.ActiveWindow.View.Slide
            If slide Is Nothing Then Exit Sub

            For Each shape As PowerPoint.Shape In slide.Shapes
                If shape.HasTextFrame AndAlso shape.TextFrame.HasText Then
                    For i As Integer = 1 To shape.TextFrame.TextRange.Paragraphs.Count
                        Dim para = shape.TextFrame.TextRange.Paragraphs(i)
                        Dim text = para.Text
                        Dim match = Regex.Match(text, "^ +")
                        If match.Success Then
                            Dim spaceCount = match.Length
                            ' paraStart + 1 puts the position back to para.Start, the 1-based
                            ' value that ShowLeadingSpaceBox passes to Characters.
                            Dim paraStart = para.Start - 1
                            ShowLeadingSpaceBox(shape, paraStart + 1, spaceCount)
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
            MsgBox("Highlight error (HighlightAllLeadingSpacesOnSlide): " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Same drawing as ShowDoubleSpaceBox, but orange, at transparency 0.3, and named
    ''' "LeadingSpaceHighlight" so ClearLeadingSpaceBoxes removes it.
    ''' </summary>
    Public Sub ShowLeadingSpaceBox(shape As PowerPoint.Shape, charIndex As Integer, length As Integer)
        Try
            If shape Is Nothing OrElse Not shape.HasTextFrame OrElse Not shape.TextFrame.HasText Then Exit Sub

            Dim tr = shape.TextFrame2.TextRange.Characters(charIndex, length)

            Dim left = tr.BoundLeft
            Dim top = tr.BoundTop
            Dim width = tr.BoundWidth
            Dim height = tr.BoundHeight

            ' Ensure minimum visibility if BoundWidth is invalid
            If width < 1 Then width = 5 * length
            If height < 1 Then height = 10

            Dim slide = CType(shape.Parent, PowerPoint.Slide)

            Dim highlight = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, left, top, width, height)
            With highlight
                .Fill.Visible = MsoTriState.msoTrue
                .Fill.ForeColor.RGB = RGB(255, 165, 0) ' Orange
                .Fill.Transparency = 0.3
                .Line.Visible = MsoTriState.msoFalse
                .Name = "LeadingSpaceHighlight"
                .ZOrder(MsoZOrderCmd.msoBringToFront)
            End With

        Catch ex As Exception
            MsgBox("Highlight error (leading): " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Countdown delete of the leading-space boxes on the active slide; it also removes those drawn
    ''' by ShowLeadingSpaceBoxForTableCell, which use the same name.
    ''' </summary>
    Public Sub ClearLeadingSpaceBoxes()
        Dim slide As Object = Globals.ThisAddIn.Application.ActiveWindow.View.Slide
        For i As Object = slide.Shapes.Count To 1 Step -1
            If slide.Shapes(i).Name = "LeadingSpaceHighlight" Then
                slide.Shapes(i).Delete()
            End If
        Next
    End Sub
#End Region
#Region "Double Spaces - Table"
    ''' <summary>
    ''' Walks every cell and returns one tuple per run of spaces between two non-space characters.
    ''' Unlike GetDoubleSpaceMatches, the index in each tuple is 1-based, ready for Characters and
    ''' ShowDoubleSpaceBoxForTableCell.
    ''' </summary>
    Public Function GetDoubleSpaceMatchesInTable(tableShape As PowerPoint.Shape) As List(Of (tableShape As PowerPoint.Shape, cellShape As PowerPoint.Shape, snippet As String, charIndex As Integer, length As Integer))
        Dim matchesList As New List(Of (PowerPoint.Shape, PowerPoint.Shape, String, Integer, Integer))
        If Not tableShape.HasTable Then Return matchesList

        For row = 1 To tableShape.Table.Rows.Count
            For col = 1 To tableShape.Table.Columns.Count
                Dim cellShape = tableShape.Table.Cell(row, col).Shape
                If cellShape.HasTextFrame AndAlso cellShape.TextFrame.HasText Then
                    Dim fullText As String = cellShape.TextFrame.TextRange.Text
                    Dim matches As MatchCollection = Regex.Matches(fullText, "(?<=\S) {2,}(?=\S)")

                    For Each match As Match In matches
                        Dim length = match.Length
                        ' Example: "ab   cd" matches at zero-based index 2, so the stored index is
                        ' 3.
                        Dim index = match.Index + 1 ' Convert to 1-based
                        ' The context window is built from the 1-based index, so it sits one
                        ' character to the right of the zero-based window in
                        ' GetDoubleSpaceMatches.
                        Dim contextStart = Math.Max(0, index - 10)
                        Dim contextEnd = Math.Min(fullText.Length, index + length + 10)
                        Dim snippet = fullText.Substring(contextStart, contextEnd - contextStart).Trim()
                        matchesList.Add((tableShape, cellShape, "..." & snippet & "...", index, length))
                    Next
                End If
            Next
        Next
        Return matchesList
    End Function
    ''' <summary>
    ''' Cell shapes report positions relative to their own text, so this routine places each box by
    ''' hand. It uses the cell's origin, the offset of the text block given by margins and
    ''' alignment, and the character's offset inside that block.
    ''' </summary>
    Public Sub ShowDoubleSpaceBoxForTableCell(cellShape As PowerPoint.Shape, charIndex As Integer, Optional length As Integer = 1)
        Try
            If cellShape Is Nothing OrElse Not cellShape.HasTextFrame OrElse Not cellShape.TextFrame.HasText Then Exit Sub

            Dim slide = CType(cellShape.Parent, PowerPoint.Slide)

            ' Get margins and check for vertical/horizontal alignment
            Dim tf = cellShape.TextFrame2
            Dim alignment = tf.TextRange.ParagraphFormat.Alignment
            Dim anchor = tf.VerticalAnchor
            Dim cellText = tf.TextRange
            Dim cellLeft = cellShape.Left
            Dim cellTop = cellShape.Top

            Dim marginLeft = tf.MarginLeft
            Dim marginRight = tf.MarginRight
            Dim marginTop = tf.MarginTop
            Dim marginBottom = tf.MarginBottom

            ' totalWidth and totalHeight are the bounds of the whole cell text, used to work out
            ' where an aligned text block starts inside the cell.
            Dim totalWidth = cellText.BoundWidth
            Dim totalHeight = cellText.BoundHeight
            Dim cellWidth = cellShape.Width
            Dim cellHeight = cellShape.Height

            ' Calculate horizontal offset
            Dim additionalLeftOffset = marginLeft
            ' Left alignment keeps just the left margin. Example: a 200-point cell with 7.2-point
            ' margins and 50-point text gives 75 when centred (7.2 + (200 - 14.4 - 50) / 2) and
            ' 142.8 when right-aligned.
            Select Case alignment
                Case MsoParagraphAlignment.msoAlignCenter
                    additionalLeftOffset = marginLeft + (cellWidth - marginLeft - marginRight - totalWidth) / 2
                Case MsoParagraphAlignment.msoAlignRight
                    additionalLeftOffset = cellWidth - marginRight - totalWidth
            End Select

            ' Calculate vertical offset
            Dim additionalTopOffset = marginTop
            ' The same approach applies vertically: top anchoring keeps the top margin, middle
            ' anchoring centres the text block between the margins, and bottom anchoring places it
            ' against the bottom margin.
            Select Case anchor
                Case MsoVerticalAnchor.msoAnchorMiddle
                    additionalTopOffset = marginTop + (cellHeight - marginTop - marginBottom - totalHeight) / 2
                Case MsoVerticalAnchor.msoAnchorBottom
                    additionalTopOffset = cellHeight - marginBottom - totalHeight
            End Select

            ' Show highlight for each character in the range
            For offset As Integer = 0 To length - 1
                ' One box per character, each at least 5 by 10 points, so a three-space run gives
                ' three adjacent boxes.
                Dim tr = tf.TextRange.Characters(charIndex + offset, 1)

                ' Ensure minimal highlight coordinates
                Dim boundLeft = tr.BoundLeft
                Dim boundTop = tr.BoundTop
                Dim boundWidth = If(tr.BoundWidth >= 1, tr.BoundWidth, 5)
                Dim boundHeight = If(tr.BoundHeight >= 1, tr.BoundHeight, 10)

                ' Relative offset within text block
                Dim relativeLeft = boundLeft - cellText.BoundLeft
                ' Subtracting the bounds of the whole text gives the character's position inside
                ' the text block, which is then added to the cell origin and the alignment
                ' offsets.
                Dim relativeTop = boundTop - cellText.BoundTop

                ' Final absolute position on slide
                Dim finalLeft = cellLeft + additionalLeftOffset + relativeLeft
                Dim finalTop = cellTop + additionalTopOffset + relativeTop

                ' Add highlight shape
                Dim highlight = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, finalLeft, finalTop, boundWidth, boundHeight)
                With highlight
                    .Fill.Visible = Core.MsoTriState.msoTrue
                    .Fill.ForeColor.RGB = RGB(255, 0, 0) ' Red
                    .Fill.Transparency = 0.2
                    .Line.Visible = Core.MsoTriState.msoFalse
                    .Name = "DoubleSpaceHighlight"
                    .ZOrder(Core.MsoZOrderCmd.msoBringToFront)
                End With
            Next

        Catch ex As Exception
            MsgBox("Highlight error (with margins): " & ex.Message)
        End Try
    End Sub
    ' The table boxes carry the same name as the text-box ones.
    Public Sub ClearDoubleSpaceBoxesInTable()
        ClearDoubleSpaceBoxes()
    End Sub
    ''' <summary>
    ''' Only the shape parameter tells this apart from the two-argument FixDoubleSpaceAt; any error
    ''' while rewriting the cell is swallowed without a message.
    ''' </summary>
    Public Sub FixDoubleSpaceAt(cellShape As PowerPoint.Shape)
        If cellShape Is Nothing OrElse Not cellShape.HasTextFrame OrElse Not cellShape.TextFrame.HasText Then Exit Sub

        Try
            ' Fix all double spaces using regex replacement
            Dim fullText = cellShape.TextFrame.TextRange.Text
            ' Collapses every run lying between two non-space characters anywhere in the cell,
            ' whatever position was reported; runs at the start or end of the text stay. Each run
            ' is replaced where it stands, from the last back, so the formatting around it stays.
            For Each m As Match In Regex.Matches(fullText, "(?<=\S) {2,}(?=\S)").Cast(Of Match)().Reverse()
                cellShape.TextFrame.TextRange.Characters(m.Index + 1, m.Length).Text = " "
            Next
        Catch ex As Exception
        End Try
    End Sub
#End Region
#Region "Leading Spaces - Table"
    ''' <summary>
    ''' Reports at most one match per cell: position 1 and the length of all leading whitespace in
    ''' the cell's text, not only spaces.
    ''' </summary>
    Public Function GetLeadingSpaceMatchesInTable(tableShape As PowerPoint.Shape) As List(Of (tableShape As PowerPoint.Shape, cellShape As PowerPoint.Shape, snippet As String, charIndex As Integer, length As Integer))
        Dim matchesList As New List(Of (PowerPoint.Shape, PowerPoint.Shape, String, Integer, Integer))
        If Not tableShape.HasTable Then Return matchesList

        For row = 1 To tableShape.Table.Rows.Count
            For col = 1 To tableShape.Table.Columns.Count
                Dim cellShape = tableShape.Table.Cell(row, col).Shape
                If cellShape.HasTextFrame AndAlso cellShape.TextFrame.HasText Then
                    Dim fullText As String = cellShape.TextFrame.TextRange.Text
                    ' \s also matches tabs and line breaks, so a cell that begins with a blank
                    ' paragraph is reported too. FixLeadingSpacesInTable removes only space
                    ' characters, so such a cell can still match after a fix.
                    Dim match As Match = Regex.Match(fullText, "^\s+")
                    If match.Success Then
                        Dim length = match.Value.Length
                        ' The snippet is the first ten characters of the cell, trimmed, so it
                        ' often shows little beyond the spaces.
                        Dim snippet = fullText.Substring(0, Math.Min(10, fullText.Length)).Trim()
                        matchesList.Add((tableShape, cellShape, $"...{snippet}...", 1, length))
                    End If
                End If
            Next
        Next
        Return matchesList
    End Function

    ''' <summary>
    ''' Removes only the spaces at the very start of the cell's text, not at the start of later
    ''' paragraphs.
    ''' </summary>
    Public Sub FixLeadingSpacesInTable(cellShape As PowerPoint.Shape)
        If cellShape Is Nothing OrElse Not cellShape.HasTextFrame OrElse Not cellShape.TextFrame.HasText Then Exit Sub

        Try
            Dim cellText As TextRange2 = cellShape.TextFrame2.TextRange
            Dim textValue = cellText.Text
            Dim leadingSpaceCount As Integer = 0

            ' Count number of leading spaces
            For Each c As Char In textValue
                ' Counting stops at the first character that is not a space, e.g. "   x y" gives
                ' 3.
                If c = " "c Then
                    leadingSpaceCount += 1
                Else
                    Exit For
                End If
            Next

            ' Setting the text of the first leadingSpaceCount characters to an empty string
            ' deletes them in place; a count of zero skips the write.
            If leadingSpaceCount > 0 Then
                ' Remove the leading space characters
                cellText.Characters(1, leadingSpaceCount).Text = ""
            End If
        Catch ex As Exception
            MsgBox("FixLeadingSpaces error: " & ex.Message)
        End Try
    End Sub
    Public Sub ClearLeadingSpaceBoxesInTable()
        ClearLeadingSpaceBoxes()
    End Sub
    ''' <summary>
    ''' Same placement arithmetic as ShowDoubleSpaceBoxForTableCell, drawn orange and named
    ''' "LeadingSpaceHighlight".
    ''' </summary>
    Public Sub ShowLeadingSpaceBoxForTableCell(cellShape As PowerPoint.Shape, charIndex As Integer, Optional length As Integer = 1)
        Try
            If cellShape Is Nothing OrElse Not cellShape.HasTextFrame OrElse Not cellShape.TextFrame.HasText Then Exit Sub

            ' As with the double-space version, any failure in the cast or in drawing is caught
            ' and shown in a message box.
            Dim slide = CType(cellShape.Parent, PowerPoint.Slide)

            ' Get margins and check for vertical/horizontal alignment
            Dim tf = cellShape.TextFrame2
            Dim alignment = tf.TextRange.ParagraphFormat.Alignment
            Dim anchor = tf.VerticalAnchor
            Dim cellText = tf.TextRange
            Dim cellLeft = cellShape.Left
            Dim cellTop = cellShape.Top

            Dim marginLeft = tf.MarginLeft
            Dim marginRight = tf.MarginRight
            Dim marginTop = tf.MarginTop
            Dim marginBottom = tf.MarginBottom

            Dim totalWidth = cellText.BoundWidth
            Dim totalHeight = cellText.BoundHeight
            Dim cellWidth = cellShape.Width
            Dim cellHeight = cellShape.Height

            ' Calculate horizontal offset
            Dim additionalLeftOffset = marginLeft
            Select Case alignment
                Case MsoParagraphAlignment.msoAlignCenter
                    additionalLeftOffset = marginLeft + (cellWidth - marginLeft - marginRight - totalWidth) / 2
                Case MsoParagraphAlignment.msoAlignRight
                    additionalLeftOffset = cellWidth - marginRight - totalWidth
            End Select

            ' Calculate vertical offset
            Dim additionalTopOffset = marginTop
            Select Case anchor
                Case MsoVerticalAnchor.msoAnchorMiddle
                    additionalTopOffset = marginTop + (cellHeight - marginTop - marginBottom - totalHeight) / 2
                Case MsoVerticalAnchor.msoAnchorBottom
                    additionalTopOffset = cellHeight - marginBottom - totalHeight
            End Select

            ' Show highlight for each character in the range
            For offset As Integer = 0 To length - 1
                Dim tr = tf.TextRange.Characters(charIndex + offset, 1)

                ' Ensure minimal highlight coordinates
                Dim boundLeft = tr.BoundLeft
                Dim boundTop = tr.BoundTop
                Dim boundWidth = If(tr.BoundWidth >= 1, tr.BoundWidth, 5)
                Dim boundHeight = If(tr.BoundHeight >= 1, tr.BoundHeight, 10)

                ' Relative offset within text block
                Dim relativeLeft = boundLeft - cellText.BoundLeft
                Dim relativeTop = boundTop - cellText.BoundTop

                ' Final absolute position on slide
                Dim finalLeft = cellLeft + additionalLeftOffset + relativeLeft
                Dim finalTop = cellTop + additionalTopOffset + relativeTop

                ' Add highlight shape
                Dim highlight = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, finalLeft, finalTop, boundWidth, boundHeight)
                With highlight
                    .Fill.Visible = Core.MsoTriState.msoTrue
                    .Fill.ForeColor.RGB = RGB(255, 165, 0) ' Orange
                    .Fill.Transparency = 0.2
                    .Line.Visible = Core.MsoTriState.msoFalse
                    .Name = "LeadingSpaceHighlight"
                    .ZOrder(Core.MsoZOrderCmd.msoBringToFront)
                End With
            Next

        Catch ex As Exception
            MsgBox("Highlight error (leading space): " & ex.Message)
        End Try
    End Sub
#End Region
#Region "Fonts - Table Cells"
    ''' <summary>
    ''' Lists cells whose text uses a font other than the layout's heading or body font. Each cell
    ''' is listed at most once, with its row, column and up to 30 characters of the paragraph that
    ''' failed.
    ''' </summary>
    Public Function GetIncorrectFontMatchesInTable(tableShape As PowerPoint.Shape, ByRef bodyFontOut As String) As List(Of (tableShape As PowerPoint.Shape, cellShape As PowerPoint.Shape, row As Integer, col As Integer, displayText As String))
        Dim matchesList As New List(Of (PowerPoint.Shape, PowerPoint.Shape, Integer, Integer, String))
        ' Tables not placed on a slide, such as those on a layout or master, return an empty list,
        ' and bodyFontOut is left unchanged.
        Dim slide As Slide = TryCast(tableShape.Parent, Slide)
        If slide Is Nothing Then Return matchesList

        Dim layout = slide.CustomLayout
        Dim layoutShapes = layout.Shapes
        Dim layoutHeadingFont As String = Nothing
        Dim layoutBodyFont As String = Nothing

        ' Scans the slide's custom layout for the title and body placeholders and stops as soon as
        ' both fonts are found.
        For Each shape In layoutShapes
            If shape.Type = MsoShapeType.msoPlaceholder Then
                Select Case shape.PlaceholderFormat.Type
                    Case PowerPoint.PpPlaceholderType.ppPlaceholderTitle
                        layoutHeadingFont = shape.TextFrame2.TextRange.Font.Name
                    Case PowerPoint.PpPlaceholderType.ppPlaceholderBody
                        layoutBodyFont = shape.TextFrame2.TextRange.Font.Name
                End Select
            End If

            If layoutHeadingFont IsNot Nothing AndAlso layoutBodyFont IsNot Nothing Then Exit For
        Next
        ' A layout without a body placeholder, such as title only, takes the master's body font.
        If layoutBodyFont Is Nothing Then layoutBodyFont = MasterBodyFont(slide)

        ' Names are cut at the first "(" and lowercased, so "Arial (Headings)" becomes "arial". A
        ' layout without a title placeholder leaves the heading font as "", which no non-blank
        ' cell font can equal.
        layoutHeadingFont = If(layoutHeadingFont, "").Split("("c)(0).Trim().ToLower()
        layoutBodyFont = If(layoutBodyFont, "").Split("("c)(0).Trim().ToLower()
        bodyFontOut = layoutBodyFont
        ' bodyFontOut receives the normalised, lowercase body font before any cells are checked,
        ' even when the shape holds no table.
        If tableShape.HasTable Then
            Dim tbl = tableShape.Table
            For row = 1 To tbl.Rows.Count
                For col = 1 To tbl.Columns.Count
                    Dim cell = tbl.Cell(row, col)
                    ' Only cells with text are checked; paragraphs are compared one at a time.
                    If cell.Shape.HasTextFrame AndAlso cell.Shape.TextFrame2.HasText = Core.MsoTriState.msoTrue Then
                        Dim tr2 = cell.Shape.TextFrame2.TextRange
                        Dim paraCount = tr2.Paragraphs(-1, -1).Count
                        For p = 1 To paraCount
                            Dim para = tr2.Paragraphs(p, -1)
                            Dim actualFontRaw = para.Font.Name
                            ' A paragraph whose font name comes back blank is skipped rather than
                            ' reported.
                            If String.IsNullOrWhiteSpace(actualFontRaw) Then Continue For

                            Dim normalized = actualFontRaw.Split("("c)(0).Trim().ToLower()

                            ' A paragraph passes when its normalised font equals either the
                            ' heading or the body font. Example: "Calibri Light (Headings)"
                            ' becomes "calibri light".
                            If normalized <> layoutHeadingFont AndAlso normalized <> layoutBodyFont Then
                                Dim displayText = para.Text.Trim()
                                If displayText.Length > 30 Then displayText = displayText.Substring(0, 30) & "..."
                                matchesList.Add((tableShape, cell.Shape, row, col, displayText))
                                ' The first failing paragraph records the cell and ends that
                                ' cell's scan, so each cell is reported only once.
                                Exit For
                            End If
                        Next
                    End If
                Next
            Next
        End If

        Return matchesList
    End Function
    ''' <summary>
    ''' Sets every paragraph of the cell to bodyFontName. When that name comes from
    ''' GetIncorrectFontMatchesInTable, it is the lowercase normalised form, e.g. "arial".
    ''' </summary>
    Public Sub FixFontInTableCell(cellShape As PowerPoint.Shape, bodyFontName As String)
        If cellShape.HasTextFrame AndAlso cellShape.TextFrame2.HasText = Core.MsoTriState.msoTrue Then
            Dim tr = cellShape.TextFrame2.TextRange
            Dim paraCount = tr.Paragraphs(-1, -1).Count
            For i = 1 To paraCount
                Dim para = tr.Paragraphs(i, -1)
                para.Font.Name = bodyFontName
            Next
        End If
    End Sub
#End Region
#Region "Charts"
    ''' <summary>
    ''' Checks the chart title, the legend, the primary category and value axes, and each series'
    ''' data labels against the layout fonts. It returns an element label with the font found, and
    ''' passes the normalised body font back through bodyFontOut.
    ''' </summary>
    Public Function GetFontMismatchesInChart(chartShape As PowerPoint.Shape, ByRef bodyFontOut As String) As List(Of (element As String, fontName As String))
        Dim mismatches As New List(Of (String, String))
        If chartShape.HasChart Then
            Dim chart As PowerPoint.Chart = chartShape.Chart
            Dim slide As Slide = TryCast(chartShape.Parent, Slide)
            If slide Is Nothing Then Return mismatches

            Dim layout = slide.CustomLayout
            Dim layoutShapes = layout.Shapes

            Dim layoutHeadingFont As String = Nothing
            Dim layoutBodyFont As String = Nothing

            For Each shape In layoutShapes
                If shape.Type = MsoShapeType.msoPlaceholder Then
                    Select Case shape.PlaceholderFormat.Type
                        Case PowerPoint.PpPlaceholderType.ppPlaceholderTitle
                            layoutHeadingFont = shape.TextFrame2.TextRange.Font.Name
                        Case PowerPoint.PpPlaceholderType.ppPlaceholderBody
                            layoutBodyFont = shape.TextFrame2.TextRange.Font.Name
                    End Select
                End If

                If layoutHeadingFont IsNot Nothing AndAlso layoutBodyFont IsNot Nothing Then Exit For
            Next
            ' A layout without a body placeholder, such as title only, takes the master's body font.
            If layoutBodyFont Is Nothing Then layoutBodyFont = MasterBodyFont(slide)

            layoutHeadingFont = If(layoutHeadingFont, "").Split("("c)(0).Trim().ToLower()
            layoutBodyFont = If(layoutBodyFont, "").Split("("c)(0).Trim().ToLower()
            bodyFontOut = layoutBodyFont
            ' Title, legend and axes are read through Format.TextFrame2, while data labels are
            ' read through DataLabels.Font.
            If chart.HasTitle Then
                Dim titleFont As String = chart.ChartTitle.Format.TextFrame2.TextRange.Font.Name
                If Not IsFontMatching(titleFont, layoutHeadingFont, layoutBodyFont) Then
                    mismatches.Add(("Chart Title", titleFont))
                End If
            End If

            If chart.HasLegend Then
                Dim legendFont As String = chart.Legend.Format.TextFrame2.TextRange.Font.Name
                If Not IsFontMatching(legendFont, layoutHeadingFont, layoutBodyFont) Then
                    mismatches.Add(("Legend", legendFont))
                End If
            End If

            ' An axis that does not exist throws when fetched; the catch skips it, so pie charts
            ' and the like only report their other elements.
            For Each axisType In {Microsoft.Office.Interop.Excel.XlAxisType.xlCategory,
                                  Microsoft.Office.Interop.Excel.XlAxisType.xlValue}
                Try
                    Dim axis = chart.Axes(axisType, PowerPoint.XlAxisGroup.xlPrimary)
                    If axis IsNot Nothing AndAlso axis.Format IsNot Nothing Then
                        Dim font = axis.Format.TextFrame2.TextRange.Font.Name
                        If Not IsFontMatching(font, layoutHeadingFont, layoutBodyFont) Then
                            mismatches.Add(($"{axisType} Axis", font))
                        End If
                    End If
                Catch ex As Exception
                    ' Skip if no axis
                End Try
            Next


            ' Series are counted from 1, and the label embeds the series number, e.g. "Data Labels
            ' (Series 2)".
            For i As Object = 1 To chart.SeriesCollection().Count
                With chart.SeriesCollection(i)
                    If .HasDataLabels Then
                        Dim font = .DataLabels.Font.Name
                        If Not IsFontMatching(font, layoutHeadingFont, layoutBodyFont) Then
                            mismatches.Add(($"Data Labels (Series {i})", font))
                        End If
                    End If
                End With
            Next
        End If
        Return mismatches
    End Function
    ' The font of the slide master's body placeholder, or Nothing when it has none.
    Private Function MasterBodyFont(slide As Slide) As String
        ' Returns the font of the first body placeholder on the slide's master.
        For Each shape In slide.Master.Shapes
            If shape.Type = MsoShapeType.msoPlaceholder AndAlso shape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderBody Then Return shape.TextFrame2.TextRange.Font.Name
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Applies the same cut-at-"(" and lowercase normalisation as the table check. headingFont and
    ''' bodyFont must already be normalised by the caller.
    ''' </summary>
    Private Function IsFontMatching(actualFont As String, headingFont As String, bodyFont As String) As Boolean
        ' A blank or missing font name counts as a match, so elements whose font cannot be read
        ' are never reported.
        If String.IsNullOrWhiteSpace(actualFont) Then Return True

        Dim normalized = actualFont.Split("("c)(0).Trim().ToLower()

        ' The heading font counts as a match
        If normalized = headingFont OrElse normalized = headingFont Then
            Return True
        End If

        ' When the font is not the heading font, the result depends only on equality with the body
        ' font.
        Return normalized = bodyFont
    End Function
    ''' <summary>
    ''' Sets one font name on the title, the legend, both primary axes' tick labels and all series
    ''' data labels, whether or not each element was reported by GetFontMismatchesInChart.
    ''' </summary>
    Public Sub FixChartFonts(chartShape As PowerPoint.Shape, fontName As String)
        If chartShape.HasChart Then
            Dim chart As PowerPoint.Chart = chartShape.Chart

            ' Title and legend
            If chart.HasTitle Then
                chart.ChartTitle.Format.TextFrame2.TextRange.Font.Name = fontName
            End If

            If chart.HasLegend Then
                chart.Legend.Format.TextFrame2.TextRange.Font.Name = fontName
            End If

            ' Axis labels
            For Each axisType In {
                Microsoft.Office.Interop.Excel.XlAxisType.xlCategory,
                Microsoft.Office.Interop.Excel.XlAxisType.xlValue
            }
                ' Setting the font on a missing axis throws; the empty catch skips that axis and
                ' goes on to the next.
                Try
                    Dim axis = chart.Axes(axisType, PowerPoint.XlAxisGroup.xlPrimary)
                    axis.TickLabels.Font.Name = fontName
                Catch
                    ' Skip if no axis
                End Try
            Next

            ' Series data labels
            For i As Object = 1 To chart.SeriesCollection().Count
                With chart.SeriesCollection(i)
                    If .HasDataLabels Then
                        .DataLabels.Font.Name = fontName
                    End If
                End With
            Next
        End If
    End Sub
#End Region


End Class
