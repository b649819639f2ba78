' Stand-in for the host program (PowerPoint): starts the add-in as PowerPoint does and no more. It opens the
' deck file named on the command line (or a blank deck), starts the add-in, has it create its ribbon, raises
' Load, clicks the ribbon controls named on the command line (only those visible and enabled) and prints the
' presentation.
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Tools.Ribbon

Module Program
    Function Main(args As String()) As Integer
        Dim app As New Application()
        Dim deck = args.FirstOrDefault(Function(a) IO.File.Exists(a))
        Dim pres = If(deck Is Nothing, app.Presentations.Add(), app.Presentations.Open(deck))
        If pres.Slides.Count = 0 Then pres.Slides.Add(1, PpSlideLayout.ppLayoutBlank)
        pres.Slides(1).Select()

        Dim addIn As New SelroTro.ThisAddIn()
        addIn.Start(app)
        Dim ribbon As RibbonBase
        Try
            ribbon = addIn.CreateRibbonExtensibilityObject()
        Catch ex As TypeLoadException
            Console.Error.WriteLine("The add-in's ribbon cannot load on this machine: it holds WPF windows, and WPF does not run here (" & ex.Message & ").")
            Return 2
        End Try
        ribbon.PerformLoad()

        For Each name In args.Where(Function(a) a IsNot deck)
            Dim control = Clickable(ribbon.Tabs, name)
            If control Is Nothing Then
                Console.WriteLine(name & ": no such visible, enabled control")
            Else
                Console.WriteLine(name & ": click")
                control.PerformClick()
            End If
        Next

        For Each slide As Slide In pres.Slides
            Console.WriteLine("Slide " & slide.SlideIndex)
            For Each shape As Shape In slide.Shapes
                Console.WriteLine(String.Format("  {0} at {1},{2} size {3}x{4}{5}", shape.Name, shape.Left, shape.Top, shape.Width, shape.Height,
                    If(shape.HasTextFrame = Microsoft.Office.Core.MsoTriState.msoTrue, ": " & shape.TextFrame.TextRange.Text.Replace(vbCr, " / "), "")))
            Next
        Next
        Return 0
    End Function

    ' The control of that name whose ancestors are all visible, if it is visible and enabled itself.
    Private Function Clickable(controls As IEnumerable(Of RibbonControl), name As String) As RibbonControl
        For Each c In controls.Where(Function(x) x.Visible)
            If c.Name = name Then Return If(c.Enabled, c, Nothing)
            Dim found = Clickable(Children(c), name)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Function Children(c As RibbonControl) As IEnumerable(Of RibbonControl)
        If TypeOf c Is RibbonTab Then Return CType(c, RibbonTab).Groups
        If TypeOf c Is RibbonGroup Then Return CType(c, RibbonGroup).Items
        If TypeOf c Is RibbonBox Then Return CType(c, RibbonBox).Items
        If TypeOf c Is RibbonMenu Then Return CType(c, RibbonMenu).Items
        If TypeOf c Is RibbonSplitButton Then Return CType(c, RibbonSplitButton).Items
        Return {}
    End Function
End Module
