' Scans the slides selected in the active PowerPoint window against brand formatting rules and
' builds a list of fixable issues in the task pane. The click handler resets the pane and reads
' its text and colour baselines from the slide master. For each selected slide it then builds
' title, footnote and slide-number rules from that slide's layout, and runs every shape through
' title, bullet, table, chart, spacing, font and fill-colour checks. Each finding becomes a
' checkbox row whose fix is a closure stored in the shared checkboxActions map. Slides with
' findings get a card with its own Fix button; if no slide has any, the pass panel is shown
' instead.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Button = System.Windows.Controls.Button
Imports Shape = Microsoft.Office.Interop.PowerPoint.Shape

Partial Public Class FormattingTaskPane
    Inherits UserControl

    ''' <summary>
    ''' Runs one full scan of the current slide selection. Everything it shows is rebuilt from
    ''' scratch on each click, so two clicks in a row give two independent result lists rather than
    ''' an accumulated one.
    ''' </summary>
    Private Sub StartScan_Click(sender As Object, e As RoutedEventArgs) Handles StartScan.Click
        Try
            ' The panel, the container list and the checkbox-to-action map are all cleared
            ' together. Old checkboxes would otherwise keep fix closures that point at shapes from
            ' an earlier scan, and FixAll-style handlers working over these collections would act
            ' on them again.
            ResultPanel.Children.Clear()
            Start.Visibility = Visibility.Collapsed
            BrandPassCheckedPanel.Visibility = Visibility.Collapsed
            ' AllIssueContainers and checkboxActions are shared with the fix handlers. They must
            ' be emptied here before any AddCheckbox call below refills them.
            AllIssueContainers.Clear()
            checkboxActions.Clear()
            ' Only the per-scan Fix All button is offered after a scan. The general variant stays
            ' hidden until some other path shows it.
            BtnFixAll.Visibility = Visibility.Visible
            BtnFixAllGeneral.Visibility = Visibility.Collapsed

            Dim clickedButton = DirectCast(sender, Button)

            ' ClearValue drops the locally set colours and weight, so the previously highlighted
            ' button falls back to its style or default look instead of keeping black-and-bold.
            If currentSelectedButton IsNot Nothing Then
                currentSelectedButton.ClearValue(BackgroundProperty)
                currentSelectedButton.ClearValue(ForegroundProperty)
                currentSelectedButton.ClearValue(FontWeightProperty)
            End If


            ' The clicked button is marked as the active one with a black background, white text
            ' and bold weight.
            clickedButton.Background = New SolidColorBrush(Color.FromRgb(0, 0, 0))
            clickedButton.Foreground = Brushes.White
            clickedButton.FontWeight = FontWeights.Bold

            ' Remembered so that the next scan click can undo this highlight through the
            ' ClearValue calls above.
            currentSelectedButton = clickedButton

            'Background on button here

            Dim activePresentation As Presentation = Globals.ThisAddIn.Application.ActivePresentation
            ' Only slides in the window's current selection are scanned, not the whole
            ' presentation.
            Dim selectedSlideRange = Globals.ThisAddIn.Application.ActiveWindow.Selection.SlideRange

            ' With nothing selected the handler exits after the reset above. In that case the pane
            ' shows neither results nor the pass panel.
            If selectedSlideRange Is Nothing OrElse selectedSlideRange.Count = 0 Then
                MsgBox("Please select one or more slides to scan.")
                Exit Sub
            End If

            ' Set to True as soon as any slide has at least one issue. It decides at the end
            ' whether the pass panel is shown.
            Dim anythingMismatched As Boolean = False

            ' The colour rule takes its theme from the first design's slide master; Designs is
            ' 1-based. The text rule below instead searches activePresentation.SlideMaster.
            Dim designMaster As Master = activePresentation.Designs(1).SlideMaster
            ' One colour rule serves every slide in the scan, because all of them are compared
            ' against the same master theme.
            Dim ColorRule As New ColorFormattingRule(designMaster)

            ' TextFormatRule stays Nothing unless a body placeholder is found on the master. The
            ' scan cannot continue without it, because every text, table and chart check calls it.
            Dim TextFormatRule As TextFormattingRule = Nothing
            Dim masterTextPlaceholder As Shape = Nothing

            ' The first master shape that passes all three tests wins. It must be a placeholder of
            ' body type, and its lower-cased name must contain "text placeholder" but not "title
            ' 1".
            For Each masterShape As Shape In activePresentation.SlideMaster.Shapes
                If masterShape.Type = MsoShapeType.msoPlaceholder Then
                    If masterShape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderBody Then
                        ' The name test is case-insensitive because both sides are lower-cased. A
                        ' shape named "Text Placeholder 2" matches; a body placeholder renamed to
                        ' anything else does not.
                        If masterShape.Name.ToLower.Contains("text placeholder") AndAlso Not masterShape.Name.ToLower.Contains("title 1") Then
                            masterTextPlaceholder = masterShape
                            Exit For
                        End If
                    End If
                End If
            Next
            ' When no shape on the master matches, the scan stops before looking at any slide, and
            ' the results panel stays empty.
            If masterTextPlaceholder IsNot Nothing Then
                TextFormatRule = New TextFormattingRule(masterTextPlaceholder)
            Else
                MsgBox("Text Placeholder not found on master slide.")
                Exit Sub
            End If

            'Main Loop
            For selectionIndex As Integer = 1 To selectedSlideRange.Count
                ' Declared inside the loop body, so every closure created for this slide captures
                ' this iteration's slide and not the last one scanned.
                Dim currentSlide = selectedSlideRange(selectionIndex)
                Dim slideLayout As CustomLayout = currentSlide.CustomLayout
                ' Slides without a custom layout are skipped entirely. No card appears for them,
                ' even if their shapes would have issues.
                If slideLayout Is Nothing Then Continue For

                'Title Format (font check)
                Dim masterTitlePlaceholder As Shape = Nothing
                ' First pass: the first title-type placeholder on the slide's layout becomes the
                ' reference for title font and position checks.
                For Each layoutShape As Shape In slideLayout.Shapes
                    If layoutShape.Type = MsoShapeType.msoPlaceholder Then
                        If layoutShape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderTitle Then
                            masterTitlePlaceholder = layoutShape
                            Exit For
                        End If
                    End If
                Next

                ' Fallback: Look for any shape with "title" in the name, maybe a text box maybe placeholder
                If masterTitlePlaceholder Is Nothing Then
                    ' Second pass, used only when the layout has no title placeholder. The first
                    ' shape whose lower-cased name contains "title", that is a placeholder or text
                    ' box, and that holds text is used instead.
                    For Each layoutShape As Shape In slideLayout.Shapes
                        If layoutShape.Name.ToLower().Contains("title") Then
                            ' Or does not short-circuit, but both operands only read the same Type
                            ' property, so evaluating both is harmless.
                            If layoutShape.Type = MsoShapeType.msoPlaceholder Or layoutShape.Type = MsoShapeType.msoTextBox Then
                                ' Check if it has text
                                If layoutShape.TextFrame2.HasText Then
                                    masterTitlePlaceholder = layoutShape
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If

                ' A new title rule is built for every slide, because layouts can differ. It is
                ' built even when neither search matched, and then it receives Nothing.
                Dim TitleFormatRule As New TitleFormattingRule(masterTitlePlaceholder)

                ' slideCard holds the header row and the issue list. It becomes the child of the
                ' white Border built once the slide is known to have issues.
                Dim slideCard As New StackPanel() With {.Margin = New Thickness(0, 0, 5, 0)}

                ' This is to label the header with the slide number
                Dim headerPanel As New StackPanel() With {
                .Orientation = Orientation.Horizontal
                }

                ' Tag keeps the slide's position in the presentation (SlideIndex), which can
                ' differ from its position in the selection. For example, selecting slides 3 and 7
                ' gives labels "Slide 3" and "Slide 7".
                Dim slideLabel As New TextBlock() With {
                .Text = $"Slide {currentSlide.SlideIndex}",
                .FontWeight = FontWeights.Bold,
                .Foreground = Brushes.Black,
                .VerticalAlignment = VerticalAlignment.Top,
                .Tag = currentSlide.SlideIndex,
                .FontSize = 12
                }

                ' Display Slidenumber and title in the one stackpanel here.
                Dim allIssuesPanel As New StackPanel()

                ' Create a flag variable to see if the specific slide has brand issues.
                Dim hasIssues As Boolean = False

                'Footnote text format AND Slide number presence/format rule initializing
                Dim SlideNumberRule As New SlideNumberFormattingRule(currentSlide.CustomLayout)
                ' The footnote and slide-number rules are both built from the slide's own layout.
                ' Their checks therefore compare each slide to its own layout's reference shapes.
                Dim FooterRule As New FootnoteFormattingRule(currentSlide.CustomLayout)

                'Footnote Text Format Rule
                'Since we only care if it's wrong, we run in an if to see if the footer is correct
                If Not FooterRule.IsFooterCorrect(currentSlide) Then
                    ' Any finding on the slide sets this flag. Only flagged slides get a card
                    ' below.
                    hasIssues = True
                    ' All three lambdas capture FooterRule and currentSlide. Both are locals of
                    ' this iteration, so each footnote entry fixes its own slide.
                    AddCheckbox(allIssuesPanel, "Footnote Format", checkboxActions, Sub() Footer_FixButtonClick(FooterRule, currentSlide), Sub() FooterCheckbox_Checked(FooterRule, currentSlide), Sub() FooterCheckbox_Unchecked(FooterRule, currentSlide), False)
                End If
                'End Footnote Text Rule

                'Slide Number Rule and fix
                If SlideNumberRule.IsActive Then

                    ' Missing and misplaced are tested as alternatives. A slide gets at most one
                    ' slide-number entry, and the position check runs only when a number is
                    ' present.
                    If SlideNumberRule.IsSlideNumberMissing(currentSlide) Then
                        hasIssues = True
                        AddCheckbox(allIssuesPanel, "Slide Number Missing", checkboxActions, Sub() SlideNumber_FixButtonClick(SlideNumberRule, currentSlide), Sub() SlideNumberCheckbox_Checked(SlideNumberRule, currentSlide), Sub() SlideNumberCheckbox_Unchecked(SlideNumberRule, currentSlide), False)
                    ElseIf Not SlideNumberRule.IsSlideNumberPositionCorrect(currentSlide) Then
                        hasIssues = True
                        ' The position entry shares its checked and unchecked actions with the
                        ' missing-number entry. Only the fix differs.
                        AddCheckbox(allIssuesPanel, "Slide Number Format", checkboxActions, Sub() SlideNumberPosition_FixButtonClick(SlideNumberRule, currentSlide), Sub() SlideNumberCheckbox_Checked(SlideNumberRule, currentSlide), Sub() SlideNumberCheckbox_Unchecked(SlideNumberRule, currentSlide), False)
                    End If
                End If
                'End of Slide Number Rule and fix


                'Run through each shape on the page.
                For Each sh As Shape In currentSlide.Shapes

                    ' Skips Nothing entries before any property access, which would otherwise
                    ' throw into the per-shape handler.
                    If sh Is Nothing Then Continue For

                    ' Any exception in here ends the checks for this shape only, with a message.
                    ' Issues already added for it stay in the panel, and the loop moves on to the
                    ' next shape.
                    Try
                        ' Title checks apply only to placeholders of title type. A text box that
                        ' only looks like a title is left to the general text checks below.
                        If sh.Type = MsoShapeType.msoPlaceholder Then

                            If sh.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderTitle Then
                                ' All five font checks run, and any failure sets this one flag.
                                ' Three wrong properties still produce a single "Title Format"
                                ' entry, whose fix is expected to correct them together.
                                Dim titleFormatIssue As Boolean = False
                                'TITLE PLACEHOLDER FONT CHECK.  ONLY LATER MODIFY IF WE WANT TO MODIFY THE BRAND RULES
                                If Not TitleFormatRule.IsFontNameCorrect(sh) Then titleFormatIssue = True
                                If Not TitleFormatRule.IsFontSizeCorrect(sh) Then titleFormatIssue = True
                                If Not TitleFormatRule.IsFontBoldCorrect(sh) Then titleFormatIssue = True
                                If Not TitleFormatRule.IsFontItalicCorrect(sh) Then titleFormatIssue = True
                                If Not TitleFormatRule.IsFontColorCorrect(sh) Then titleFormatIssue = True
                                If titleFormatIssue Then
                                    hasIssues = True
                                    AddCheckbox(allIssuesPanel, "Title Format", checkboxActions, Sub() Title_FixButtonClick(TitleFormatRule, sh), Sub() TitleCheckbox_Checked(TitleFormatRule, sh), Sub() TitleCheckbox_Unchecked(TitleFormatRule, sh), False)
                                End If
                                ' End Title Placeholder Format
                                'Title Placeholder Position
                                If Not TitleFormatRule.IsPositionCorrect(sh) Then
                                    hasIssues = True
                                    AddCheckbox(allIssuesPanel, "Title Placeholder Position", checkboxActions, Sub() Title_Position_FixButtonClick(TitleFormatRule, sh), Sub() TitleCheckbox_Checked(TitleFormatRule, sh), Sub() TitleCheckbox_Unchecked(TitleFormatRule, sh), False)
                                End If
                                ' End Title Placeholder Position

                            End If
                        End If

                        'RULES RELATED TO TITLE ENDED HERE.

                        ' Next is bullets and indents.
                        If SafeHasTextFrame(sh) AndAlso sh.TextFrame2.HasText Then

                            ' Repeats the guard above with HasTextFrame instead of
                            ' SafeHasTextFrame. Both must pass before the bullet check runs.
                            If sh.HasTextFrame AndAlso sh.TextFrame2.HasText Then

                                'Add catch for autoshapes
                                If sh.TextFrame2 Is Nothing Then Continue For

                                ' The whole text of the shape. Paragraphs are then addressed by
                                ' 1-based number on this range.
                                Dim shapeRange As TextRange2 = sh.TextFrame2.TextRange
                                ' sourceMap gives the indent level for each paragraph number. It
                                ' is read for every number from 1 to paraCount in the loop below.
                                Dim sourceMap = DetectBulletLevelsFromTextbox(shapeRange)

                                Dim mismatchParagraphs As New List(Of Integer)
                                Dim paragraphData As New Dictionary(Of Integer, (TextRange2 As TextRange2, IndentLevel As Integer))()

                                ' Paragraphs(-1, -1) covers all paragraphs, so Count is the
                                ' paragraph total used as the loop bound.
                                Dim paraCount As Integer = shapeRange.Paragraphs(-1, -1).Count

                                For i As Integer = 1 To paraCount
                                    Dim paraRange As TextRange2 = shapeRange.Paragraphs(i, -1)  ' Single paragraph
                                    ' The level that is expected is taken from sourceMap, not read
                                    ' from the paragraph's own format. DetectBulletMismatch then
                                    ' compares the two.
                                    Dim indentLevel As Integer = sourceMap(i)

                                    ' Only whether the list is empty matters here. The mismatch
                                    ' descriptions themselves are not shown in the pane.
                                    Dim mismatches As List(Of String) = DetectBulletMismatch(paraRange, indentLevel)
                                    If mismatches.Any() Then
                                        mismatchParagraphs.Add(i)
                                        ' Each mismatched paragraph is stored with its range and
                                        ' expected level. The fix later works from exactly this
                                        ' set.
                                        paragraphData(i) = (paraRange, indentLevel)
                                    End If
                                Next

                                ' All mismatched paragraphs of one shape collapse into a single
                                ' entry rather than one entry per paragraph.
                                If mismatchParagraphs.Any() Then
                                    hasIssues = True

                                    ' Builds the paragraph list for the label. For example,
                                    ' mismatches in paragraphs 2 and 5 give "Bullet Format and
                                    ' Indents (Paragraphs 2, 5)".
                                    Dim paragraphList As String = String.Join(", ", mismatchParagraphs)

                                    ' This entry has no hover or leave action. Its fix builds a
                                    ' new rule object from this shape's paragraphData each time
                                    ' it runs.
                                    AddCheckbox(allIssuesPanel, $"Bullet Format and Indents (Paragraphs {paragraphList})", checkboxActions,
                                                Sub()
                                                    ' paragraphData was declared inside this shape's
                                                    ' block, so the closure keeps this shape's
                                                    ' dictionary even after the scan has moved on to
                                                    ' other shapes.
                                                    Dim bulletRule As New BulletLevelFormattingPerRule()
                                                    bulletRule.ParagraphData = paragraphData
                                                    bulletRule.FixAllMismatches()
                                                End Sub, Nothing, Nothing, False)
                                End If

                            End If
                        End If


                        'New Table Section.
                        If SafeHasTable(sh) Then

                            ' Each table check is wrapped in its own HasTable test, so the three
                            ' table sections can be read and changed independently.
                            If sh.HasTable Then

                                ' Each match is a tuple. Item2 is the cell's shape, Item3 the text
                                ' to display, Item4 the character index and Item5 the length of
                                ' the spaces.
                                Dim tableDoubleSpaceMatches = TextFormatRule.GetDoubleSpaceMatchesInTable(sh)

                                If tableDoubleSpaceMatches.Count > 0 Then
                                    hasIssues = True
                                    For Each doubleSpaceData In tableDoubleSpaceMatches
                                        ' Item1 of the tuple is not read here. The locals are
                                        ' declared inside the loop body, so each checkbox's
                                        ' lambdas capture their own cell and position.
                                        Dim currentCell As Shape = doubleSpaceData.Item2
                                        Dim currentText As String = doubleSpaceData.Item3
                                        Dim currentCharIndex As Integer = doubleSpaceData.Item4
                                        Dim currentLength As Integer = doubleSpaceData.Item5

                                        ' One entry per match. A table with three double-space
                                        ' runs gives three rows, each fixing and showing only its
                                        ' own run.
                                        AddCheckbox(allIssuesPanel,
                                                     $"Double Spaces in Table ({currentText})",
                                                     checkboxActions,
                                                     Sub() currentCell.FixSpaceMatch(currentCharIndex, currentLength),
                                                     Sub() currentCell.ShowSpaceMatch(currentCharIndex, currentLength),
                                                     AddressOf TextFormatRule.ClearDoubleSpaceBoxesInTable,
                                                     False)
                                    Next
                                End If
                            End If

                            If sh.HasTable Then

                                ' Leading-space matches use the same tuple layout as the
                                ' double-space matches, and Item1 is also read here.
                                Dim leadingSpaceMatches = TextFormatRule.GetLeadingSpaceMatchesInTable(sh)

                                If leadingSpaceMatches.Count > 0 Then
                                    hasIssues = True

                                    For Each leadingSpaceData In leadingSpaceMatches
                                        ' Extract variables from the tuple
                                        Dim currentTable As Shape = leadingSpaceData.Item1
                                        Dim currentCell As Shape = leadingSpaceData.Item2
                                        Dim currentText As String = leadingSpaceData.Item3
                                        Dim currentCharIndex As Integer = leadingSpaceData.Item4
                                        Dim currentLength As Integer = leadingSpaceData.Item5

                                        ' The unchecked action is ClearLeadingSpaceBoxesInTable
                                        ' bound to this scan's TextFormatRule. It clears the
                                        ' table's leading-space highlights, not the double-space
                                        ' ones.
                                        AddCheckbox(allIssuesPanel, $"Leading Spaces in Table ({currentText})", checkboxActions,
                                                    Sub() currentCell.FixSpaceMatch(currentCharIndex, currentLength),
                                                    Sub() currentCell.ShowSpaceMatch(currentCharIndex, currentLength),
                                                    AddressOf TextFormatRule.ClearLeadingSpaceBoxesInTable,
                                                    False)
                                    Next
                                End If
                            End If

                            ' This next part is for Tables, to check the text in tables to see if anyone is using a different font from the standard.
                            If sh.HasTable Then

                                ' The closures below capture the variable itself, so FixCellFont
                                ' receives whatever bodyFont holds when a fix runs, including any
                                ' value stored by the call on the next line.
                                Dim bodyFont As String = ""
                                ' Returns one tuple per offending cell. Item2 is the cell shape
                                ' and Item5 the text shown in the label.
                                Dim incorrectFontMatches = TextFormatRule.GetIncorrectFontMatchesInTable(sh, bodyFont)

                                If incorrectFontMatches.Count > 0 Then
                                    hasIssues = True

                                    ' One entry per cell, and each entry's fix rewrites only its
                                    ' own cell's font.
                                    For Each fontData In incorrectFontMatches
                                        Dim currentCell As Shape = fontData.Item2
                                        Dim displayText As String = fontData.Item5

                                        AddCheckbox(allIssuesPanel, $"Font mismatch in table: ({displayText})", checkboxActions,
                                                    Sub() currentCell.FixCellFont(bodyFont),
                                                    Nothing, Nothing, False)
                                    Next
                                End If
                            End If
                        End If

                        'Chart font check
                        If SafeHasChart(sh) Then
                            ' A fresh bodyFont is declared in this block, so chart fixes never see
                            ' the value held by the table section's variable.
                            If sh.HasChart Then

                                ' The chart checkboxes share bodyFont the same way. sh is the
                                ' For Each variable, which a VB lambda captures per iteration, so
                                ' each box targets its own chart shape.
                                Dim bodyFont As String = "" ' reset the string for the text box

                                ' Font Mismatch
                                Dim fontMismatches = TextFormatRule.GetFontMismatchesInChart(sh, bodyFont)
                                If fontMismatches.Count > 0 Then
                                    hasIssues = True

                                    ' Every chart entry calls FixChartFonts on the whole chart, so
                                    ' fixing any one of them corrects all elements of that chart.
                                    For Each match In fontMismatches
                                        Dim element As String = match.Item1
                                        Dim fontName As String = match.Item2

                                        AddCheckbox(allIssuesPanel, $"Font mismatch in chart ({element}: {fontName})", checkboxActions,
                                                    Sub() sh.FixChartFonts(bodyFont),
                                                    Nothing, Nothing, False)
                                    Next
                                End If ' End Mismatch font
                            End If
                        End If

                        ' The second text section tests TextFrame2 first and then TextFrame. Both
                        ' must report text before the spacing and font checks run.
                        If SafeHasTextFrame(sh) AndAlso sh.TextFrame2.HasText Then
                            If sh.HasTextFrame AndAlso sh.TextFrame.HasText Then

                                ' Like the bullet guard, Continue For here ends all remaining
                                ' checks for this shape, including the fill-colour check below.
                                If sh.TextFrame Is Nothing Then Continue For   'Another catch.

                                ' The cheap yes/no test runs first. The per-match list is built
                                ' only when it reports double spaces.
                                If TextFormatRule.HasDoubleSpaces(sh) Then
                                    hasIssues = True

                                    ' Highlight boxes are cleared before this shape's matches are
                                    ' gathered. The same clear method is then used as both of the
                                    ' entry's extra actions.
                                    TextFormatRule.ClearDoubleSpaceBoxes()
                                    Dim doubleSpaceMatches = TextFormatRule.GetDoubleSpaceMatches(sh)

                                    ' For double spaces, the same clear action serves on hover and
                                    ' on leaving the row.
                                    For Each doubleSpaceData In doubleSpaceMatches
                                        ' Extract variables from the tuple
                                        Dim currentText As String = doubleSpaceData.Item1
                                        ' Item2 is the start index of the run and Item3 its
                                        ' length. Only the start index is passed to the fix below.
                                        Dim currentStartIndex As Integer = doubleSpaceData.Item2
                                        Dim currentLength As Integer = doubleSpaceData.Item3

                                        ' Handle the issue
                                        AddCheckbox(allIssuesPanel, $"Double Spaces ({currentText})", checkboxActions,
                                        Sub() sh.FixSpaceMatch(currentStartIndex),
                                        AddressOf TextFormatRule.ClearDoubleSpaceBoxes,
                                        AddressOf TextFormatRule.ClearDoubleSpaceBoxes,
                                        False)
                                    Next

                                End If

                                ' This is manually inserted leading spaces.  NOT the pargraph indented spaces.
                                Dim leadingSpaceMatches = TextFormatRule.GetLeadingSpaceMatches(sh)

                                ' Leading spaces are checked even when no double spaces were
                                ' found, so a shape can produce rows of both kinds.
                                If leadingSpaceMatches.Count > 0 Then
                                    hasIssues = True

                                    ' Earlier leading-space highlights are cleared before new rows
                                    ' are added for this shape.
                                    TextFormatRule.ClearLeadingSpaceBoxes()

                                    For Each leadingSpaceData In leadingSpaceMatches
                                        ' Extract variables from the tuple
                                        Dim currentShape As Shape = leadingSpaceData.Item1
                                        Dim currentText As String = leadingSpaceData.Item2
                                        Dim currentStartIndex As Integer = leadingSpaceData.Item3
                                        Dim currentLength As Integer = leadingSpaceData.Item4

                                        'This checks for manual double spacing to left sides of sentences
                                        AddCheckbox(allIssuesPanel, $"Leading Spaces ({currentText})", checkboxActions,
                                        Sub() currentShape.FixSpaceMatch(currentStartIndex, currentLength),
                                        Sub() currentShape.ShowSpaceMatch(currentStartIndex, currentLength),
                                        AddressOf TextFormatRule.ClearLeadingSpaceBoxes,
                                        False)
                                    Next
                                End If

                                ' Old Font Rule Used Globally here.
                                If Not TextFormatRule.IsTextFontNameCorrect(sh) Then
                                    ' The font name is checked on every text shape, independent of
                                    ' the spacing results above.
                                    hasIssues = True
                                    ' A short sample of the shape's text labels the entry, so the
                                    ' user can tell which shape has the wrong font.
                                    Dim sampleText As String = GetSampleText(sh)
                                    ' The unchecked action takes only the rule, not the shape. It
                                    ' resets the rule's own highlight state.
                                    AddCheckbox(allIssuesPanel, $"Font (""{sampleText}"")", checkboxActions, Sub() Font_FixButtonClick(TextFormatRule, sh), Sub() FontCheckbox_Checked(TextFormatRule, sh), Sub() FontCheckbox_Unchecked(TextFormatRule), False)
                                End If

                                ' End of textframe for color check here
                            End If
                        End If

                        'COLOR RULE
                        'Color formatting first
                        Dim NonThemeFilledShapes = ColorRule.GetNonThemeFilledShapes(sh)

                        For Each NonThemeFilledShape As Shape In NonThemeFilledShapes

                            ' Groups are skipped here. Only shapes that are not groups in the
                            ' returned set are offered a colour fix.
                            If NonThemeFilledShape.Type = MsoShapeType.msoGroup Then
                                Continue For
                            End If

                            ' SafeFillCheck must return True before a shape is reported, which
                            ' filters the candidate list a second time.
                            If SafeFillCheck(NonThemeFilledShape) = True Then

                                hasIssues = True

                                ' The picker lists the theme colours. The value chosen in it is
                                ' what ApplySelectedThemeFill applies when the checkbox's action
                                ' runs.
                                Dim shapeFillComboBox As New ComboBox()

                                shapeFillComboBox.Width = 100
                                shapeFillComboBox.Height = 25
                                shapeFillComboBox.Margin = New Thickness(23, 4, 0, 4)
                                ' Tag keeps the shape with the picker, so handlers that receive
                                ' only the ComboBox can still find the shape.
                                shapeFillComboBox.Tag = NonThemeFilledShape
                                shapeFillComboBox.HorizontalAlignment = HorizontalAlignment.Left
                                shapeFillComboBox.Padding = New Thickness(6, 2, 6, 2)
                                shapeFillComboBox.FontSize = 10
                                shapeFillComboBox.VerticalContentAlignment = VerticalAlignment.Center
                                shapeFillComboBox.Foreground = Brushes.Black
                                shapeFillComboBox.Background = Brushes.White
                                shapeFillComboBox.BorderThickness = New Thickness(1)
                                shapeFillComboBox.BorderBrush = New SolidColorBrush(Color.FromRgb(200, 200, 200))
                                shapeFillComboBox.SnapsToDevicePixels = True

                                ' One item per theme colour name, in the order the rule returns
                                ' them. Each item shows a 12×12 swatch next to the name.
                                For Each themeColorName As String In ColorRule.GetThemeColorNames()
                                    ' Retrieve color for swatch
                                    Dim swatchBrush As New SolidColorBrush(ColorRule.GetColorBrush(themeColorName))

                                    ' Create swatch 
                                    Dim swatchRect As New Rectangle() With {
                                        .Width = 12,
                                        .Height = 12,
                                        .Margin = New Thickness(0, 0, 5, 0),
                                        .Fill = swatchBrush,
                                        .Stroke = Brushes.Black,
                                        .StrokeThickness = 0.5
                                    }

                                    ' Create label
                                    Dim labelText As New TextBlock() With {
                                        .Text = themeColorName,
                                        .VerticalAlignment = VerticalAlignment.Center,
                                        .FontSize = 10,
                                        .Foreground = Brushes.Black
                                    }


                                    Dim swatchPanel As New StackPanel() With {
                                    .Orientation = Orientation.Horizontal
                                }
                                    swatchPanel.Children.Add(swatchRect)
                                    swatchPanel.Children.Add(labelText)


                                    ' Create ComboBoxItem using swatchPanel as its content
                                    Dim item As New ComboBoxItem()
                                    ' The swatch panel is the visible content, while Tag carries
                                    ' the plain colour name for code that reads the selection.
                                    item.Content = swatchPanel
                                    item.Tag = themeColorName
                                    ' The hover handlers are attached to each item, not to the
                                    ' ComboBox, so they fire per colour while the list is open.
                                    AddHandler item.MouseEnter, AddressOf ItemLabel_MouseEnter
                                    AddHandler item.MouseLeave, AddressOf ItemLabel_MouseLeave

                                    ' Add item to the ComboBox
                                    shapeFillComboBox.Items.Add(item)
                                Next

                                ' The first theme colour is preselected, so the fix has a colour
                                ' to apply even if the user never opens the picker.
                                shapeFillComboBox.SelectedIndex = 0

                                Dim currentColor As Integer
                                Dim red As Byte
                                Dim green As Byte
                                Dim blue As Byte
                                ' Office stores the fill colour as one integer with red in the
                                ' lowest byte, then green, then blue.
                                currentColor = NonThemeFilledShape.Fill.ForeColor.RGB
                                ' Example: &H336699 gives red = &H99 (153), green = &H66 (102) and
                                ' blue = &H33 (51), so the WPF colour is #996633. Shift binds
                                ' tighter than And, so each line shifts first and then masks.
                                red = CType(currentColor And &HFF, Byte)
                                green = CType(currentColor >> 8 And &HFF, Byte)
                                blue = CType(currentColor >> 16 And &HFF, Byte)

                                ' Convert RGB to Brush color for WPF
                                Dim convertedColor As Color = Color.FromArgb(255, red, green, blue)


                                ' This swatch shows the shape's current off-theme colour beside
                                ' the label, for comparison with the theme swatches.
                                Dim InvalidColorRectangle As New Rectangle()

                                InvalidColorRectangle.Width = 12
                                InvalidColorRectangle.Height = 12
                                InvalidColorRectangle.Margin = New Thickness(0, 0, 6, 0)
                                InvalidColorRectangle.Fill = New SolidColorBrush(convertedColor)
                                InvalidColorRectangle.Stroke = Brushes.Black
                                InvalidColorRectangle.StrokeThickness = 0.5
                                InvalidColorRectangle.VerticalAlignment = VerticalAlignment.Center

                                Dim colorNoneLabelText As New TextBlock() With {
                                            .Text = "Shape Fill Color not in Theme",
                                            .VerticalAlignment = VerticalAlignment.Center,
                                            .FontSize = 10,
                                            .Foreground = Brushes.Black
                                        }

                                Dim colorNonePanel As New StackPanel() With {
                                    .Orientation = Orientation.Horizontal
                                }
                                colorNonePanel.Children.Add(InvalidColorRectangle)
                                colorNonePanel.Children.Add(colorNoneLabelText)

                                ' This checkbox is added directly rather than through AddCheckbox,
                                ' so its look comes from the template built below.
                                Dim ColorNoneCheckBox As New CheckBox()
                                ColorNoneCheckBox.Content = colorNonePanel

                                ColorNoneCheckBox.Margin = New Thickness(0, 5, 0, 5)
                                ColorNoneCheckBox.VerticalContentAlignment = VerticalAlignment.Center
                                ColorNoneCheckBox.HorizontalContentAlignment = HorizontalAlignment.Left

                                ' The template root is a horizontal StackPanel holding the box and
                                ' then the content presenter that shows colorNonePanel.
                                Dim checkBoxVisualTree As New FrameworkElementFactory(GetType(StackPanel))
                                checkBoxVisualTree.SetValue(StackPanel.OrientationProperty, Orientation.Horizontal)

                                Dim borderFactory As New FrameworkElementFactory(GetType(Border))
                                ' The name lets the trigger setters below target this Border
                                ' through their TargetName argument.
                                borderFactory.Name = "CheckBoxBorder"
                                borderFactory.SetValue(Border.WidthProperty, 18.0)
                                borderFactory.SetValue(Border.HeightProperty, 18.0)
                                borderFactory.SetValue(Border.CornerRadiusProperty, New CornerRadius(3))
                                borderFactory.SetValue(Border.BackgroundProperty, Brushes.White)
                                borderFactory.SetValue(Border.BorderBrushProperty, Brushes.Black)
                                borderFactory.SetValue(Border.BorderThicknessProperty, New Thickness(1))
                                borderFactory.SetValue(Border.MarginProperty, New Thickness(0, 0, 8, 0))
                                borderFactory.SetValue(Border.VerticalAlignmentProperty, VerticalAlignment.Center)

                                Dim checkPathFactory As New FrameworkElementFactory(GetType(System.Windows.Shapes.Path))
                                checkPathFactory.Name = "CheckPath"
                                ' The path draws a tick inside the 18×18 box. It starts collapsed
                                ' and is shown only by the IsChecked trigger.
                                checkPathFactory.SetValue(System.Windows.Shapes.Path.DataProperty, Geometry.Parse("M 4 8 L 7 11 L 14 4"))
                                checkPathFactory.SetValue(System.Windows.Shapes.Path.StrokeProperty, Brushes.Black)
                                checkPathFactory.SetValue(System.Windows.Shapes.Path.StrokeThicknessProperty, 2.0)
                                checkPathFactory.SetValue(System.Windows.Shapes.Path.StrokeStartLineCapProperty, PenLineCap.Round)
                                checkPathFactory.SetValue(System.Windows.Shapes.Path.StrokeEndLineCapProperty, PenLineCap.Round)
                                checkPathFactory.SetValue(System.Windows.Shapes.Path.MarginProperty, New Thickness(0, 0, 2, 2))
                                checkPathFactory.SetValue(System.Windows.Shapes.Path.HorizontalAlignmentProperty, HorizontalAlignment.Center)
                                checkPathFactory.SetValue(System.Windows.Shapes.Path.VerticalAlignmentProperty, VerticalAlignment.Center)
                                checkPathFactory.SetValue(System.Windows.Shapes.Path.VisibilityProperty, Visibility.Collapsed)

                                borderFactory.AppendChild(checkPathFactory)

                                Dim contentPresenterFactory As New FrameworkElementFactory(GetType(ContentPresenter))
                                contentPresenterFactory.SetValue(ContentPresenter.VerticalAlignmentProperty, VerticalAlignment.Center)

                                checkBoxVisualTree.AppendChild(borderFactory)
                                checkBoxVisualTree.AppendChild(contentPresenterFactory)

                                ' Template and triggers are built anew for each off-theme shape,
                                ' so no template instance is shared between checkboxes.
                                Dim checkBoxTemplate = New ControlTemplate(GetType(CheckBox)) With {.VisualTree = checkBoxVisualTree}

                                ' When checked, the box border thickens to 1.5 and the tick path
                                ' becomes visible.
                                Dim isCheckedTrigger = New Trigger With {
                                        .Property = ToggleButton.IsCheckedProperty,
                                        .Value = True}
                                isCheckedTrigger.Setters.Add(New Setter(Border.BackgroundProperty, Brushes.White, "CheckBoxBorder"))
                                isCheckedTrigger.Setters.Add(New Setter(Border.BorderBrushProperty, Brushes.Black, "CheckBoxBorder"))
                                isCheckedTrigger.Setters.Add(New Setter(Border.BorderThicknessProperty, New Thickness(1.5), "CheckBoxBorder"))
                                isCheckedTrigger.Setters.Add(New Setter(System.Windows.Shapes.Path.VisibilityProperty, Visibility.Visible, "CheckPath"))

                                ' Hovering thickens the border to the same 1.5 without showing the
                                ' tick, so hover and checked look alike apart from the mark.
                                Dim isHoverOverTrigger = New Trigger With {
                                .Property = UIElement.IsMouseOverProperty,
                                .Value = True}
                                isHoverOverTrigger.Setters.Add(New Setter(Border.BorderBrushProperty, Brushes.Black, "CheckBoxBorder"))
                                isHoverOverTrigger.Setters.Add(New Setter(Border.BorderThicknessProperty, New Thickness(1.5), "CheckBoxBorder"))

                                checkBoxTemplate.Triggers.Add(isCheckedTrigger)
                                checkBoxTemplate.Triggers.Add(isHoverOverTrigger)

                                ColorNoneCheckBox.Template = checkBoxTemplate

                                allIssuesPanel.Children.Add(ColorNoneCheckBox)
                                ' The picker is placed directly under its checkbox in the slide's
                                ' issue list.
                                allIssuesPanel.Children.Add(shapeFillComboBox)

                                ' Registered straight into the shared map under this checkbox. The
                                ' closure captures the For Each variable and this iteration's
                                ' locals, so each entry fixes its own shape with its own picker.
                                checkboxActions(ColorNoneCheckBox) = Sub() ApplySelectedThemeFill(NonThemeFilledShape, shapeFillComboBox, ColorNoneCheckBox)

                            End If
                        Next

                        'END OF COLOR RULE GLOBALLY.

                    Catch ex As Exception
                        ' The message names the slide through the label's text, for example "Slide
                        ' 4", so the failing shape can be found.
                        MsgBox("Error checking a shape on " & slideLabel.Text & ": " & ex.Message)
                    End Try
                Next
                ' End of look at all the shapes ******************************************************************

                If hasIssues Then
                    ' Create container for the slide's issues
                    anythingMismatched = True

                    ' Button for less clutter
                    Dim fixButton As New Button()
                    ' Each slide card gets its own Fix button, added after all of that slide's
                    ' issue rows.
                    fixButton.Content = "Fix"
                    fixButton.Margin = New Thickness(0, 5, 0, 0)
                    fixButton.Width = 100 ' Make it a small button
                    fixButton.Height = 30
                    fixButton.HorizontalAlignment = HorizontalAlignment.Left


                    ' 1.0 Modern Fix Button Font Style
                    StyleModernFixButton(fixButton)

                    'End Modern Fix Button Font Style

                    Dim allIssuesContainer As New Border()

                    ' The lambda captures the allIssuesContainer variable, not its current value.
                    ' When clicked it passes the Border assigned a few lines below, the one
                    ' actually placed in ResultPanel.
                    AddHandler fixButton.Click, Sub() FixSlideIssues(allIssuesPanel, allIssuesContainer, fixButton)

                    ' Add the slide number to the header, then the header and the issues to the slide card
                    headerPanel.Children.Add(slideLabel)
                    slideCard.Children.Add(headerPanel)
                    slideCard.Children.Add(allIssuesPanel)
                    ' The Fix button becomes the last child of allIssuesPanel, after every issue
                    ' row and colour picker.
                    allIssuesPanel.Children.Add(fixButton)

                    ' Slide Number Change Here and Shape Margins.
                    'This is where you change the slide margins.  Thickness = left, top, right, bottom margins.
                    allIssuesContainer = New Border() With {
                        .Background = Brushes.White,
                        .CornerRadius = New CornerRadius(5),
                        .Padding = New Thickness(10),
                        .Margin = New Thickness(0, 0, 10, 10),
                        .Child = slideCard
                    }

                    'ResultPanel is our main INFO BOX for everything.  It has scroll viewer config in the xaml
                    ResultPanel.Children.Add(allIssuesContainer)

                    ' Add the entire container to the list of containers
                    AllIssueContainers.Add(slideCard)

                    ' Clicking the "Slide N" label calls SlideLabel_MouseLeftButtonUp with this
                    ' slide's card.
                    AddHandler slideLabel.MouseLeftButtonUp, Sub() SlideLabel_MouseLeftButtonUp(slideCard)

                End If

            Next
            ' End of Big Scan loop for each slide here.

            If Not anythingMismatched Then
                ' Shown only when every scanned slide passed all checks. The early exits above
                ' leave it collapsed.
                BrandPassCheckedPanel.Visibility = Visibility.Visible

            End If



        Catch ex As Exception
            ' Any failure outside the per-shape handler ends the whole scan. Cards already added
            ' stay in the pane.
            MsgBox("Error during scan: " & ex.Message)
        End Try
    End Sub


End Class
