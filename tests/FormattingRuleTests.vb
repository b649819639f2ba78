Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports SelroTro
Imports Xunit

' The Global Check rules on stand-in slides: each flags its mismatch, passes a correct slide, and
' its fix makes the check pass.
Public Class FormattingRuleTests

    Private Shared Function NewSlide(layout As PpSlideLayout) As Slide
        ' Builds a one-slide presentation in a new Application object without calling Deck.Start,
        ' so the rules are exercised apart from the add-in.
        Return New Application().Presentations.Add().Slides.Add(1, layout)
    End Function

    Private Shared Function Placeholder(shapes As Shapes, kind As PpPlaceholderType) As Shape
        ' AndAlso reads PlaceholderFormat only for placeholders, because PowerPoint raises an
        ' error for other shapes; First throws InvalidOperationException when no placeholder of
        ' that kind exists.
        Return shapes.Cast(Of Shape)().First(Function(s) s.Type = MsoShapeType.msoPlaceholder AndAlso s.PlaceholderFormat.Type = kind)
    End Function

    ' Copies a placeholder of the slide's layout onto the slide (as showing a footer does).
    Private Shared Function FromLayout(slide As Slide, kind As PpPlaceholderType) As Shape
        Placeholder(slide.CustomLayout.Shapes, kind).Copy()
        ' Paste returns a ShapeRange, and its first (1-based) item is the copy now on the slide.
        Return slide.Shapes.Paste()(1)
    End Function

    <Fact>
    Public Sub FootnoteRule_FlagsMovedRefontedFooter_AndFixesIt()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutText)
        Dim footer = FromLayout(slide, PpPlaceholderType.ppPlaceholderFooter)
        footer.TextFrame.TextRange.Text = "Confidential"
        ' The footer was copied from the same layout the rule is built from, so it starts out
        ' correct; the text is set first so the last assert can show that FixFooter keeps it.
        Dim rule As New FootnoteFormattingRule(slide.CustomLayout)
        Assert.True(rule.IsFooterCorrect(slide))

        ' Position and font change together, so the test shows that FixFooter restores enough for
        ' the check to pass, not which of the two gets flagged.
        footer.Left += 40
        footer.TextFrame.TextRange.Font.Name = "Arial"
        Assert.False(rule.IsFooterCorrect(slide))
        rule.FixFooter(slide)
        Assert.True(rule.IsFooterCorrect(slide))
        Assert.Equal("Confidential", footer.TextFrame.TextRange.Text)
    End Sub

    <Fact>
    Public Sub SlideNumberRule_FlagsMissingNumber_AndFixesIt()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutText)
        Dim rule As New SlideNumberFormattingRule(slide.CustomLayout)
        ' The new slide holds no slide-number shape of its own, so the number counts as missing
        ' while the rule built from its layout is active.
        Assert.True(rule.IsActive)
        Assert.True(rule.IsSlideNumberMissing(slide))
        rule.FixSlideNumberVisibility(slide)
        Assert.False(rule.IsSlideNumberMissing(slide))
    End Sub

    <Fact>
    Public Sub SlideNumberRule_FlagsMovedNumber_AndFixesIt()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutText)
        ' Copied from the layout, the number sits at the layout's place, so it is neither missing
        ' nor misplaced until it is moved 100 points up.
        Dim number = FromLayout(slide, PpPlaceholderType.ppPlaceholderSlideNumber)
        Dim rule As New SlideNumberFormattingRule(slide.CustomLayout)
        Assert.False(rule.IsSlideNumberMissing(slide))
        Assert.True(rule.IsSlideNumberPositionCorrect(slide))

        number.Top -= 100
        Assert.False(rule.IsSlideNumberPositionCorrect(slide))
        rule.FixSlideNumberPosition(slide)
        Assert.True(rule.IsSlideNumberPositionCorrect(slide))
    End Sub

    <Fact>
    Public Sub TextRule_FlagsOtherFont_AndFixesIt()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutBlank)
        ' The reference is the master's body placeholder set to Arial, so Arial text in a plain
        ' text box passes.
        Dim body = Placeholder(slide.Parent.SlideMaster.Shapes, PpPlaceholderType.ppPlaceholderBody)
        body.TextFrame.TextRange.Text = "Body"
        body.TextFrame.TextRange.Font.Name = "Arial"
        Dim rule As New TextFormattingRule(body)
        Dim box = slide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 50, 50, 300, 40)
        box.TextFrame.TextRange.Text = "First" & vbCr & "Second"
        box.TextFrame.TextRange.Font.Name = "Arial"
        Assert.True(rule.IsTextFontNameCorrect(box))

        ' Only the second paragraph changes, so the check must look past the first paragraph and
        ' FixTextFontName must reach it.
        box.TextFrame.TextRange.Paragraphs(2).Font.Name = "Comic Sans MS"
        Assert.False(rule.IsTextFontNameCorrect(box))
        rule.FixTextFontName(box)
        Assert.True(rule.IsTextFontNameCorrect(box))
    End Sub

    <Fact>
    Public Sub TextRule_FlagsDoubleAndLeadingSpaces_AndFixesThem()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutBlank)
        ' No reference shape is given, because the space checks do not need one.
        Dim rule As New TextFormattingRule(Nothing)
        Dim box = slide.Shapes.AddTextbox(MsoTextOrientation.msoTextOrientationHorizontal, 50, 50, 300, 40)
        box.TextFrame.TextRange.Text = "One space" & vbCr & "Two"
        Assert.False(rule.HasDoubleSpaces(box))
        Assert.Empty(rule.GetLeadingSpaceMatches(box))

        ' One double space sits inside the first paragraph, and two leading spaces come before the
        ' second.
        box.TextFrame.TextRange.Text = "One  space" & vbCr & "  Two"
        Assert.True(rule.HasDoubleSpaces(box))
        ' Item2 of the only match, plus one, names the place to correct; the match list and
        ' FixDoubleSpaceAt must agree on that offset for the next check to pass.
        rule.FixDoubleSpaceAt(box, rule.GetDoubleSpaceMatches(box).Single().Item2 + 1)
        Assert.False(rule.HasDoubleSpaces(box))
        ' The leading pair of spaces before "Two" is not reported as a double space; it is left to
        ' the leading-space check, which finds exactly one match.
        Assert.Single(rule.GetLeadingSpaceMatches(box))
        rule.FixLeadingSpaces(box)
        Assert.Empty(rule.GetLeadingSpaceMatches(box))
        ' Both corrections remove only the extra spaces, while the words and the paragraph break
        ' stay.
        Assert.Equal("One space" & vbCr & "Two", box.TextFrame.TextRange.Text)
    End Sub

    <Fact>
    Public Sub TextRule_FlagsSpacesInTableCells_AndFixesThem()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutBlank)
        Dim rule As New TextFormattingRule(Nothing)
        Dim table = slide.Shapes.AddTable(1, 2)
        Dim cell1 = table.Table.Cell(1, 1).Shape
        Dim cell2 = table.Table.Cell(1, 2).Shape
        cell1.TextFrame.TextRange.Text = "A cell"
        cell2.TextFrame.TextRange.Text = "Fine"
        Assert.Empty(rule.GetDoubleSpaceMatchesInTable(table))
        Assert.Empty(rule.GetLeadingSpaceMatchesInTable(table))

        cell1.TextFrame.TextRange.Text = "A  cell"
        cell2.TextFrame.TextRange.Text = "  Fine"
        ' Table matches carry the cell's shape as Item2, and Assert.Same compares by reference, so
        ' it must be that very cell object.
        Assert.Same(cell1, rule.GetDoubleSpaceMatchesInTable(table).Single().Item2)
        Assert.Same(cell2, rule.GetLeadingSpaceMatchesInTable(table).Single().Item2)
        rule.FixDoubleSpaceAt(cell1)
        rule.FixLeadingSpacesInTable(cell2)
        Assert.Empty(rule.GetDoubleSpaceMatchesInTable(table))
        Assert.Empty(rule.GetLeadingSpaceMatchesInTable(table))
    End Sub

    <Fact>
    Public Sub TextRule_TableCellDoubleSpaceFix_KeepsEachParagraphsFormat()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutBlank)
        Dim cell = slide.Shapes.AddTable(1, 1).Table.Cell(1, 1).Shape
        cell.TextFrame.TextRange.Text = "Bold  head" & vbCr & "plain  body"
        cell.TextFrame.TextRange.Paragraphs(1).Font.Bold = MsoTriState.msoTrue
        ' Only the first paragraph is bold, so removing the extra spaces must neither spread nor
        ' lose that paragraph's formatting.
        Call New TextFormattingRule(Nothing).FixDoubleSpaceAt(cell)
        Assert.Equal("Bold head" & vbCr & "plain body", cell.TextFrame.TextRange.Text)
        Assert.Equal(MsoTriState.msoTrue, cell.TextFrame.TextRange.Paragraphs(1).Font.Bold)
        Assert.Equal(MsoTriState.msoFalse, cell.TextFrame.TextRange.Paragraphs(2).Font.Bold)
    End Sub

    ' A title-only layout has no body placeholder: table text in the master's body font passes.
    <Fact>
    Public Sub TextRule_TableOnTitleOnlySlide_TakesTheMastersBodyFont()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutTitleOnly)
        ' The layout's title is set to Arial, so a rule that fell back on the title font would
        ' flag the table text.
        Placeholder(slide.CustomLayout.Shapes, PpPlaceholderType.ppPlaceholderTitle).TextFrame2.TextRange.Font.Name = "Arial"
        Dim table = slide.Shapes.AddTable(1, 1)
        table.Table.Cell(1, 1).Shape.TextFrame.TextRange.Text = "Body text"
        Dim bodyFont As String = Nothing
        ' bodyFont is passed by reference and comes back as the font the check used, here the
        ' master's body font in lower case.
        Assert.Empty(New TextFormattingRule(Nothing).GetIncorrectFontMatchesInTable(table, bodyFont))
        Assert.Equal("calibri", bodyFont)
    End Sub

    <Fact>
    Public Sub ColorRule_FlagsOffThemeFill_AndFixesIt()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutBlank)
        ' The palette comes from the first design's master; a new rectangle's default fill passes
        ' and RGB(1,2,3) does not.
        Dim rule As New ColorFormattingRule(slide.Parent.Designs(1).SlideMaster)
        Dim box = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, 10, 10, 100, 50)
        Assert.True(rule.IsColorInPalette(box))
        Assert.Empty(rule.GetNonThemeFilledShapes(box))

        box.Fill.ForeColor.RGB = RGB(1, 2, 3)
        Assert.False(rule.IsColorInPalette(box))
        Assert.Same(box, rule.GetNonThemeFilledShapes(box).Single())
        ' FixColor takes a theme colour name, and GetColor gives the RGB that name maps to, which
        ' the fill must then hold.
        rule.FixColor(box, "Accent2")
        Assert.True(rule.IsColorInPalette(box))
        Assert.Equal(rule.GetColor("Accent2"), box.Fill.ForeColor.RGB)
    End Sub

    <Fact>
    Public Sub TitleRule_FlagsEachFontField_AndFixesThem()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutTitle)
        Dim title = Placeholder(slide.Shapes, PpPlaceholderType.ppPlaceholderTitle)
        title.TextFrame.TextRange.Text = "Title"
        ' The reference is the layout's title placeholder, from which the slide's title takes its
        ' format, so all five checks pass at first.
        Dim rule As New TitleFormattingRule(Placeholder(slide.CustomLayout.Shapes, PpPlaceholderType.ppPlaceholderTitle))
        Dim checks As Func(Of Shape, Boolean)() = {AddressOf rule.IsFontNameCorrect, AddressOf rule.IsFontSizeCorrect, AddressOf rule.IsFontBoldCorrect, AddressOf rule.IsFontItalicCorrect, AddressOf rule.IsFontColorCorrect}
        Assert.All(checks, Sub(check) Assert.True(check(title)))

        ' Every field is changed, so each of the five checks has a field of its own to flag.
        With title.TextFrame.TextRange.Font
            .Name = "Arial"
            .Size = 20
            .Bold = MsoTriState.msoTrue
            .Italic = MsoTriState.msoTrue
            .Color.RGB = RGB(255, 0, 0)
        End With
        Assert.All(checks, Sub(check) Assert.False(check(title)))
        rule.FixTitleFont(title)
        Assert.All(checks, Sub(check) Assert.True(check(title)))
    End Sub

    <Fact>
    Public Sub TitleRule_FlagsMovedTitle_AndFixesIt()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutTitle)
        Dim title = Placeholder(slide.Shapes, PpPlaceholderType.ppPlaceholderTitle)
        Dim rule As New TitleFormattingRule(Placeholder(slide.CustomLayout.Shapes, PpPlaceholderType.ppPlaceholderTitle))
        Assert.True(rule.IsPositionCorrect(title))

        title.Left += 50
        ' Place and size change together, so, as with the footer, the test does not show which of
        ' the two is flagged.
        title.Height -= 20
        Assert.False(rule.IsPositionCorrect(title))
        rule.FixTitlePosition(title)
        Assert.True(rule.IsPositionCorrect(title))
    End Sub

    <Fact>
    Public Sub TitleRule_WithoutReference_PassesAnyTitle()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutTitle)
        Dim title = Placeholder(slide.Shapes, PpPlaceholderType.ppPlaceholderTitle)
        title.Left += 50
        title.TextFrame.TextRange.Font.Name = "Arial"
        ' Without a reference shape the rule passes any font and any place.
        Dim rule As New TitleFormattingRule(Nothing)
        Assert.True(rule.IsFontNameCorrect(title))
        Assert.True(rule.IsPositionCorrect(title))
    End Sub

    <Fact>
    Public Sub TitleRule_HighlightBox_IsShownAndCleared()
        Dim slide = NewSlide(PpSlideLayout.ppLayoutTitle)
        Dim title = Placeholder(slide.Shapes, PpPlaceholderType.ppPlaceholderTitle)
        Dim rule As New TitleFormattingRule(title)
        rule.ShowTitleHighlightBox(title)
        ' Assert.Single with a predicate requires exactly one shape named TitleHighlight, so
        ' showing the box adds one shape and no duplicate.
        Assert.Single(slide.Shapes.Cast(Of Shape)(), Function(s) s.Name = "TitleHighlight")
        ' Clearing takes the slide, not the title, and must leave no TitleHighlight shape.
        rule.ClearTitleHighlightBox(slide)
        Assert.DoesNotContain(slide.Shapes.Cast(Of Shape)(), Function(s) s.Name = "TitleHighlight")
    End Sub
End Class
