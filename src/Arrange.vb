' Aligns, distributes and swaps the positions of shapes in the active PowerPoint window's
' selection. Each public routine reads the current selection when it runs and does nothing unless
' that selection holds shapes. The align routines treat the last shape in the ShapeRange as the
' fixed reference and move every other shape. They compare edges through GetRotatedBounds, so
' rotated shapes line up by their visible extents. The distribute routines and Swap_Position work
' on each shape's unrotated Left, Top, Width and Height. Only positions change; no routine resizes
' or rotates a shape.
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Module Arrange

    ' Get the rotated bounding box of a shape.
    Private Sub GetRotatedBounds(ByVal shape As PowerPoint.Shape,
        ByRef minX As Single, ByRef maxX As Single,
        ByRef minY As Single, ByRef maxY As Single)
        ' Get the shape's width, height, and center.
        Dim wid As Single = shape.Width
        Dim hgt As Single = shape.Height
        ' PowerPoint rotates a shape about the centre of its frame, so this unrotated centre is
        ' also the centre of the rotated shape and of its bounding box.
        Dim cx As Single = shape.Left + wid / 2
        Dim cy As Single = shape.Top + hgt / 2

        ' Rotate.
        Dim theta As Double = shape.Rotation * (Math.PI / 180.0)
        Dim hw As Single = wid / 2
        Dim hh As Single = hgt / 2
        ' Each corner is a half-size offset (±hw, ±hh) turned by the 2D rotation x' = dx·cos −
        ' dy·sin, y' = dx·sin + dy·cos, then added back to the centre.
        Dim corners(0 To 3, 0 To 1) As Single
        corners(0, 0) = cx + -hw * Math.Cos(theta) - -hh * Math.Sin(theta)
        corners(0, 1) = cy + -hw * Math.Sin(theta) + -hh * Math.Cos(theta)
        corners(1, 0) = cx + hw * Math.Cos(theta) - -hh * Math.Sin(theta)
        corners(1, 1) = cy + hw * Math.Sin(theta) + -hh * Math.Cos(theta)
        corners(2, 0) = cx + hw * Math.Cos(theta) - hh * Math.Sin(theta)
        corners(2, 1) = cy + hw * Math.Sin(theta) + hh * Math.Cos(theta)
        corners(3, 0) = cx + -hw * Math.Cos(theta) - hh * Math.Sin(theta)
        corners(3, 1) = cy + -hw * Math.Sin(theta) + hh * Math.Cos(theta)

        ' Find the bounding box.
        minX = corners(0, 0)
        ' Example: Left 0, Top 0, Width 100, Height 50 and Rotation 90 give centre (50, 25) and
        ' corners (75,-25), (75,75), (25,75), (25,-25). The result is minX 25, maxX 75, minY -25,
        ' maxY 75.
        maxX = corners(0, 0)
        minY = corners(0, 1)
        maxY = corners(0, 1)
        ' The bounds start from corner 0, so only the other three corners need checking.
        For i As Integer = 1 To 3
            If corners(i, 0) < minX Then minX = corners(i, 0)
            If corners(i, 0) > maxX Then maxX = corners(i, 0)
            If corners(i, 1) < minY Then minY = corners(i, 1)
            If corners(i, 1) > maxY Then maxY = corners(i, 1)
        Next i
    End Sub

    Public Sub Arrange_Left()
        Dim sel_objects As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
        If sel_objects.Type = PpSelectionType.ppSelectionShapes Then
            Dim to_shape As PowerPoint.Shape
            ' The last ShapeRange item is the reference and is never moved; with one shape
            ' selected, the loop below runs zero times.
            to_shape = sel_objects.ShapeRange.Item(sel_objects.ShapeRange.Count)
            Dim x_min As Single
            Dim x_max As Single
            Dim y_min As Single
            Dim y_max As Single
            GetRotatedBounds(to_shape, x_min, x_max, y_min, y_max)

            For i As Integer = 1 To (sel_objects.ShapeRange.Count - 1)
                Dim sn As PowerPoint.Shape = sel_objects.ShapeRange.Item(i)
                Dim Dx1 As Single, Dx2 As Single, Dy1 As Single, Dy2 As Single
                GetRotatedBounds(sn, Dx1, Dx2, Dy1, Dy2)

                ' Shifting Left moves the rotated box by the same amount, because rotation is
                ' about the centre. Example: x_min 100, Dx1 130 and Left 140 give a new Left of
                ' 110.
                sn.Left = sn.Left + (x_min - Dx1)
            Next
        End If
    End Sub

    Public Sub Arrange_Right()
        Dim sel_objects As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
        If sel_objects.Type = PpSelectionType.ppSelectionShapes Then
            Dim to_shape As PowerPoint.Shape
            to_shape = sel_objects.ShapeRange.Item(sel_objects.ShapeRange.Count)
            Dim x_min As Single
            Dim x_max As Single
            Dim y_min As Single
            Dim y_max As Single
            GetRotatedBounds(to_shape, x_min, x_max, y_min, y_max)

            For i As Integer = 1 To (sel_objects.ShapeRange.Count - 1)
                Dim sn As PowerPoint.Shape = sel_objects.ShapeRange.Item(i)
                Dim Dx1 As Single, Dx2 As Single, Dy1 As Single, Dy2 As Single
                GetRotatedBounds(sn, Dx1, Dx2, Dy1, Dy2)

                ' Right edges are matched the same way: if the reference's right edge is 300 and
                ' this shape's rotated right edge is 250, the shape moves 50 points right.
                sn.Left = sn.Left + (x_max - Dx2)
            Next
        End If
    End Sub

    Public Sub Arrange_Top()
        Dim sel_objects As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
        If sel_objects.Type = PpSelectionType.ppSelectionShapes Then
            Dim to_shape As PowerPoint.Shape
            to_shape = sel_objects.ShapeRange.Item(sel_objects.ShapeRange.Count)
            Dim x_min As Single
            Dim x_max As Single
            Dim y_min As Single
            Dim y_max As Single
            GetRotatedBounds(to_shape, x_min, x_max, y_min, y_max)

            For i As Integer = 1 To (sel_objects.ShapeRange.Count - 1)
                Dim sn As PowerPoint.Shape = sel_objects.ShapeRange.Item(i)
                Dim Dx1 As Single, Dx2 As Single, Dy1 As Single, Dy2 As Single
                GetRotatedBounds(sn, Dx1, Dx2, Dy1, Dy2)

                ' The delta between the top edges of the two rotated boxes is applied to Top, so
                ' each rotated top meets the reference's rotated top.
                sn.Top = sn.Top + (y_min - Dy1)
            Next
        End If
    End Sub

    Public Sub Arrange_Bottom()
        Dim sel_objects As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
        If sel_objects.Type = PpSelectionType.ppSelectionShapes Then
            Dim to_shape As PowerPoint.Shape
            to_shape = sel_objects.ShapeRange.Item(sel_objects.ShapeRange.Count)
            Dim x_min As Single
            Dim x_max As Single
            Dim y_min As Single
            Dim y_max As Single
            GetRotatedBounds(to_shape, x_min, x_max, y_min, y_max)

            For i As Integer = 1 To (sel_objects.ShapeRange.Count - 1)
                Dim sn As PowerPoint.Shape = sel_objects.ShapeRange.Item(i)
                Dim Dx1 As Single, Dx2 As Single, Dy1 As Single, Dy2 As Single
                GetRotatedBounds(sn, Dx1, Dx2, Dy1, Dy2)

                ' Bottom edges are matched through the maxY of each rotated box.
                sn.Top = sn.Top + (y_max - Dy2)
            Next
        End If
    End Sub

    Public Sub Arrange_Center()
        Dim sel_objects As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
        If sel_objects.Type = PpSelectionType.ppSelectionShapes Then
            Dim to_shape As PowerPoint.Shape
            to_shape = sel_objects.ShapeRange.Item(sel_objects.ShapeRange.Count)
            Dim x_min As Single
            Dim x_max As Single
            Dim y_min As Single
            Dim y_max As Single
            GetRotatedBounds(to_shape, x_min, x_max, y_min, y_max)
            ' The midpoint of the rotated box equals the reference's centre, because the box is
            ' symmetric about that centre.
            Dim x_midpt As Single = (x_min + x_max) / 2

            For i As Integer = 1 To (sel_objects.ShapeRange.Count - 1)
                Dim sn As PowerPoint.Shape = sel_objects.ShapeRange.Item(i)
                Dim Dx1 As Single, Dx2 As Single, Dy1 As Single, Dy2 As Single
                GetRotatedBounds(sn, Dx1, Dx2, Dy1, Dy2)
                Dim Dx_midpt As Single = (Dx1 + Dx2) / 2

                ' Example: a reference midpoint of 200 and a shape midpoint of 170 move the shape
                ' 30 points right.
                sn.Left = sn.Left + (x_midpt - Dx_midpt)
            Next
        End If
    End Sub

    Public Sub Arrange_Middle()
        Dim sel_objects As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
        If sel_objects.Type = PpSelectionType.ppSelectionShapes Then
            Dim to_shape As PowerPoint.Shape
            to_shape = sel_objects.ShapeRange.Item(sel_objects.ShapeRange.Count)
            Dim x_min As Single
            Dim x_max As Single
            Dim y_min As Single
            Dim y_max As Single
            GetRotatedBounds(to_shape, x_min, x_max, y_min, y_max)
            Dim y_midpt As Single = (y_min + y_max) / 2

            For i As Integer = 1 To (sel_objects.ShapeRange.Count - 1)
                Dim sn As PowerPoint.Shape = sel_objects.ShapeRange.Item(i)
                ' This uses the unrotated Height instead of rotated bounds. The rotated box is
                ' centred on the frame's centre, so putting the frame centre at y_midpt also
                ' centres the rotated box.
                sn.Top = y_midpt - sn.Height / 2
            Next
        End If
    End Sub

    ' ' Distribute the Shapes to make equal gaps.
    Public Sub Distribute_Horizontal()
        Dim sel_objects As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

        ' Any other selection type, such as text or slides, leaves everything unchanged.
        If sel_objects.Type <> PpSelectionType.ppSelectionShapes Then Exit Sub

        ' ' Exit if there are fewer than 3 Shapes.
        If sel_objects.ShapeRange.Count < 3 Then Exit Sub

        ' ' Get the sorted list of Shapes.
        Dim shape_list As New List(Of Shape)
        ' total_width sums the unrotated widths. The MaxValue and MinValue seeds let the first
        ' shape set both ends of the span, from the leftmost Left to the farthest right edge.
        Dim total_width As Single = 0

        Dim x_min As Single = Single.MaxValue
        Dim x_max As Single = Single.MinValue
        For Each sn As Shape In sel_objects.ShapeRange
            shape_list.Add(sn)
            total_width = total_width + sn.Width
            x_min = Math.Min(x_min, sn.Left)
            x_max = Math.Max(x_max, sn.Left + sn.Width)
        Next
        ' Sorting happens after gathering, and LINQ OrderBy is stable, so shapes with equal Left
        ' keep their ShapeRange order.
        shape_list = shape_list.OrderBy(Function(s) s.Left).ToList

        ' ' Calculate the gap size.
        Dim gap As Single = (x_max - x_min - total_width) / (shape_list.Count - 1)

        ' ' Position each Shape.
        Dim X As Single = x_min
        ' Example: Lefts 0, 50, 100 with widths 10, 20, 10 give span 110 and total 40, so gap =
        ' (110−40)/2 = 35 and the new Lefts are 0, 45, 100. Overlapping shapes make the gap
        ' negative.
        For Each sn As Shape In shape_list
            ' The first shape in sorted order stays at x_min, and each later shape starts one gap
            ' after the previous right edge.
            sn.Left = X
            X += sn.Width + gap
        Next sn
    End Sub

    ''' <summary>
    ''' This mirrors Distribute_Horizontal, using Top and Height in place of Left and Width.
    ''' </summary>
    Public Sub Distribute_Vertical()
        Dim sel_objects As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

        If sel_objects.Type <> PpSelectionType.ppSelectionShapes Then Exit Sub

        ' ' Exit if there are fewer than 3 Shapes.
        If sel_objects.ShapeRange.Count < 3 Then Exit Sub

        ' ' Get the sorted list of Shapes.
        Dim shape_list As New List(Of Shape)
        Dim total_height As Single = 0

        Dim y_min As Single = Single.MaxValue
        Dim y_max As Single = Single.MinValue
        For Each sn As Shape In sel_objects.ShapeRange
            shape_list.Add(sn)
            total_height = total_height + sn.Height
            y_min = Math.Min(y_min, sn.Top)
            y_max = Math.Max(y_max, sn.Top + sn.Height)
        Next
        ' Shapes are placed in order of their current Top.
        shape_list = shape_list.OrderBy(Function(s) s.Top).ToList

        ' ' Calculate the gap size.
        Dim gap As Single = (y_max - y_min - total_height) / (shape_list.Count - 1)

        ' ' Position each Shape.
        Dim Y As Single = y_min
        ' Example: Tops 0, 40, 90 with heights 20, 20, 30 give span 120 and total 70, so the gap
        ' is 25 and the new Tops are 0, 45, 90.
        For Each sn As Shape In shape_list
            sn.Top = Y
            Y += sn.Height + gap
        Next sn
    End Sub

    Public Sub Swap_Position()
        Dim sel_objects As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
        If sel_objects.Type <> PpSelectionType.ppSelectionShapes Then Exit Sub
        ' ' Exit if there are fewer than 2 Shapes.
        If sel_objects.ShapeRange.Count < 2 Then Exit Sub
        Dim sn_num As Integer = sel_objects.ShapeRange.Count
        ' Successive swaps of neighbours rotate the positions. With shapes A, B, C, A takes B's
        ' place, B takes C's place and C takes A's original place; with two shapes this is a plain
        ' swap.
        For i As Integer = 1 To (sn_num - 1)
            Dim sn As PowerPoint.Shape = sel_objects.ShapeRange.Item(i)
            ' (i Mod sn_num) + 1 equals i + 1 for every i in this loop's range.
            Dim sn_new As PowerPoint.Shape = sel_objects.ShapeRange.Item((i Mod sn_num) + 1)
            ' Only Left and Top are exchanged, so shapes of different sizes trade top-left
            ' corners, not centres.
            Dim X As Single = sn.Left
            Dim Y As Single = sn.Top
            sn.Left = sn_new.Left
            sn.Top = sn_new.Top
            sn_new.Left = X
            sn_new.Top = Y
        Next
    End Sub

End Module
