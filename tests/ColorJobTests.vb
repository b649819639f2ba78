Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

' The colour palette's appliers (ColorFill, ColorOutline) on a selected shape and a selected table cell.
Public Class ColorJobTests
    ''' <summary>
    ''' Set anew for every test, since xUnit builds a fresh instance of the class for each test;
    ''' Picked is the selected cell and Other is the unselected one that must stay untouched.
    ''' </summary>
    Private Shape As PowerPoint.Shape, Picked, Other As PowerPoint.Cell

    ' A box and the second cell of a one-row table are selected; the first cell is not.
    Public Sub New()
        Dim slide = NewSlide()
        Dim grid = slide.Shapes.AddTable(1, 2)
        Picked = grid.Table.Cell(1, 2) : Other = grid.Table.Cell(1, 1)
        Picked.Select()
        Shape = Box(slide, 10, 10, 80, 40)
        ' msoFalse adds the box to the current selection instead of replacing it, so the cell
        ' stays selected beside the box.
        Shape.Select(MsoTriState.msoFalse)
    End Sub

    Private Shared Function Fill(s As PowerPoint.Shape) As (MsoTriState, MsoFillType, Integer)
        ' Packs visibility, fill type and fore colour into one tuple so a single Assert.Equal
        ' compares all three.
        Return (s.Fill.Visible, s.Fill.Type, s.Fill.ForeColor.RGB)
    End Function

    ' Top, left, bottom and right.
    Private Shared Function Borders(c As PowerPoint.Cell) As (MsoTriState, Integer)()
        ' Each tuple pairs a border's visibility (Item1) with its colour (Item2), which the
        ' outline tests check separately or together.
        Return {1, 2, 3, 4}.Select(Function(b) (c.Borders(b).Visible, c.Borders(b).ForeColor.RGB)).ToArray()
    End Function

    <Fact>
    Public Sub FillColor_MakesAGradientShapeAndTheSelectedCellSolid()
        ' Starting from a gradient shows that FillColor switches the fill type to solid, not only
        ' the colour; Other gets its own colour, which must survive.
        Shape.Fill.TwoColorGradient(MsoGradientStyle.msoGradientVertical, 1)
        Other.Shape.Fill.ForeColor.RGB = RGB(1, 2, 3)
        Dim palette As New ColorFill(Globals.ThisAddIn.Application) With {.SetRGBColor = {10, 20, 30}}
        palette.FillColor()
        Dim solid = (MsoTriState.msoTrue, MsoFillType.msoFillSolid, RGB(10, 20, 30))
        Assert.Equal({solid, solid}, {Fill(Shape), Fill(Picked.Shape)})
        ' The back colour takes the picked colour as well, not just the fore colour.
        Assert.Equal(RGB(10, 20, 30), Shape.Fill.BackColor.RGB)
        Assert.Equal(RGB(1, 2, 3), Other.Shape.Fill.ForeColor.RGB)
    End Sub

    <Fact>
    Public Sub NoFill_HidesTheFillOfTheShapeAndTheSelectedCell()
        Call New ColorFill(Globals.ThisAddIn.Application).NoFill()
        Assert.Equal({MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoTrue}, {Shape.Fill.Visible, Picked.Shape.Fill.Visible, Other.Shape.Fill.Visible})
    End Sub

    <Fact>
    Public Sub FillGradientBlue_GivesTheShapeAndTheSelectedCellTheBlueStops()
        ' The fill starts hidden, so the applier must also make it visible again.
        Shape.Fill.Visible = MsoTriState.msoFalse
        Call New ColorFill(Globals.ThisAddIn.Application).Fill_GradientBlue()
        For Each s In {Shape, Picked.Shape}
            Assert.Equal({MsoTriState.msoTrue, MsoFillType.msoFillGradient}, {s.Fill.Visible, s.Fill.Type})
            Assert.Equal({RGB(0, 55, 255), RGB(0, 158, 255)}, {s.Fill.GradientStops(1).Color.RGB, s.Fill.GradientStops(2).Color.RGB})
        Next
        ' Only the selected cell gets the gradient.
        Assert.NotEqual(MsoFillType.msoFillGradient, Other.Shape.Fill.Type)
    End Sub

    <Fact>
    Public Sub NoOutline_HidesTheLineAndTheSelectedCellBorders()
        Call New ColorFill(Globals.ThisAddIn.Application).No_Outline()
        Assert.Equal(MsoTriState.msoFalse, Shape.Line.Visible)
        ' The box keeps the geometry it was built with, so hiding the line does not move or resize
        ' it.
        Assert.Equal({10.0F, 10.0F, 80.0F, 40.0F}, {Shape.Left, Shape.Top, Shape.Width, Shape.Height})
        Assert.All(Borders(Picked), Sub(b) Assert.Equal(MsoTriState.msoFalse, b.Item1))
        Assert.All(Borders(Other), Sub(b) Assert.NotEqual(MsoTriState.msoFalse, b.Item1))
        Shape.Line.Visible = MsoTriState.msoTrue
        ' ColorOutline is built without the application, yet it must act on the same selected box.
        Call New ColorOutline().No_Outline()
        Assert.Equal(MsoTriState.msoFalse, Shape.Line.Visible)
    End Sub

    <Fact>
    Public Sub Outlines_ShowTheLineAndTheSelectedCellBordersInTheirColour()
        Dim o As New ColorOutline()
        Dim outlines As New Dictionary(Of Action, Integer) From {
            {AddressOf o.Outline_White, RGB(255, 255, 255)}, {AddressOf o.Outline_Black, RGB(0, 0, 0)},
            {AddressOf o.Outline_DrakGrey, RGB(38, 38, 38)}, {AddressOf o.Outline_MediumGrey, RGB(67, 67, 67)},
            {AddressOf o.Outline_Grey, RGB(94, 94, 94)}, {AddressOf o.Outline_AshGrey, RGB(134, 134, 134)},
            {AddressOf o.Outline_LightGrey, RGB(217, 217, 217)}, {AddressOf o.Outline_LighterGrey, RGB(242, 242, 242)}}
        For Each outline In outlines
            ' Hidden before every applier, so each one is seen to show the line itself.
            Shape.Line.Visible = MsoTriState.msoFalse
            outline.Key.Invoke()
            Assert.Equal({MsoTriState.msoTrue, outline.Value}, {Shape.Line.Visible, Shape.Line.ForeColor.RGB})
            Assert.All(Borders(Picked), Sub(b) Assert.Equal((MsoTriState.msoTrue, outline.Value), b))
        Next
        ' Checked after the last applier, so the unselected cell never took that final colour.
        Assert.All(Borders(Other), Sub(b) Assert.NotEqual(RGB(242, 242, 242), b.Item2))
    End Sub
End Class
