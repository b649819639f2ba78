' Stretches or resizes the shapes selected in the active PowerPoint window so they line up with,
' or match, the other selected shapes. Each public Sub reads the selection again, does nothing
' unless it is a shape selection of at least two shapes, and changes those shapes in place. The
' four edge methods first scan the range for the outermost edge, then move only that edge of each
' shape to it, keeping the opposite edge fixed. The Same_ methods copy dimensions from the last
' shape in the range onto every other shape, swapping width and height for shapes rotated by
' exactly 90 or 270 degrees.
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Module Resize

    ''' <summary>
    ''' Moves each shape's left edge to the smallest Left in the selection while its right edge
    ''' stays where it was.
    ''' </summary>
    Public Sub Resize_Left()

        ' drag LHS edge to left of outermost
        Dim pptObj As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSel As PowerPoint.Selection = pptObj.ActiveWindow.Selection

        ' With any other selection type, such as text or no selection, the Sub ends without
        ' changes.
        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            Dim pptShapeRange = pptSel.ShapeRange
            ' With zero or one shape there is no other shape to align to, so nothing is done.
            If pptShapeRange.Count <= 1 Then
                Exit Sub
            End If

            ' Find leftmost of ShapeRange
            Dim lLeftmost As Single = pptShapeRange(1).Left + pptShapeRange(1).Width
            For Each poSh As PowerPoint.Shape In pptShapeRange
                Dim lLoc As Single = poSh.Left
                ' PowerPoint ruler is top-left, so "lower" values are "more left"
                If lLoc < lLeftmost Then
                    lLeftmost = lLoc
                End If
            Next

            For Each poSh As PowerPoint.Shape In pptShapeRange
                ' Aspect ratio is unlocked so that changing Width does not also rescale Height.
                poSh.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoFalse
                ' Width must grow before Left is moved, because it uses the old Left. Example:
                ' Left 50, Width 30, leftmost 20 gives Width 60 and Left 20, so the right edge
                ' stays at 80.
                poSh.Width += (poSh.Left - lLeftmost)
                poSh.Left = lLeftmost
            Next

        End If

    End Sub

    ''' <summary>
    ''' Moves each shape's right edge (Left + Width) to the largest right edge in the selection,
    ''' keeping each Left unchanged.
    ''' </summary>
    Public Sub Resize_Right()

        ' drag RHS edge to right of outermost
        Dim pptObj As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSel As PowerPoint.Selection = pptObj.ActiveWindow.Selection

        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            Dim pptShapeRange = pptSel.ShapeRange
            If pptShapeRange.Count <= 1 Then
                Exit Sub
            End If

            ' Find rightmost of ShapeRange
            Dim lRightmost As Single = pptShapeRange(1).Left + pptShapeRange(1).Width
            For Each poSh As PowerPoint.Shape In pptShapeRange
                Dim lLoc As Single = poSh.Left + poSh.Width
                ' PowerPoint ruler is top-left, so "higher" values are "more right"
                If lLoc > lRightmost Then
                    lRightmost = lLoc
                End If
            Next

            For Each poSh As PowerPoint.Shape In pptShapeRange
                poSh.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoFalse
                ' Widens by the gap to the rightmost edge. Example: Left 10, Width 40 (right edge
                ' 50), rightmost 90 gives Width 80. The shape holding the rightmost edge gets a
                ' gap of 0.
                poSh.Width = poSh.Width + (lRightmost - (poSh.Left + poSh.Width))
            Next

        End If

    End Sub

    ''' <summary>
    ''' Moves each shape's top edge up to the smallest Top in the selection while its bottom edge
    ''' stays fixed.
    ''' </summary>
    Public Sub Resize_Top()

        ' drag top edge to top of outermost
        Dim pptObj As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSel As PowerPoint.Selection = pptObj.ActiveWindow.Selection

        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            Dim pptShapeRange = pptSel.ShapeRange
            If pptShapeRange.Count <= 1 Then
                Exit Sub
            End If

            ' Find topmost of ShapeRange
            Dim lTopmost As Single = pptShapeRange(1).Top + pptShapeRange(1).Height
            For Each poSh As PowerPoint.Shape In pptShapeRange
                Dim lLoc As Single = poSh.Top
                ' PowerPoint ruler is top-left, so "lower" values are "more top"
                If lLoc < lTopmost Then
                    lTopmost = lLoc
                End If
            Next

            For Each poSh As PowerPoint.Shape In pptShapeRange
                poSh.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoFalse
                ' Height is grown from the old Top before Top is reassigned. Example: Top 100,
                ' Height 20, topmost 40 gives Height 80 and Top 40, so the bottom stays at 120.
                poSh.Height += (poSh.Top - lTopmost)
                poSh.Top = lTopmost
            Next

        End If

    End Sub

    ''' <summary>
    ''' Moves each shape's bottom edge (Top + Height) down to the largest bottom edge in the
    ''' selection, keeping each Top unchanged.
    ''' </summary>
    Public Sub Resize_Bottom()

        ' drag bottom edge to bottom of outermost
        Dim pptObj As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSel As PowerPoint.Selection = pptObj.ActiveWindow.Selection

        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            Dim pptShapeRange = pptSel.ShapeRange
            If pptShapeRange.Count <= 1 Then
                Exit Sub
            End If

            ' Find bottommost of ShapeRange
            Dim lBottommost As Single = pptShapeRange(1).Top + pptShapeRange(1).Height
            For Each poSh As PowerPoint.Shape In pptShapeRange
                Dim lLoc As Single = poSh.Top + poSh.Height
                ' PowerPoint ruler is top-left, so "higher" values are "more bottom"
                If lLoc > lBottommost Then
                    lBottommost = lLoc
                End If
            Next

            ' update shape locations
            For Each poSh As PowerPoint.Shape In pptShapeRange
                poSh.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoFalse
                ' Example: Top 30, Height 20 (bottom 50), bottommost 70 gives Height 40.
                poSh.Height = (poSh.Height + (lBottommost - (poSh.Top + poSh.Height)))
            Next

        End If

    End Sub


    ''' <summary>
    ''' Gives every other selected shape the width of the last shape in the range. The last shape
    ''' itself is left unchanged.
    ''' </summary>
    Public Sub Same_Width()

        ' Apply width of last selected shape
        Dim pptObj As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSel As PowerPoint.Selection = pptObj.ActiveWindow.Selection

        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            Dim pptShapeRange = pptSel.ShapeRange
            If pptShapeRange.Count <= 1 Then
                Exit Sub
            End If

            ' ShapeRange is 1-based, so index Count is the last shape.
            Dim pptLast As PowerPoint.Shape = pptShapeRange(pptShapeRange.Count)

            For Each ppSh As PowerPoint.Shape In pptShapeRange
                If ppSh IsNot pptLast Then
                    ' Only rotations of exactly 90 or 270 count as sideways. For those, the
                    ' shape's Height runs along the slide's horizontal axis, so Height gets the
                    ' target width. Any other angle sets Width.
                    If (ppSh.Rotation = 90.0) Or (ppSh.Rotation = 270.0) Then
                        ' deal with rotated objects that affect height,width
                        ppSh.Height = (pptLast.Width)
                    Else
                        ppSh.Width = (pptLast.Width)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Gives every other selected shape the height of the last shape in the range, with the same
    ''' rotation swap as Same_Width.
    ''' </summary>
    Public Sub Same_Height()

        ' Apply height of last selected shape
        Dim pptObj As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSel As PowerPoint.Selection = pptObj.ActiveWindow.Selection

        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            Dim pptShapeRange = pptSel.ShapeRange
            If pptShapeRange.Count <= 1 Then
                Exit Sub
            End If

            Dim pptLast As PowerPoint.Shape = pptShapeRange(pptShapeRange.Count)

            For Each ppSh As PowerPoint.Shape In pptShapeRange
                If ppSh IsNot pptLast Then
                    ' At exactly 90 or 270 degrees a shape's Width runs vertically on the slide,
                    ' so Width receives the target height.
                    If (ppSh.Rotation = 90.0) Or (ppSh.Rotation = 270.0) Then
                        ' deal with rotated objects that affect height,width
                        ppSh.Width = (pptLast.Height)
                    Else
                        ppSh.Height = (pptLast.Height)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copies both width and height of the last shape in the range onto each other selected shape.
    ''' </summary>
    Public Sub Same_Size()

        ' Apply height, width of last selected shape
        Dim pptObj As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSel As PowerPoint.Selection = pptObj.ActiveWindow.Selection

        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            Dim pptShapeRange = pptSel.ShapeRange
            If pptShapeRange.Count <= 1 Then
                Exit Sub
            End If

            Dim pptLast As PowerPoint.Shape = pptShapeRange(pptShapeRange.Count)

            For Each ppSh As PowerPoint.Shape In pptShapeRange
                If ppSh IsNot pptLast Then
                    ' Cleared so that setting Height does not rescale the Width just set.
                    ppSh.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoFalse
                    ' For a sideways shape the two values are crossed, so its on-slide footprint
                    ' matches the last shape's unrotated width and height.
                    If (ppSh.Rotation = 90.0) Or (ppSh.Rotation = 270.0) Then
                        ' deal with rotated objects that affect height,width
                        ppSh.Height = (pptLast.Width)
                        ppSh.Width = (pptLast.Height)
                    Else
                        ppSh.Width = (pptLast.Width)
                        ppSh.Height = (pptLast.Height)
                    End If
                End If
            Next
        End If

    End Sub

End Module
