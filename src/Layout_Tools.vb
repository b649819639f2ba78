' Backs a WPF tool panel for PowerPoint layout work: it keeps the panel's buttons and slide-number
' box in step with PowerPoint's current selection and slide, and turns button clicks into layout
' actions. PowerPoint events reach the class through the WithEvents application field set in the
' constructor. Each selection change refreshes the slide box and enables or disables buttons by
' how many shapes are selected. Typing in the slide box is debounced by a shared 500 ms
' DispatcherTimer before the typed slide is selected. Most buttons hand off to SelroTro.Arrange,
' Resize, SelectSimilar, DockAll or Slide_Tools routines, while the nine table-position buttons do
' their own placement by snapping each selected shape to its nearest table cell.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports System.Windows
Partial Public Class Layout_Tools

    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses on pptApp_WindowSelectionChange and
    ''' pptApp_SlideShowNextSlide attach automatically whenever this field is assigned; while it is
    ''' Nothing, neither handler runs.
    ''' </summary>
    Private WithEvents pptApp As PowerPoint.Application

    ''' <summary>
    ''' Shared debounce timer between the slide box's text changes and the slide selection in
    ''' OnSlideChangeTimerTick; it is only ever started by EboxSlide_TextChanged and stopped by that
    ''' handler and by the tick itself.
    ''' </summary>
    Private slideChangeTimer As System.Windows.Threading.DispatcherTimer

    ''' <summary>
    ''' Order matters here: InitializeComponent must run first because UpdateAlignButtonStates at
    ''' the end writes IsEnabled on the named controls it creates, and the timer must exist before
    ''' any text change can restart it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' Assigning the WithEvents field is what hooks the PowerPoint selection-change and
        ' slide-show handlers below to the host application.
        pptApp = Globals.ThisAddIn.Application

        ' A DispatcherTimer raises Tick on the dispatcher of the thread that created it, so the
        ' tick handler can read EboxSlide and show message boxes without marshalling.
        slideChangeTimer = New System.Windows.Threading.DispatcherTimer() With {
        .Interval = TimeSpan.FromMilliseconds(500)
        }
        ' Tick is wired by AddHandler rather than Handles because the timer is a plain field, not
        ' a WithEvents one.
        AddHandler slideChangeTimer.Tick, AddressOf OnSlideChangeTimerTick

        UpdateAlignButtonStates()
    End Sub

    ''' <summary>
    ''' Debounce step: every text change pushes the pending slide jump back by a full 500 ms. Typing
    ''' "1" then "2" within half a second produces one tick that jumps to slide 12, not a jump to
    ''' slide 1 followed by slide 12.
    ''' </summary>
    Private Sub EboxSlide_TextChanged(ByVal sender As Object, ByVal e As System.Windows.Controls.TextChangedEventArgs)

        ' Stop followed by Start restarts the interval countdown from zero; Start alone on a
        ' running timer would not discard the time already elapsed.
        slideChangeTimer.Stop()
        slideChangeTimer.Start()
    End Sub

    ''' <summary>
    ''' Runs once per burst of typing and turns the box text into a slide selection, or into a
    ''' warning when the text is unusable.
    ''' </summary>
    Private Sub OnSlideChangeTimerTick(ByVal sender As Object, ByVal e As EventArgs)

        ' Stopped first so this handler fires only once per debounce; a still-running timer would
        ' tick again every 500 ms and repeat the selection or the warning box.
        slideChangeTimer.Stop()

        ' Any exception from the PowerPoint calls below, such as reading the active presentation
        ' when none is open, falls into the empty Catch. The tick then ends without any message.
        Try

            If pptApp Is Nothing OrElse pptApp.ActivePresentation Is Nothing Then
                Return
            End If

            Dim presentation As PowerPoint.Presentation = pptApp.ActivePresentation

            ' The text is read at tick time, not captured at the keystroke, so only the final
            ' contents after the pause are used.
            Dim slideIndexText As String = EboxSlide.Text
            Dim slideIndex As Integer

            ' Integer.TryParse with default styles accepts surrounding spaces and a sign: " 3 "
            ' parses to 3, "-1" parses and then fails the range check, while "2.5" or "abc" fail
            ' to parse.
            If Integer.TryParse(slideIndexText, slideIndex) Then

                ' Slides are 1-based. With 10 slides, 1 through 10 select a slide, while 0 or 11
                ' show "Slide number must be between 1 and 10."
                If slideIndex >= 1 AndAlso slideIndex <= presentation.Slides.Count Then
                    presentation.Slides(slideIndex).Select()
                Else

                    ' The upper bound in the message is read live from Slides.Count, so it matches
                    ' the presentation at the moment of the tick.
                    System.Windows.MessageBox.Show($"Slide number must be between 1 and {presentation.Slides.Count}.", "Invalid Input", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
                End If
            ElseIf Not String.IsNullOrEmpty(slideIndexText) Then

                ' An empty box is ignored silently, so clearing the box never warns.
                ' Whitespace-only text is not empty, fails to parse, and does reach this message.
                System.Windows.MessageBox.Show("Please enter a valid slide number.", "Invalid Input", System.Windows.MessageBoxButton.OK, System.Windows.MessageBoxImage.Exclamation)
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the current slide of the active document window into the slide box. All three
    ''' objects are checked before View.Slide is read, and any failure, for example a view with no
    ''' current slide, is swallowed and the box keeps its previous text.
    ''' </summary>
    Public Sub UpdateTextBoxToSelectedSlide()
        Try

            If pptApp IsNot Nothing AndAlso pptApp.ActiveWindow IsNot Nothing AndAlso pptApp.ActivePresentation IsNot Nothing Then

                Dim currentWindow As PowerPoint.DocumentWindow = pptApp.ActiveWindow
                ' View.Slide is typed as Object through interop, so it is cast to PowerPoint.Slide
                ' before SlideIndex can be read.
                Dim slide As PowerPoint.Slide = CType(currentWindow.View.Slide, PowerPoint.Slide)

                If slide IsNot Nothing Then
                    ' SlideIndex is the 1-based position in the presentation, the same numbering
                    ' that OnSlideChangeTimerTick accepts back from the box.
                    EboxSlide.Text = slide.SlideIndex.ToString()
                End If
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Sets which tool buttons are clickable from the number of selected shapes: more than one
    ''' enables align, swap, table position, resize and dock tools, at least one enables the
    ''' select-similar tools, and at least three enables distribution. With two shapes selected,
    ''' align and similar are on but both distribution buttons are off.
    ''' </summary>
    Private Sub UpdateAlignButtonStates()
        ' Starts at 0 so every fallback path (no window, non-shape selection, a failed read)
        ' leaves all count-dependent buttons disabled.
        Dim shapeCount = 0
        Try

            ' ShapeRange is read only for a shape selection. For a slide, text or empty selection,
            ' shapeCount stays 0 and every tool below is disabled. A cursor inside a shape's text
            ' counts as a text selection, not a shape selection. When there is no window to read,
            ' shapeCount also stays 0, so every tool is disabled.
            Try
                ' The checks run left to right with OrElse-free AndAlso short-circuiting, so
                ' ActiveWindow.Selection is never read when there is no application or window.
                If pptApp IsNot Nothing AndAlso
                   pptApp.ActiveWindow IsNot Nothing AndAlso
                   pptApp.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then

                    ' Each read goes back through ActiveWindow instead of a cached window, so the
                    ' count reflects the window that is active at this instant.
                    shapeCount = pptApp.ActiveWindow.Selection.ShapeRange.Count
                End If
            Catch ex As Exception
            End Try


            ' Threshold "> 1": these tools act on two or more shapes; a single selected shape
            ' leaves them all disabled. The table-position buttons fall under this threshold
            ' because they need a table plus at least one other shape.
            leftAlign.IsEnabled = shapeCount > 1
            MiddleAlign.IsEnabled = shapeCount > 1
            RightAlign.IsEnabled = shapeCount > 1
            TopAlign.IsEnabled = shapeCount > 1
            CentertAlign.IsEnabled = shapeCount > 1
            BottomAlign.IsEnabled = shapeCount > 1
            Swap.IsEnabled = shapeCount > 1
            leftTP.IsEnabled = shapeCount > 1
            TopP.IsEnabled = shapeCount > 1
            RightTP.IsEnabled = shapeCount > 1
            LeftP.IsEnabled = shapeCount > 1
            CentertP.IsEnabled = shapeCount > 1
            RightP.IsEnabled = shapeCount > 1
            LeftBP.IsEnabled = shapeCount > 1
            BottomP.IsEnabled = shapeCount > 1
            RightBP.IsEnabled = shapeCount > 1
            ResizeWidth.IsEnabled = shapeCount > 1
            ResizeHeight.IsEnabled = shapeCount > 1
            SameHeightandWidth.IsEnabled = shapeCount > 1
            ResizeLeft.IsEnabled = shapeCount > 1
            ResizeRight.IsEnabled = shapeCount > 1
            ResizeTop.IsEnabled = shapeCount > 1
            ResizeBottom.IsEnabled = shapeCount > 1
            DockLeft.IsEnabled = shapeCount > 1
            DockRight.IsEnabled = shapeCount > 1
            DockTop.IsEnabled = shapeCount > 1
            DockBottom.IsEnabled = shapeCount > 1
            DockStretchBottom.IsEnabled = shapeCount > 1
            DockStretchTop.IsEnabled = shapeCount > 1
            DockStretchLeft.IsEnabled = shapeCount > 1
            DockStretchRight.IsEnabled = shapeCount > 1

            ' Threshold "> 0": select-similar tools only need one reference shape, so a single
            ' selection enables them.
            SimilarShape.IsEnabled = shapeCount > 0
            SimilarOutlineColor.IsEnabled = shapeCount > 0
            SimilarFillColor.IsEnabled = shapeCount > 0
            SimilarFont.IsEnabled = shapeCount > 0
            SimilarWidth.IsEnabled = shapeCount > 0
            SimilarHeight.IsEnabled = shapeCount > 0
            ' Threshold ">= 3": distributing spacing needs at least three shapes, so with exactly
            ' two these stay disabled even though alignment is enabled.
            HorizontalDistribution.IsEnabled = shapeCount >= 3
            VerticalDistribution.IsEnabled = shapeCount >= 3
        Catch ex As Exception
            ' Only reached if setting IsEnabled itself throws. Just these nine align, distribute
            ' and swap buttons are forced off here; the position, resize, dock and similar buttons
            ' keep whatever state they had before.
            leftAlign.IsEnabled = False
            MiddleAlign.IsEnabled = False
            RightAlign.IsEnabled = False
            TopAlign.IsEnabled = False
            CentertAlign.IsEnabled = False
            BottomAlign.IsEnabled = False
            Swap.IsEnabled = False
            HorizontalDistribution.IsEnabled = False
            VerticalDistribution.IsEnabled = False
        End Try
    End Sub


    ''' <summary>
    ''' Called after each arrange, distribute, swap, resize, select-similar and dock action. It
    ''' first lets Windows Forms process pending messages, then pauses the thread for about a
    ''' millisecond. The navigation and table-position handlers do not call it.
    ''' </summary>
    Private Sub DelayForUndo()

        ' DoEvents runs queued window messages synchronously on this thread, so any event handlers
        ' they trigger can run before the click handler returns.
        System.Windows.Forms.Application.DoEvents()
        System.Threading.Thread.Sleep(1)
    End Sub

    ''' <summary>
    ''' Fires for every selection change in any PowerPoint document window, so the slide box and
    ''' button states are refreshed together. The slide box refresh does not depend on the button
    ''' refresh, and each swallows its own errors.
    ''' </summary>
    Private Sub pptApp_WindowSelectionChange(Sel As PowerPoint.Selection) Handles pptApp.WindowSelectionChange
        UpdateTextBoxToSelectedSlide()
        UpdateAlignButtonStates()
    End Sub

    ''' <summary>
    ''' The box is filled from the show window's view, so it tracks the slide being shown.
    ''' </summary>
    Private Sub pptApp_SlideShowNextSlide(Wn As PowerPoint.SlideShowWindow) Handles pptApp.SlideShowNextSlide
        Try
            ' Wn is the running show window. Any failure reading its view or slide is swallowed,
            ' so the box simply keeps its previous number.
            EboxSlide.Text = Wn.View.Slide.SlideIndex.ToString()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Alignment handler pattern shared by the six align buttons: the button is only enabled while
    ''' UpdateAlignButtonStates counted more than one selected shape. The handler delegates to the
    ''' matching SelroTro.Arrange routine and then calls DelayForUndo.
    ''' </summary>
    Private Sub leftAlign_Click(sender As Object, e As RoutedEventArgs) Handles leftAlign.Click
        SelroTro.Arrange.Arrange_Left()
        DelayForUndo()
    End Sub

    Private Sub MiddleAlign_Click(sender As Object, e As RoutedEventArgs) Handles MiddleAlign.Click
        SelroTro.Arrange.Arrange_Middle()
        DelayForUndo()
    End Sub

    Private Sub RightAlign_Click(sender As Object, e As RoutedEventArgs) Handles RightAlign.Click
        SelroTro.Arrange.Arrange_Right()
        DelayForUndo()
    End Sub

    Private Sub TopAlign_Click(sender As Object, e As RoutedEventArgs) Handles TopAlign.Click
        SelroTro.Arrange.Arrange_Top()
        DelayForUndo()
    End Sub

    Private Sub CentertAlign_Click(sender As Object, e As RoutedEventArgs) Handles CentertAlign.Click
        SelroTro.Arrange.Arrange_Center()
        DelayForUndo()
    End Sub

    Private Sub BottomAlign_Click(sender As Object, e As RoutedEventArgs) Handles BottomAlign.Click
        SelroTro.Arrange.Arrange_Bottom()
        DelayForUndo()
    End Sub
    ''' <summary>
    ''' Distribution handlers are reachable only with three or more selected shapes, the strictest
    ''' threshold set in UpdateAlignButtonStates.
    ''' </summary>
    Private Sub HorizontalDistribution_Click(sender As Object, e As RoutedEventArgs) Handles HorizontalDistribution.Click
        SelroTro.Arrange.Distribute_Horizontal()
        DelayForUndo()
    End Sub

    Private Sub VerticalDistribution_Click(sender As Object, e As RoutedEventArgs) Handles VerticalDistribution.Click
        SelroTro.Arrange.Distribute_Vertical()
        DelayForUndo()
    End Sub

    ''' <summary>
    ''' Enabled under the same "more than one shape" rule as the align buttons.
    ''' </summary>
    Private Sub Swap_Click(sender As Object, e As RoutedEventArgs) Handles Swap.Click
        SelroTro.Arrange.Swap_Position()
        DelayForUndo()
    End Sub

    ''' <summary>
    ''' Snaps every selected non-table shape to the top-left corner of the table cell whose centre
    ''' is nearest to the shape's centre. The same find-table, nearest-cell search, then place
    ''' sequence is repeated in the other eight position handlers, which differ only in the two
    ''' placement lines at the end.
    ''' </summary>
    Private Sub leftTP_Click(sender As Object, e As RoutedEventArgs) Handles leftTP.Click

        ' Step 1: Find the Table
        Dim tbl As PowerPoint.Table = Nothing
        ' Declared outside the loops because it serves as the For Each variable for two separate
        ' passes over the same ShapeRange.
        Dim shp As PowerPoint.Shape

        ' Reads the selection through Globals.ThisAddIn rather than pptApp, and assumes an active
        ' window exists. A slide or text selection ends in the "No shapes are selected." message.
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then


            Dim Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

            ' First pass: locate the table. Each matching shape overwrites tbl, so if several
            ' tables are selected, the one that comes last in ShapeRange order is used as the
            ' target.
            For Each shp In Selection.ShapeRange
                If shp.Type = MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next shp

            ' With no table in the selection, nothing moves and the "select the table last"
            ' warning is shown.
            If tbl IsNot Nothing Then


                ' Second pass moves each non-table shape independently, so several shapes can land
                ' in different cells, or stack in the same cell if they share a nearest one.
                For Each shp In Selection.ShapeRange

                    If shp.Type <> MsoShapeType.msoTable Then
                        ' The shape's centre is the reference point: a shape at left 10 and width
                        ' 20 has centre X 20.
                        Dim shapeCenterX As Single = shp.Left + shp.Width / 2
                        Dim shapeCenterY = shp.Top + shp.Height / 2

                        ' Starting at Single.MaxValue guarantees the first cell examined becomes
                        ' the initial best, so closestRow and closestColumn are always set
                        ' whenever the table has at least one cell.
                        Dim smallestDistance As Single = [Single].MaxValue
                        Dim closestRow As Integer
                        Dim closestColumn As Integer

                        ' Scans cells in row-major order using 1-based interop indices, reading
                        ' every cell's geometry through COM. The cost grows with rows times
                        ' columns for each shape moved.
                        For r As Integer = 1 To tbl.Rows.Count
                            For c As Integer = 1 To tbl.Columns.Count

                                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                                Dim cellCenterX As Single = cell.Shape.Left + cell.Shape.Width / 2
                                Dim cellCenterY = cell.Shape.Top + cell.Shape.Height / 2

                                ' Straight-line distance between centres. A shape centre at (20,
                                ' 20) against cell centres at (30, 20) and (20, 45) gives 10 and
                                ' 25, so the first cell wins.
                                Dim distance As Single = CSng(Math.Sqrt(Math.Pow(shapeCenterX - cellCenterX, 2) + Math.Pow(shapeCenterY - cellCenterY, 2)))

                                ' Strict less-than keeps the earlier cell on a tie, meaning the
                                ' lower row, then the lower column, when a shape sits exactly
                                ' between cell centres.
                                If distance < smallestDistance Then
                                    smallestDistance = distance
                                    closestRow = r
                                    closestColumn = c
                                End If
                            Next c
                        Next r

                        ' The target cell's bounds are re-read once the search is done. They are
                        ' slide coordinates, the same space as shp.Left and shp.Top.
                        Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                        Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                        Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                        Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                        ' Top-left placement: for a cell at left 100, top 50, the shape's left and
                        ' top become 100 and 50 whatever its size.
                        shp.Left = cellLeft
                        shp.Top = cellTop
                    End If
                Next shp
            Else
                MsgBox("Please select the table last.", MsgBoxStyle.Exclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", MsgBoxStyle.Exclamation, "Selection Error")
        End If
    End Sub
    ''' <summary>
    ''' Top-centre variant of the nearest-cell snap: centred horizontally in the cell and flush with
    ''' the cell's top edge.
    ''' </summary>
    Private Sub TopP_Click(sender As Object, e As RoutedEventArgs) Handles TopP.Click

        Dim tbl As PowerPoint.Table = Nothing
        Dim shp As PowerPoint.Shape


        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then

            Dim Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

            For Each shp In Selection.ShapeRange
                If shp.Type = MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next shp

            If tbl IsNot Nothing Then

                For Each shp In Selection.ShapeRange

                    If shp.Type <> MsoShapeType.msoTable Then

                        Dim shapeCenterX As Single = shp.Left + shp.Width / 2
                        Dim shapeCenterY = shp.Top + shp.Height / 2

                        Dim smallestDistance As Single = [Single].MaxValue
                        Dim closestRow As Integer
                        Dim closestColumn As Integer

                        For r As Integer = 1 To tbl.Rows.Count
                            For c As Integer = 1 To tbl.Columns.Count

                                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                                Dim cellCenterX As Single = cell.Shape.Left + cell.Shape.Width / 2
                                Dim cellCenterY = cell.Shape.Top + cell.Shape.Height / 2

                                Dim distance As Single = CSng(Math.Sqrt(Math.Pow(shapeCenterX - cellCenterX, 2) + Math.Pow(shapeCenterY - cellCenterY, 2)))

                                If distance < smallestDistance Then
                                    smallestDistance = distance
                                    closestRow = r
                                    closestColumn = c
                                End If
                            Next c
                        Next r

                        Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                        Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                        Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width

                        ' Horizontal centring: for a cell at left 100 and width 80 and a shape 20
                        ' wide, left = 100 + 40 − 10 = 130, so the shape spans 130 to 150 around
                        ' the cell centre at 140.
                        shp.Left = cellLeft + cellWidth / 2 - shp.Width / 2
                        shp.Top = cellTop
                    End If
                Next shp
            Else
                MsgBox("Please select the table last.", MsgBoxStyle.Exclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", MsgBoxStyle.Exclamation, "Selection Error")
        End If
    End Sub
    ''' <summary>
    ''' Top-right variant: the shape's right edge meets the cell's right edge and its top meets the
    ''' cell's top.
    ''' </summary>
    Private Sub RightTP_Click(sender As Object, e As RoutedEventArgs) Handles RightTP.Click
        Dim tbl As PowerPoint.Table = Nothing
        Dim shp As PowerPoint.Shape

        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then


            Dim Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

            For Each shp In Selection.ShapeRange
                If shp.Type = MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next shp

            If tbl IsNot Nothing Then

                For Each shp In Selection.ShapeRange

                    If shp.Type <> MsoShapeType.msoTable Then

                        Dim shapeCenterX As Single = shp.Left + shp.Width / 2
                        Dim shapeCenterY = shp.Top + shp.Height / 2

                        Dim smallestDistance As Single = [Single].MaxValue
                        Dim closestRow As Integer
                        Dim closestColumn As Integer

                        For r As Integer = 1 To tbl.Rows.Count
                            For c As Integer = 1 To tbl.Columns.Count

                                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                                Dim cellCenterX As Single = cell.Shape.Left + cell.Shape.Width / 2
                                Dim cellCenterY = cell.Shape.Top + cell.Shape.Height / 2

                                Dim distance As Single = CSng(Math.Sqrt(Math.Pow(shapeCenterX - cellCenterX, 2) + Math.Pow(shapeCenterY - cellCenterY, 2)))

                                If distance < smallestDistance Then
                                    smallestDistance = distance
                                    closestRow = r
                                    closestColumn = c
                                End If
                            Next c
                        Next r

                        Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                        Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                        Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width

                        ' Right alignment: cell left 100, width 80, shape width 20 gives left 160,
                        ' right edge 180. A shape wider than the cell ends up left of the cell's
                        ' left edge, because the formula never clamps.
                        shp.Left = cellLeft + cellWidth - shp.Width
                        shp.Top = cellTop
                    End If
                Next shp
            Else
                MsgBox("Please select the table last.", MsgBoxStyle.Exclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", MsgBoxStyle.Exclamation, "Selection Error")
        End If
    End Sub
    ''' <summary>
    ''' Middle-left variant: flush with the cell's left edge and centred vertically.
    ''' </summary>
    Private Sub LeftP_Click(sender As Object, e As RoutedEventArgs) Handles LeftP.Click

        Dim tbl As PowerPoint.Table = Nothing
        Dim shp As PowerPoint.Shape

        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then


            Dim Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

            For Each shp In Selection.ShapeRange
                If shp.Type = MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next shp

            If tbl IsNot Nothing Then

                For Each shp In Selection.ShapeRange

                    If shp.Type <> MsoShapeType.msoTable Then

                        Dim shapeCenterX As Single = shp.Left + shp.Width / 2
                        Dim shapeCenterY = shp.Top + shp.Height / 2

                        Dim smallestDistance As Single = [Single].MaxValue
                        Dim closestRow As Integer
                        Dim closestColumn As Integer

                        For r As Integer = 1 To tbl.Rows.Count
                            For c As Integer = 1 To tbl.Columns.Count

                                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                                Dim cellCenterX As Single = cell.Shape.Left + cell.Shape.Width / 2
                                Dim cellCenterY = cell.Shape.Top + cell.Shape.Height / 2

                                Dim distance As Single = CSng(Math.Sqrt(Math.Pow(shapeCenterX - cellCenterX, 2) + Math.Pow(shapeCenterY - cellCenterY, 2)))

                                If distance < smallestDistance Then
                                    smallestDistance = distance
                                    closestRow = r
                                    closestColumn = c
                                End If
                            Next c
                        Next r

                        Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                        Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                        Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                        shp.Left = cellLeft
                        ' Vertical centring: cell top 50, height 40, shape height 10 gives top =
                        ' 50 + 20 − 5 = 65, so the shape spans 65 to 75 around the cell centre at
                        ' 70.
                        shp.Top = cellTop + cellHeight / 2 - shp.Height / 2

                    End If
                Next shp
            Else
                MsgBox("Please select the table last.", MsgBoxStyle.Exclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", MsgBoxStyle.Exclamation, "Selection Error")
        End If
    End Sub

    ''' <summary>
    ''' Middle-centre variant: the shape's centre is placed on the cell's centre on both axes.
    ''' </summary>
    Private Sub CentertP_Click(sender As Object, e As RoutedEventArgs) Handles CentertP.Click
        Dim tbl As PowerPoint.Table = Nothing
        Dim shp As PowerPoint.Shape

        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then


            Dim Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

            For Each shp In Selection.ShapeRange
                If shp.Type = MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next shp

            If tbl IsNot Nothing Then

                For Each shp In Selection.ShapeRange

                    If shp.Type <> MsoShapeType.msoTable Then
                        Dim shapeCenterX As Single = shp.Left + shp.Width / 2
                        Dim shapeCenterY = shp.Top + shp.Height / 2

                        Dim smallestDistance As Single = [Single].MaxValue
                        Dim closestRow As Integer
                        Dim closestColumn As Integer

                        For r As Integer = 1 To tbl.Rows.Count
                            For c As Integer = 1 To tbl.Columns.Count

                                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                                Dim cellCenterX As Single = cell.Shape.Left + cell.Shape.Width / 2
                                Dim cellCenterY = cell.Shape.Top + cell.Shape.Height / 2

                                Dim distance As Single = CSng(Math.Sqrt(Math.Pow(shapeCenterX - cellCenterX, 2) + Math.Pow(shapeCenterY - cellCenterY, 2)))

                                If distance < smallestDistance Then
                                    smallestDistance = distance
                                    closestRow = r
                                    closestColumn = c
                                End If
                            Next c
                        Next r

                        Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                        Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                        Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                        Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                        ' With cell (100, 50, 80 wide, 40 high) and a 20 by 10 shape, the result
                        ' is left 130 and top 65. A shape larger than the cell overhangs equally
                        ' on both sides.
                        shp.Left = cellLeft + cellWidth / 2 - shp.Width / 2
                        shp.Top = cellTop + cellHeight / 2 - shp.Height / 2
                    End If
                Next shp
            Else
                MsgBox("Please select the table last.", MsgBoxStyle.Exclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", MsgBoxStyle.Exclamation, "Selection Error")
        End If

    End Sub
    ''' <summary>
    ''' Middle-right variant: right edges meet and the shape is centred vertically in the cell.
    ''' </summary>
    Private Sub RightP_Click(sender As Object, e As RoutedEventArgs) Handles RightP.Click

        Dim tbl As PowerPoint.Table = Nothing
        Dim shp As PowerPoint.Shape

        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then


            Dim Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

            For Each shp In Selection.ShapeRange
                If shp.Type = MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next shp

            If tbl IsNot Nothing Then

                For Each shp In Selection.ShapeRange

                    If shp.Type <> MsoShapeType.msoTable Then

                        Dim shapeCenterX As Single = shp.Left + shp.Width / 2
                        Dim shapeCenterY = shp.Top + shp.Height / 2

                        Dim smallestDistance As Single = [Single].MaxValue
                        Dim closestRow As Integer
                        Dim closestColumn As Integer

                        For r As Integer = 1 To tbl.Rows.Count
                            For c As Integer = 1 To tbl.Columns.Count

                                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                                Dim cellCenterX As Single = cell.Shape.Left + cell.Shape.Width / 2
                                Dim cellCenterY = cell.Shape.Top + cell.Shape.Height / 2

                                Dim distance As Single = CSng(Math.Sqrt(Math.Pow(shapeCenterX - cellCenterX, 2) + Math.Pow(shapeCenterY - cellCenterY, 2)))

                                If distance < smallestDistance Then
                                    smallestDistance = distance
                                    closestRow = r
                                    closestColumn = c
                                End If
                            Next c
                        Next r

                        Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                        Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                        Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                        Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                        ' Same cell and shape as the other examples give left 160 and top 65.
                        shp.Left = cellLeft + cellWidth - shp.Width
                        shp.Top = cellTop + cellHeight / 2 - shp.Height / 2
                    End If
                Next shp
            Else
                MsgBox("Please select the table last.", MsgBoxStyle.Exclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", MsgBoxStyle.Exclamation, "Selection Error")
        End If

    End Sub

    ''' <summary>
    ''' Bottom-left variant: flush with the cell's left edge, with bottom edges meeting.
    ''' </summary>
    Private Sub LeftBP_Click(sender As Object, e As RoutedEventArgs) Handles LeftBP.Click

        Dim tbl As PowerPoint.Table = Nothing
        Dim shp As PowerPoint.Shape

        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then


            Dim Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

            For Each shp In Selection.ShapeRange
                If shp.Type = MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next shp

            If tbl IsNot Nothing Then

                For Each shp In Selection.ShapeRange

                    If shp.Type <> MsoShapeType.msoTable Then

                        Dim shapeCenterX As Single = shp.Left + shp.Width / 2
                        Dim shapeCenterY = shp.Top + shp.Height / 2

                        Dim smallestDistance As Single = [Single].MaxValue
                        Dim closestRow As Integer
                        Dim closestColumn As Integer

                        For r As Integer = 1 To tbl.Rows.Count
                            For c As Integer = 1 To tbl.Columns.Count

                                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                                Dim cellCenterX As Single = cell.Shape.Left + cell.Shape.Width / 2
                                Dim cellCenterY = cell.Shape.Top + cell.Shape.Height / 2

                                Dim distance As Single = CSng(Math.Sqrt(Math.Pow(shapeCenterX - cellCenterX, 2) + Math.Pow(shapeCenterY - cellCenterY, 2)))

                                If distance < smallestDistance Then
                                    smallestDistance = distance
                                    closestRow = r
                                    closestColumn = c
                                End If
                            Next c
                        Next r

                        Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                        Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                        Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                        shp.Left = cellLeft
                        ' Bottom alignment: cell top 50, height 40, shape height 10 gives top 80,
                        ' so the shape's bottom sits at the cell's bottom at 90.
                        shp.Top = cellTop + cellHeight - shp.Height
                    End If
                Next shp
            Else
                MsgBox("Please select the table last.", MsgBoxStyle.Exclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", MsgBoxStyle.Exclamation, "Selection Error")
        End If

    End Sub

    ''' <summary>
    ''' Bottom-centre variant: centred horizontally, with bottom edges meeting.
    ''' </summary>
    Private Sub BottomP_Click(sender As Object, e As RoutedEventArgs) Handles BottomP.Click

        Dim tbl As PowerPoint.Table = Nothing
        Dim shp As PowerPoint.Shape

        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then


            Dim Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

            For Each shp In Selection.ShapeRange
                If shp.Type = MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next shp

            If tbl IsNot Nothing Then

                For Each shp In Selection.ShapeRange

                    If shp.Type <> MsoShapeType.msoTable Then

                        Dim shapeCenterX As Single = shp.Left + shp.Width / 2
                        Dim shapeCenterY = shp.Top + shp.Height / 2

                        Dim smallestDistance As Single = [Single].MaxValue
                        Dim closestRow As Integer
                        Dim closestColumn As Integer

                        For r As Integer = 1 To tbl.Rows.Count
                            For c As Integer = 1 To tbl.Columns.Count

                                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                                Dim cellCenterX As Single = cell.Shape.Left + cell.Shape.Width / 2
                                Dim cellCenterY = cell.Shape.Top + cell.Shape.Height / 2

                                Dim distance As Single = CSng(Math.Sqrt(Math.Pow(shapeCenterX - cellCenterX, 2) + Math.Pow(shapeCenterY - cellCenterY, 2)))

                                If distance < smallestDistance Then
                                    smallestDistance = distance
                                    closestRow = r
                                    closestColumn = c
                                End If
                            Next c
                        Next r

                        Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                        Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                        Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                        Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                        ' Same example cell and shape give left 130 and top 80.
                        shp.Left = cellLeft + cellWidth / 2 - shp.Width / 2
                        shp.Top = cellTop + cellHeight - shp.Height

                    End If
                Next shp
            Else
                MsgBox("Please select the table last.", MsgBoxStyle.Exclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", MsgBoxStyle.Exclamation, "Selection Error")
        End If

    End Sub

    ''' <summary>
    ''' Bottom-right variant: the shape's bottom-right corner meets the cell's bottom-right corner.
    ''' </summary>
    Private Sub RightBP_Click(sender As Object, e As RoutedEventArgs) Handles RightBP.Click
        Dim tbl As PowerPoint.Table = Nothing
        Dim shp As PowerPoint.Shape

        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then


            Dim Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

            For Each shp In Selection.ShapeRange
                If shp.Type = MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next shp

            If tbl IsNot Nothing Then

                For Each shp In Selection.ShapeRange

                    If shp.Type <> MsoShapeType.msoTable Then

                        Dim shapeCenterX As Single = shp.Left + shp.Width / 2
                        Dim shapeCenterY = shp.Top + shp.Height / 2

                        Dim smallestDistance As Single = [Single].MaxValue
                        Dim closestRow As Integer
                        Dim closestColumn As Integer

                        For r As Integer = 1 To tbl.Rows.Count
                            For c As Integer = 1 To tbl.Columns.Count

                                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                                Dim cellCenterX As Single = cell.Shape.Left + cell.Shape.Width / 2
                                Dim cellCenterY = cell.Shape.Top + cell.Shape.Height / 2

                                Dim distance As Single = CSng(Math.Sqrt(Math.Pow(shapeCenterX - cellCenterX, 2) + Math.Pow(shapeCenterY - cellCenterY, 2)))

                                If distance < smallestDistance Then
                                    smallestDistance = distance
                                    closestRow = r
                                    closestColumn = c
                                End If
                            Next c
                        Next r

                        Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                        Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                        Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                        Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                        ' Same example cell and shape give left 160 and top 80, the shape
                        ' occupying 160 to 180 by 80 to 90.
                        shp.Left = cellLeft + cellWidth - shp.Width
                        shp.Top = cellTop + cellHeight - shp.Height
                    End If
                Next shp
            Else
                MsgBox("Please select the table last.", MsgBoxStyle.Exclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", MsgBoxStyle.Exclamation, "Selection Error")
        End If

    End Sub


    ''' <summary>
    ''' Resize handler pattern shared by the seven resize buttons: enabled only with more than one
    ''' shape selected. Each delegates to the matching Resize routine, then calls DelayForUndo.
    ''' </summary>
    Private Sub ResizeWidth_Click(sender As Object, e As RoutedEventArgs) Handles ResizeWidth.Click
        Resize.Same_Width()
        DelayForUndo()
    End Sub

    Private Sub ResizeHeight_Click(sender As Object, e As RoutedEventArgs) Handles ResizeHeight.Click
        Resize.Same_Height()
        DelayForUndo()
    End Sub

    Private Sub SameHeightandWidth_Click(sender As Object, e As RoutedEventArgs) Handles SameHeightandWidth.Click
        Resize.Same_Size()
        DelayForUndo()
    End Sub

    Private Sub ResizeLeft_Click(sender As Object, e As RoutedEventArgs) Handles ResizeLeft.Click
        Resize.Resize_Left()
        DelayForUndo()
    End Sub

    Private Sub ResizeRight_Click(sender As Object, e As RoutedEventArgs) Handles ResizeRight.Click
        Resize.Resize_Right()
        DelayForUndo()
    End Sub

    Private Sub ResizeTop_Click(sender As Object, e As RoutedEventArgs) Handles ResizeTop.Click
        Resize.Resize_Top()
        DelayForUndo()
    End Sub

    Private Sub ResizeBottom_Click(sender As Object, e As RoutedEventArgs) Handles ResizeBottom.Click
        Resize.Resize_Bottom()
        DelayForUndo()
    End Sub


    ''' <summary>
    ''' Select-similar handlers are the only tool group enabled with a single selected shape. Each
    ''' delegates to a SelectSimilar routine and then calls DelayForUndo.
    ''' </summary>
    Private Sub SimilarShape_Click(sender As Object, e As RoutedEventArgs) Handles SimilarShape.Click
        SelectSimilar.Similar_Shape()
        DelayForUndo()
    End Sub

    Private Sub SimilarFillColor_Click(sender As Object, e As RoutedEventArgs) Handles SimilarFillColor.Click
        SelectSimilar.Similar_FillColor()
        DelayForUndo()
    End Sub

    Private Sub SimilarOutlineColor_Click(sender As Object, e As RoutedEventArgs) Handles SimilarOutlineColor.Click
        SelectSimilar.Similar_LineColor()
        DelayForUndo()
    End Sub

    Private Sub SimilarFont_Click(sender As Object, e As RoutedEventArgs) Handles SimilarFont.Click
        SelectSimilar.Similar_FontStyle()
        DelayForUndo()
    End Sub

    Private Sub SimilarWidth_Click(sender As Object, e As RoutedEventArgs) Handles SimilarWidth.Click
        SelectSimilar.Similar_Width()
        DelayForUndo()
    End Sub

    Private Sub SimilarHeight_Click(sender As Object, e As RoutedEventArgs) Handles SimilarHeight.Click
        SelectSimilar.Similar_Height()
        DelayForUndo()
    End Sub

    ''' <summary>
    ''' Dock handler pattern shared by the eight dock and stretch-dock buttons: enabled with more
    ''' than one shape selected. Each delegates to a DockAll routine and then calls DelayForUndo.
    ''' </summary>
    Private Sub DockLeft_Click(sender As Object, e As RoutedEventArgs) Handles DockLeft.Click
        DockAll.DockSelected_Left()
        DelayForUndo()
    End Sub

    Private Sub DockRight_Click(sender As Object, e As RoutedEventArgs) Handles DockRight.Click
        DockAll.DockSelected_Right()
        DelayForUndo()
    End Sub

    Private Sub DockTop_Click(sender As Object, e As RoutedEventArgs) Handles DockTop.Click
        DockAll.DockSelected_Top()
        DelayForUndo()
    End Sub

    Private Sub DockBottom_Click(sender As Object, e As RoutedEventArgs) Handles DockBottom.Click
        DockAll.DockSelected_Bottom()
        DelayForUndo()
    End Sub

    Private Sub DockStretchLeft_Click(sender As Object, e As RoutedEventArgs) Handles DockStretchLeft.Click
        DockAll.DockStretch_Left()
        DelayForUndo()
    End Sub

    Private Sub DockStretchRight_Click(sender As Object, e As RoutedEventArgs) Handles DockStretchRight.Click
        DockAll.DockStretch_Right()
        DelayForUndo()
    End Sub

    Private Sub DockStretchTop_Click(sender As Object, e As RoutedEventArgs) Handles DockStretchTop.Click
        DockAll.DockStretch_Top()
        DelayForUndo()
    End Sub

    Private Sub DockStretchBottom_Click(sender As Object, e As RoutedEventArgs) Handles DockStretchBottom.Click
        DockAll.DockStretch_Bottom()
        DelayForUndo()
    End Sub

    ''' <summary>
    ''' The navigation buttons are never touched by UpdateAlignButtonStates, so they stay enabled
    ''' whatever is selected, and their handlers skip DelayForUndo.
    ''' </summary>
    Private Sub First_Click(sender As Object, e As RoutedEventArgs) Handles First.Click
        Slide_Tools.First_Slide()
    End Sub

    Private Sub Last_Click(sender As Object, e As RoutedEventArgs) Handles Last.Click
        Slide_Tools.Last_Slide()
    End Sub

    Private Sub Previous_Click(sender As Object, e As RoutedEventArgs) Handles Previous.Click
        Slide_Tools.Previous_Slide()
    End Sub

    Private Sub NextSlide_Click(sender As Object, e As RoutedEventArgs) Handles NextSlide.Click
        Slide_Tools.Next_Slide()
    End Sub

    ''' <summary>
    ''' Only sets display text. It is run from the Loaded handler, after the XAML controls exist,
    ''' and a second Loaded event would simply assign the same strings again.
    ''' </summary>
    Private Sub AddToolTips()
        ' Add tooltips to each button
        leftAlign.ToolTip = "Align Left"
        MiddleAlign.ToolTip = "Align Middle"
        RightAlign.ToolTip = "Align Right"
        TopAlign.ToolTip = "Align Top"
        CentertAlign.ToolTip = "Align Center"
        BottomAlign.ToolTip = "Align Bottom"
        HorizontalDistribution.ToolTip = "Distribute Horizontally"
        VerticalDistribution.ToolTip = "Distribute Vertically"
        Swap.ToolTip = "Swap Objects"

        leftTP.ToolTip = "Position Left Top"
        TopP.ToolTip = "Position Top"
        RightTP.ToolTip = "Position Right Top"
        LeftP.ToolTip = "Position Left Middle"
        CentertP.ToolTip = "Position Center Middle"
        RightP.ToolTip = "Position Right Middle"
        LeftBP.ToolTip = "Position Left Bottom"
        BottomP.ToolTip = "Position Bottom Center"
        RightBP.ToolTip = "Position Right Bottom"

        ResizeWidth.ToolTip = "Same Width"
        ResizeHeight.ToolTip = "Same Height"
        SameHeightandWidth.ToolTip = "Same Width and Height"
        ResizeLeft.ToolTip = "Resize Left"
        ResizeRight.ToolTip = "Resize Right"
        ResizeTop.ToolTip = "Resize Top"
        ResizeBottom.ToolTip = "Resize Bottom"

        SimilarShape.ToolTip = "Select Similar Shapes"
        SimilarFillColor.ToolTip = "Select Similar Fill Colors"
        SimilarOutlineColor.ToolTip = "Select Similar Outline Colors"
        SimilarFont.ToolTip = "Select Similar Fonts"
        SimilarWidth.ToolTip = "Select Shapes of Similar Width"
        SimilarHeight.ToolTip = "Select Shapes of Similar Height"

        DockLeft.ToolTip = "Dock Left"
        DockRight.ToolTip = "Dock Right"
        DockTop.ToolTip = "Dock Top"
        DockBottom.ToolTip = "Dock Bottom"
        DockStretchLeft.ToolTip = "Stretch Dock Left"
        DockStretchRight.ToolTip = "Stretch Dock Right"
        DockStretchTop.ToolTip = "Stretch Dock Top"
        DockStretchBottom.ToolTip = "Stretch Dock Bottom"

        First.ToolTip = "First Slide"
        Last.ToolTip = "Last Slide"
        Previous.ToolTip = "Previous Slide"
        NextSlide.ToolTip = "Next Slide"
    End Sub
    ''' <summary>
    ''' Handles Me.Loaded, so tooltips are attached each time the panel raises Loaded rather than in
    ''' the constructor.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        AddToolTips()
    End Sub


    Private Sub SetMargin(sender As Object, e As RoutedEventArgs)

    End Sub


End Class
