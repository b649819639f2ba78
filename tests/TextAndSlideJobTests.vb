Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

' TextAndDataTools and Slide_Tools jobs on a stand-in deck.
Public Class TextAndSlideJobTests
    <Fact>
    Public Sub ReplaceText_AsksAndSetsTheTextOfTheSelectedShapes()
        Dim slide = NewSlide()
        Dim a = Box(slide, 10, 10, 80, 40), b = Box(slide, 200, 10, 80, 40)
        a.TextFrame.TextRange.Text = "old" : b.TextFrame.TextRange.Text = "old too"
        ' Range by name selects both boxes at once.
        slide.Shapes.Range({a.Name, b.Name}).Select()
        ' Answering supplies new to the prompt. said(1) is the second message, which reports the
        ' count.
        Dim said = Answering(AddressOf TextAndDataTools.ReplaceText, "new")
        Assert.Contains("Text applied to 2 element(s).", said(1))
        Assert.Equal("new", a.TextFrame.TextRange.Text)
        Assert.Equal("new", b.TextFrame.TextRange.Text)
    End Sub

    <Fact>
    Public Sub TopDown_GluesAConnectorFromEachShapeToTheLastSelected()
        Dim slide = NewSlide()
        ' hub is selected last, which makes it the common end for the other shapes.
        Dim a = Box(slide, 10, 10, 80, 40), b = Box(slide, 200, 10, 80, 40), hub = Box(slide, 100, 300, 80, 40)
        slide.Shapes.Range({a.Name, b.Name, hub.Name}).Select()
        TextAndDataTools.Top_Down()
        Dim links = slide.Shapes.Cast(Of PowerPoint.Shape)().Where(Function(s) s.Connector = MsoTriState.msoTrue).Select(Function(s) s.ConnectorFormat).ToList()
        ' Connectors are expected in selection order, from a and then b.
        Assert.Equal({a, b}, links.Select(Function(c) c.BeginConnectedShape))
        Assert.All(links, Sub(c) Assert.Same(hub, c.EndConnectedShape))
        ' Every connector runs from connection site 1 to site 3.
        Assert.All(links, Sub(c) Assert.Equal({1, 3}, {c.BeginConnectionSite, c.EndConnectionSite}))
    End Sub

    <Fact>
    Public Sub DownLeft_AddsASquareUnderTheLastSelectedAndGluesTheOthersToIt()
        Dim slide = NewSlide()
        ' anchor is 80 by 50 at (100, 100), so its bottom edge is at y = 150.
        Dim a = Box(slide, 300, 10, 80, 40), anchor = Box(slide, 100, 100, 80, 50)
        slide.Shapes.Range({a.Name, anchor.Name}).Select()
        TextAndDataTools.Down_Left()
        Dim square = slide.Shapes(3), link = slide.Shapes(4).ConnectorFormat
        ' Top is 150 - 14.175 = 135.825, so the square of side 14.175 sits in anchor's bottom-left
        ' corner.
        Assert.Equal({100.0F, 135.825F, 14.175F}, {square.Left, square.Top, square.Width})
        Assert.Equal(MsoTriState.msoFalse, square.Fill.Visible)
        Assert.Equal({a, square}, {link.BeginConnectedShape, link.EndConnectedShape})
        ' The link runs from site 2 of a to site 3 of the square.
        Assert.Equal({2, 3}, {link.BeginConnectionSite, link.EndConnectionSite})
    End Sub

    <Fact>
    Public Sub RemoveText_ClearsShapesAndOnlyTheSelectedCells()
        Dim slide = NewSlide()
        Dim a = Box(slide, 10, 10, 80, 40), grid = slide.Shapes.AddTable(1, 2)
        a.TextFrame.TextRange.Text = "gone"
        grid.Table.Cell(1, 1).Shape.TextFrame.TextRange.Text = "kept"
        grid.Table.Cell(1, 2).Shape.TextFrame.TextRange.Text = "gone"
        grid.Table.Cell(1, 2).Select()
        ' Passing msoFalse adds a to the cell selection instead of replacing it.
        a.Select(MsoTriState.msoFalse)
        TextAndDataTools.Remove_Text()
        ' Cell (1, 1) was not selected, so its text must stay.
        Assert.Equal({"", "kept", ""}, {a.TextFrame.TextRange.Text, grid.Table.Cell(1, 1).Shape.TextFrame.TextRange.Text, grid.Table.Cell(1, 2).Shape.TextFrame.TextRange.Text})
    End Sub

    <Fact>
    Public Sub Mergetext_MovesTheTextIntoTheFirstShapeAndDeletesTheOthers()
        Dim slide = NewSlide()
        Dim a = Box(slide, 10, 10, 80, 40), b = Box(slide, 10, 100, 80, 40), c = Box(slide, 10, 200, 80, 40)
        a.TextFrame.TextRange.Text = "A" : b.TextFrame.TextRange.Text = "B" : c.TextFrame.TextRange.Text = "C"
        slide.Shapes.Range({a.Name, b.Name, c.Name}).Select()
        TextAndDataTools.Mergetext()
        ' One shape left means b and c were deleted after their text was moved.
        Assert.Equal(1, slide.Shapes.Count)
        ' TrimEnd drops the paragraph mark, vbCr, that PowerPoint leaves at the end of each
        ' paragraph.
        Assert.Equal({"A", "B", "C"}, a.TextFrame.TextRange.Paragraphs().Cast(Of PowerPoint.TextRange)().Select(Function(p) p.Text.TrimEnd(vbCr(0))))
    End Sub

    <Fact>
    Public Sub SplitText_MovesTheTextAfterTheCursorIntoACopyBelow()
        Dim slide = NewSlide()
        Dim a = Box(slide, 10, 10, 200, 40)
        a.TextFrame.TextRange.Text = "Hello World"
        ' Characters(7, 0) is an empty range just before W, which places the cursor there.
        a.TextFrame.TextRange.Characters(7, 0).Select()
        TextAndDataTools.SplitText()
        Dim copy = slide.Shapes(2)
        ' The trailing space stays with the first part.
        Assert.Equal({"Hello ", "World"}, {a.TextFrame.TextRange.Text, copy.TextFrame.TextRange.Text})
        ' The copy's top of 60 is 10 below a's bottom edge at 10 + 40 = 50.
        Assert.Equal(60.0F, copy.Top)
        ' The new shape is expected to be selected after the split.
        Assert.Same(copy, Globals.ThisAddIn.Application.ActiveWindow.Selection.ShapeRange(1))
    End Sub

    <Fact>
    Public Sub Sticker_ReplacesTheStickerOnEachSelectedSlide()
        Dim slide = NewSlide(2)
        Dim pres = slide.Parent
        Dim kinds = {"wip", "draft", "underreview", "finalized", "needrevision", "placeholder"}
        Dim texts = {"Working In Progress", "Draft Version", "Under Review", "Finalized", "Need Revision", "Placeholder"}
        For i = 0 To 5
            ' Both slides are selected again in each round, so every call works on the pair.
            pres.Slides.Range({1, 2}).Select()
            Slide_Tools.Sticker(kinds(i))
            For Each s As PowerPoint.Slide In pres.Slides
                ' One shape per slide shows that each sticker replaced the one before it.
                Assert.Equal(1, s.Shapes.Count)
                Assert.Equal(texts(i), s.Shapes("StickerShape").TextFrame.TextRange.Text)
            Next
        Next
        Dim st = slide.Shapes(1)
        ' The last sticker, Placeholder, sits at (108, 220) and is rotated 341 degrees.
        Assert.Equal({108.0F, 220.0F, 341.0F}, {st.Left, st.Top, st.Rotation})
        Assert.Equal({RGB(211, 211, 211), RGB(255, 255, 255)}, {st.Fill.ForeColor.RGB, st.TextFrame.TextRange.Font.Color.RGB})
    End Sub

    <Fact>
    Public Sub DisplayRGBHex_WritesTheFillColourIntoEachSelectedShape()
        Dim slide = NewSlide()
        Dim a = Box(slide, 10, 10, 80, 40)
        ' In hex, 255, 153 and 5 are FF, 99 and 05, which gives #FF9905.
        a.Fill.ForeColor.RGB = RGB(255, 153, 5)
        a.Select()
        Slide_Tools.Display_RGB_Hex()
        ' The shape's text is expected as two paragraphs, RGB first and then HEX.
        Assert.Equal({"RGB: 255, 153, 5", "HEX: #FF9905"}, a.TextFrame.TextRange.Paragraphs().Cast(Of PowerPoint.TextRange)().Select(Function(p) p.Text.TrimEnd(vbCr(0))))
    End Sub

    <Fact>
    Public Sub SlideNavigation_MovesTheViewOfThePresentation()
        Dim slide = NewSlide(3)
        Dim view = slide.Parent.Windows(1).View
        ' The moves are Last to 3, Previous to 2, First to 1 and Next to 2, each read back from
        ' the window's view.
        Slide_Tools.Last_Slide()
        Assert.Equal(3, view.Slide.SlideIndex)
        Slide_Tools.Previous_Slide()
        Assert.Equal(2, view.Slide.SlideIndex)
        Slide_Tools.First_Slide()
        Assert.Equal(1, view.Slide.SlideIndex)
        Slide_Tools.Next_Slide()
        Assert.Equal(2, view.Slide.SlideIndex)
    End Sub
End Class
