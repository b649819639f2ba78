' Arrange, Resize, SelectSimilar, DockAll and Slide_Layout jobs on the selection of a stand-in slide.
Public Class LayoutJobTests
    ' Runs a job of a module by name, as the ribbon or the Layout Tools pane does.
    Private Shared Sub Run(job As String)
        ' Splits "Module.Method", finds the type SelroTro.Module in the add-in's assembly and
        ' invokes the public method with no target and no arguments, as module members are Shared;
        ' a job without a dot fails on parts(1), and an exception inside the job arrives wrapped
        ' in a TargetInvocationException.
        Dim parts = job.Split("."c)
        GetType(ThisAddIn).Assembly.GetType("SelroTro." & parts(0)).GetMethod(parts(1)).Invoke(Nothing, Nothing)
    End Sub

    Private Shared Function Geometry(s As Shape) As String
        ' Rounds each value to one decimal, so float noise such as 99.99999 prints as 100 and the
        ' string comparison holds.
        Return String.Join(",", {s.Left, s.Top, s.Width, s.Height}.Select(Function(v) Math.Round(v, 1)))
    End Function

    ' A at 100,50 (80x40) and B at 300,200 (60x60), selected in that order: B is the last selected.
    <Theory>
    <InlineData("Arrange.Arrange_Left", "300,50,80,40", "300,200,60,60")>
    <InlineData("Arrange.Arrange_Right", "280,50,80,40", "300,200,60,60")>
    <InlineData("Arrange.Arrange_Top", "100,200,80,40", "300,200,60,60")>
    <InlineData("Arrange.Arrange_Bottom", "100,220,80,40", "300,200,60,60")>
    <InlineData("Arrange.Arrange_Center", "290,50,80,40", "300,200,60,60")>
    <InlineData("Arrange.Arrange_Middle", "100,210,80,40", "300,200,60,60")>
    <InlineData("Arrange.Swap_Position", "300,200,80,40", "100,50,60,60")>
    <InlineData("Resize.Same_Width", "100,50,60,40", "300,200,60,60")>
    <InlineData("Resize.Same_Height", "100,50,80,60", "300,200,60,60")>
    <InlineData("Resize.Same_Size", "100,50,60,60", "300,200,60,60")>
    <InlineData("DockAll.Dock_Left", "100,50,80,40", "180,200,60,60")>
    <InlineData("DockAll.Dock_Right", "220,50,80,40", "300,200,60,60")>
    <InlineData("DockAll.Dock_Top", "100,50,80,40", "300,90,60,60")>
    <InlineData("DockAll.Dock_Bottom", "100,160,80,40", "300,200,60,60")>
    <InlineData("DockAll.Dock_Center", "160,50,80,40", "240,200,60,60")>
    <InlineData("DockAll.Dock_Middle", "100,105,80,40", "300,145,60,60")>
    <InlineData("DockAll.DockSelected_Left", "360,50,80,40", "300,200,60,60")>
    <InlineData("DockAll.DockSelected_Right", "220,50,80,40", "300,200,60,60")>
    <InlineData("DockAll.DockSelected_Top", "100,260,80,40", "300,200,60,60")>
    <InlineData("DockAll.DockSelected_Bottom", "100,160,80,40", "300,200,60,60")>
    <InlineData("DockAll.DockStretch_Right", "100,50,200,40", "300,200,60,60")>
    <InlineData("DockAll.DockStretch_Bottom", "100,50,80,150", "300,200,60,60")>
    Public Sub TwoShapeJobs_PlaceTheSelectionAgainstTheLastSelected(job As String, a As String, b As String)
        ' Worked examples: Arrange_Right puts A's right edge on B's at 360, so A.Left = 360 - 80 =
        ' 280; Arrange_Center gives A.Left = 330 - 40 = 290; Dock_Left puts B at A's right edge,
        ' 100 + 80 = 180; DockStretch_Right widens A to 300 - 100 = 200 so it meets B's left edge.
        Dim slide = NewSlide()
        Dim sa = Box(slide, 100, 50, 80, 40), sb = Box(slide, 300, 200, 60, 60)
        ' Selection order matters, because the last name selected is the anchor.
        slide.Shapes.Range({sa.Name, sb.Name}).Select()
        Run(job)
        Assert.Equal(a, Geometry(sa))
        Assert.Equal(b, Geometry(sb))
    End Sub

    ' The anchor (last selected) keeps its own place and size, whichever shapes lie beside it.
    <Theory>
    <InlineData("DockAll.DockStretch_Left")>
    <InlineData("DockAll.DockStretch_Right")>
    <InlineData("DockAll.DockStretch_Top")>
    <InlineData("DockAll.DockStretch_Bottom")>
    Public Sub DockStretch_LeavesTheAnchorAsItWas(job As String)
        Dim slide = NewSlide()
        Dim anchor = Box(slide, 100, 100, 80, 40)
        ' The anchor is selected last, with one box above-left of it and one below-right.
        slide.Shapes.Range({Box(slide, 20, 20, 40, 30).Name, Box(slide, 250, 300, 60, 60).Name, anchor.Name}).Select()
        Run(job)
        Assert.Equal("100,100,80,40", Geometry(anchor))
    End Sub

    ' A shape with a locked aspect ratio, as a picture has, still takes both of the reference's sizes.
    <Fact>
    Public Sub SameSize_AlsoFitsALockedShape()
        Dim slide = NewSlide()
        Dim locked = Box(slide, 100, 50, 80, 40), reference = Box(slide, 300, 200, 60, 60)
        ' With the ratio locked, 80x40 would otherwise stay at 2:1, which 60x60 is not.
        locked.LockAspectRatio = MsoTriState.msoTrue
        slide.Shapes.Range({locked.Name, reference.Name}).Select()
        Resize.Same_Size()
        Assert.Equal("100,50,60,60", Geometry(locked))
    End Sub

    ' Edges are found from the shapes themselves, also where all of them lie left of or above the slide.
    <Theory>
    <InlineData("Resize.Resize_Left", "-200,-100,50,40", "-200,-90,150,50")>
    <InlineData("Resize.Resize_Right", "-200,-100,150,40", "-100,-90,50,50")>
    <InlineData("Resize.Resize_Top", "-200,-100,50,40", "-100,-100,50,60")>
    <InlineData("Resize.Resize_Bottom", "-200,-100,50,60", "-100,-90,50,50")>
    Public Sub Resize_StretchesToTheOutermostEdge(job As String, a As String, b As String)
        ' All coordinates are negative; for example, Resize_Left moves B's left to A's -200 and
        ' widens B to 150, keeping its right edge at -50.
        Dim slide = NewSlide()
        Dim sa = Box(slide, -200, -100, 50, 40), sb = Box(slide, -100, -90, 50, 50)
        slide.Shapes.Range({sa.Name, sb.Name}).Select()
        Run(job)
        Assert.Equal(a, Geometry(sa))
        Assert.Equal(b, Geometry(sb))
    End Sub

    <Theory>
    <InlineData("Arrange.Distribute_Horizontal", "0,275,500")>
    <InlineData("Arrange.Distribute_Vertical", "0,275,500")>
    Public Sub Distribute_MakesEqualGaps(job As String, starts As String)
        Dim slide = NewSlide()
        Dim horizontal = job.EndsWith("Horizontal")
        ' Starts 0, 500 and 150 with sizes 100, 100 and 50 span 0 to 600; 600 - 250 of size leaves
        ' two gaps of 175, so the middle shape starts at 100 + 175 = 275 and the outer ones stay
        ' put.
        Dim shapes = {0, 500, 150}.Select(Function(p, i) If(horizontal, Box(slide, p, 10, {100, 100, 50}(i), 20), Box(slide, 10, p, 20, {100, 100, 50}(i)))).ToList()
        slide.Shapes.Range(shapes.Select(Function(s) s.Name).ToArray()).Select()
        Run(job)
        ' Sorted by position, so the order the shapes were made in does not matter.
        Assert.Equal(starts, String.Join(",", shapes.Select(Function(s) If(horizontal, s.Left, s.Top)).OrderBy(Function(v) v)))
    End Sub

    <Theory>
    <InlineData("SelectSimilar.Similar_Shape")>
    <InlineData("SelectSimilar.Similar_FillColor")>
    <InlineData("SelectSimilar.Similar_LineColor")>
    <InlineData("SelectSimilar.Similar_FontStyle")>
    <InlineData("SelectSimilar.Similar_Width")>
    <InlineData("SelectSimilar.Similar_Height")>
    Public Sub SelectSimilar_SelectsTheMatchesOnTheSlide(job As String)
        Dim slide = NewSlide()
        Dim ref = Box(slide, 10, 10, 80, 40), twin = Box(slide, 200, 10, 80, 40)
        ' ref and twin share type, size, fill, line colour and font; the oval differs in type and
        ' size and keeps the default colours and font, so each criterion picks the pair alone.
        Dim other = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeOval, 400, 10, 30, 90)
        For Each s In {ref, twin}
            s.Fill.ForeColor.RGB = RGB(255, 0, 0)
            s.Line.ForeColor.RGB = RGB(0, 0, 255)
            s.TextFrame.TextRange.Font.Name = "Arial"
        Next
        ref.Select()
        Run(job)
        Dim selected = Globals.ThisAddIn.Application.ActiveWindow.Selection.ShapeRange.Cast(Of Shape)().Select(Function(s) s.Name)
        ' False sorts before True, so ref comes first and twin second whatever order the selection
        ' reports.
        Assert.Equal({ref.Name, twin.Name}, selected.OrderBy(Function(n) n <> ref.Name).ToArray())
    End Sub

    ' A reference without a text frame has no font to match: the selection stays as it was.
    <Fact>
    Public Sub SimilarFontStyle_LeavesALineSelected()
        Dim slide = NewSlide()
        Box(slide, 10, 10, 80, 40)
        Dim line = slide.Shapes.AddLine(0, 0, 100, 100)
        line.Select()
        SelectSimilar.Similar_FontStyle()
        Assert.Same(line, Globals.ThisAddIn.Application.ActiveWindow.Selection.ShapeRange(1))
    End Sub

    <Fact>
    Public Sub CircularArrange_PlacesShapesAroundTheLastSelected()
        Dim slide = NewSlide()
        ' The anchor's centre is (500,250); the expected boxes' centres, (500,175) and (500,325),
        ' lie 75 points above and below it, half a turn apart.
        Dim a = Box(slide, 0, 0, 20, 20), b = Box(slide, 0, 0, 20, 20), center = Box(slide, 400, 200, 200, 100)
        slide.Shapes.Range({a.Name, b.Name, center.Name}).Select()
        Slide_Layout.Circular_Arrange()
        Assert.Equal("490,165", $"{a.Left},{a.Top}")
        Assert.Equal("490,315", $"{b.Left},{b.Top}")
    End Sub

    <Fact>
    Public Sub ShapeCount_SaysHowManyAreSelected()
        Dim slide = NewSlide()
        slide.Shapes.Range({Box(slide, 0, 0, 10, 10).Name, Box(slide, 50, 0, 10, 10).Name}).Select()
        ' Answering presses the default button of each dialog the job opens and returns their
        ' text; Single requires that exactly one dialog opened.
        Dim said = Answering(Sub() Slide_Layout.Shape_Count())
        Assert.Contains("Total Selected Shapes: 2", said.Single())
    End Sub

    <Fact>
    Public Sub AngleControl_ScalesTheCurveToEachShape()
        Dim slide = NewSlide()
        Dim small = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle, 0, 0, 50, 50)
        Dim large = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRoundedRectangle, 100, 0, 100, 200)
        slide.Shapes.Range({small.Name, large.Name}).Select()
        ' The reply 0.4 is typed into the input box; the expected values keep 0.4 × 50 = 0.2 × 100
        ' = 20 points, set against each shape's shorter side.
        Answering(Sub() Slide_Layout.Anglecontrol(), "0.4")
        Dim waited = Stopwatch.StartNew()
        ' Polls for up to five seconds, pumping messages with DoEvents so work queued on the UI
        ' thread can run; on timeout the asserts still run and report the value found.
        While large.Adjustments(1) <> 0.2F AndAlso waited.ElapsedMilliseconds < 5000
            Windows.Forms.Application.DoEvents()
        End While
        Assert.Equal(0.4F, small.Adjustments(1))
        Assert.Equal(0.2F, large.Adjustments(1))
    End Sub
End Class
