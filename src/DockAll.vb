' Moves or resizes the PowerPoint shapes in the current selection so that their edges touch, using
' the selection taken from the add-in's application object. Every routine acts only when the
' selection is shapes and holds at least two of them. The Dock_ routines sort the shapes by
' position and chain each one against its moved neighbour. Dock_Center and Dock_Middle pack the
' shapes into a row or column centred on their old span. The DockSelected_ and DockStretch_
' routines treat the last item of the ShapeRange as a fixed anchor and move or stretch the others
' against it.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint

Module DockAll
    Public Sub Dock_Left()
        Dim oPPT As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application

        Dim selSH As PowerPoint.ShapeRange

        If oPPT.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
            selSH = oPPT.ActiveWindow.Selection.ShapeRange
            If selSH.Count > 1 Then
                ' Sorting by Left keeps the leftmost shape in place as the start of the chain.
                Dim sortedShapes = (From shape As PowerPoint.Shape In selSH Order By shape.Left).ToList()

                ' Each shape is placed against the already-moved shape before it, so the offsets
                ' add up. For example, A at Left 10 and Width 50, B with Width 30 and C give
                ' B.Left 60 and then C.Left 90.
                For i = 1 To sortedShapes.Count - 1
                    sortedShapes(i).LockAspectRatio = MsoTriState.msoFalse
                    sortedShapes(i).Left = sortedShapes(i - 1).Left + sortedShapes(i - 1).Width
                Next i
            End If
        End If

    End Sub

    Public Sub Dock_Right()
        Dim oPPT As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application

        Dim selSH As PowerPoint.ShapeRange

        If oPPT.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
            selSH = oPPT.ActiveWindow.Selection.ShapeRange
            If selSH.Count > 1 Then
                ' Descending order keeps the rightmost shape fixed, and each later shape gets its
                ' right edge on the left edge of the one before it.
                Dim sortedShapes = (From shape As PowerPoint.Shape In selSH Order By shape.Left Descending).ToList()

                For i = 1 To sortedShapes.Count - 1
                    sortedShapes(i).LockAspectRatio = MsoTriState.msoFalse
                    ' The shape's own width is subtracted here, because its right edge is the one
                    ' that must touch. For example, a previous shape at Left 200 and a shape of
                    ' Width 30 give Left 170.
                    sortedShapes(i).Left = sortedShapes(i - 1).Left - sortedShapes(i).Width
                Next i
            End If
        End If

    End Sub

    Public Sub Dock_Top()
        Dim oPPT As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application

        Dim selSH As PowerPoint.ShapeRange

        If oPPT.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
            selSH = oPPT.ActiveWindow.Selection.ShapeRange
            If selSH.Count > 1 Then
                ' The topmost shape stays put, and each following shape's Top is set to the moved
                ' bottom edge of the one above it.
                Dim sortedShapes = (From shape As PowerPoint.Shape In selSH Order By shape.Top).ToList()

                For i = 1 To sortedShapes.Count - 1
                    sortedShapes(i).LockAspectRatio = MsoTriState.msoFalse
                    sortedShapes(i).Top = sortedShapes(i - 1).Top + sortedShapes(i - 1).Height
                Next i

            End If
        End If
    End Sub

    Public Sub Dock_Bottom()
        Dim oPPT As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application

        Dim selSH As PowerPoint.ShapeRange

        If oPPT.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
            selSH = oPPT.ActiveWindow.Selection.ShapeRange
            If selSH.Count > 1 Then
                ' Shapes are sorted by bottom edge, so the last shape in the list has the lowest
                ' bottom and stays fixed.
                Dim sortedShapes = (From shape As PowerPoint.Shape In selSH Order By shape.Top + shape.Height).ToList()

                ' The loop runs backwards from the second-to-last shape, so every shape it reads
                ' below has already been placed. Each shape's bottom then meets that shape's top.
                For i = sortedShapes.Count - 2 To 0 Step -1
                    sortedShapes(i).LockAspectRatio = MsoTriState.msoFalse
                    sortedShapes(i).Top = sortedShapes(i + 1).Top - sortedShapes(i).Height
                Next i

            End If
        End If
    End Sub

    Public Sub Dock_Center()
        Dim selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

        If selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim mySR As ShapeRange = selection.ShapeRange

            Dim myShapeCount As Integer = mySR.Count

            If myShapeCount >= 2 Then

                ' The gap between packed shapes is zero, so the shapes end up touching.
                Dim myMargin As Single = 0

                '  1) Find out how wide the shapes are and how far apart they should be from each other:
                Dim myShapeArray As New List(Of Shape)
                Dim myWidthTotal As Single = 0
                Dim myLeftmost As Single = Single.MaxValue
                Dim myRightmost As Single = Single.MinValue
                ' This one pass gathers the summed width and the outer left and right edges of the
                ' whole selection.
                For Each myShape As Shape In mySR
                    myShapeArray.Add(myShape)
                    myWidthTotal = myWidthTotal + myShape.Width
                    If myShape.Left < myLeftmost Then myLeftmost = myShape.Left
                    If myShape.Left + myShape.Width > myRightmost Then myRightmost = myShape.Left + myShape.Width
                Next

                Dim myTotalWidth As Single = myWidthTotal + (myShapeCount - 1) * myMargin
                ' The packed row is centred in the old span. For example, A at Left 0 and B at
                ' Left 80, both 20 wide, give a span of 100 and a total of 40, so the row starts
                ' at 0 + (100 - 40) / 2 = 30. If the widths add up to more than the span, the
                ' start falls left of the old leftmost edge.
                Dim myCenterpoint As Single = myLeftmost + (myRightmost - myLeftmost - myTotalWidth) / 2

                Dim myPos As Single = myCenterpoint

                ' 3) Loop through the shapes:
                For Each myShape In myShapeArray.OrderBy(Function(s) s.Left)
                    myShape.Left = myPos
                    myPos = myPos + myShape.Width + myMargin
                Next
            End If
        End If
    End Sub

    Public Sub Dock_Middle()
        Dim selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

        If selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim mySR As ShapeRange = selection.ShapeRange

            Dim myShapeCount As Integer = mySR.Count

            If myShapeCount >= 2 Then

                Dim myMargin As Single = 0

                '  1) Find out how wide the shapes are and how far apart they should be from each other:
                Dim myShapeArray As New List(Of Shape)
                Dim myHeightTotal As Single = 0
                Dim myTopmost As Single = Single.MaxValue
                Dim myBottommost As Single = Single.MinValue
                For Each myShape As Shape In mySR
                    myShapeArray.Add(myShape)
                    myHeightTotal = myHeightTotal + myShape.Height
                    If myShape.Top < myTopmost Then myTopmost = myShape.Top
                    If myShape.Top + myShape.Height > myBottommost Then myBottommost = myShape.Top + myShape.Height
                Next

                Dim myTotalHeight As Single = myHeightTotal + (myShapeCount - 1) * myMargin
                ' This is the vertical form of the centring in Dock_Center. For example, tops at 0
                ' and 80 with heights of 20 put the column's top at 30.
                Dim myCenterpoint As Single = myTopmost + (myBottommost - myTopmost - myTotalHeight) / 2

                Dim myPos As Single = myCenterpoint

                ' 3) Loop through the shapes:
                For Each myShape In myShapeArray.OrderBy(Function(s) s.Top)
                    myShape.Top = myPos
                    myPos = myPos + myShape.Height + myMargin
                Next
            End If
        End If
    End Sub

    Public Sub DockSelected_Left()
        Dim oPPT As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
        Dim selSH As PowerPoint.ShapeRange

        If oPPT.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
            selSH = oPPT.ActiveWindow.Selection.ShapeRange
            If selSH.Count > 1 Then
                ' ShapeRange indexing starts at 1, so this takes the last item of the range as the
                ' anchor, which never moves.
                Dim lastSelected As Shape = selSH(selSH.Count)

                Dim left As Single
                left = lastSelected.Left + lastSelected.Width

                ' Every other shape gets the same Left, the anchor's right edge. They are not
                ' chained, so several shapes can end up stacked at the same X.
                For Each shp As Shape In selSH
                    If shp Is lastSelected Then Continue For
                    shp.LockAspectRatio = MsoTriState.msoFalse
                    shp.Left = left
                Next

            End If
        End If
    End Sub

    Public Sub DockSelected_Right()
        Dim oPPT As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
        Dim selSH As PowerPoint.ShapeRange

        If oPPT.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
            selSH = oPPT.ActiveWindow.Selection.ShapeRange
            If selSH.Count > 1 Then
                Dim lastSelected As Shape = selSH(selSH.Count)

                Dim left As Single
                left = lastSelected.Left

                For Each shp As Shape In selSH
                    If shp Is lastSelected Then Continue For
                    shp.LockAspectRatio = MsoTriState.msoFalse
                    ' Each shape's own width is subtracted, so its right edge lands on the
                    ' anchor's left edge.
                    shp.Left = left - shp.Width
                Next

            End If
        End If
    End Sub

    Public Sub DockSelected_Bottom()
        Dim oPPT As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
        Dim selSH As PowerPoint.ShapeRange

        If oPPT.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
            selSH = oPPT.ActiveWindow.Selection.ShapeRange
            If selSH.Count > 1 Then
                Dim lastSelected As Shape = selSH(selSH.Count)

                Dim top As Single
                top = lastSelected.Top

                For Each shp As Shape In selSH
                    If shp Is lastSelected Then Continue For
                    shp.LockAspectRatio = MsoTriState.msoFalse
                    ' Each shape's bottom edge is set onto the anchor's top edge, which places it
                    ' above the anchor.
                    shp.Top = top - shp.Height
                Next

            End If
        End If
    End Sub

    Public Sub DockSelected_Top()
        Dim oPPT As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
        Dim selSH As PowerPoint.ShapeRange

        If oPPT.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionShapes Then
            selSH = oPPT.ActiveWindow.Selection.ShapeRange
            If selSH.Count > 1 Then
                Dim lastSelected As Shape = selSH(selSH.Count)

                Dim top As Single
                top = lastSelected.Top + lastSelected.Height

                For Each shp As Shape In selSH
                    If shp Is lastSelected Then Continue For
                    shp.LockAspectRatio = MsoTriState.msoFalse
                    ' Each shape's top is set onto the anchor's bottom edge, which places it
                    ' directly below the anchor.
                    shp.Top = top
                Next

            End If
        End If
    End Sub

    Public Sub DockStretch_Left()
        Dim selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

        If selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim mSR As ShapeRange = selection.ShapeRange
            If mSR.Count > 1 Then

                ' The anchor's Left and Width are saved first, because the loop below also resizes
                ' the anchor and they are restored afterwards.
                Dim lastSelected As Shape = mSR(mSR.Count)
                Dim left = lastSelected.Left
                Dim width = lastSelected.Width

                Dim prev = left + width

                ' prev starts at the anchor's right edge and is lowered to the smallest Left among
                ' the other shapes. Index Count is skipped, since it is the anchor.
                For i As Integer = mSR.Count - 1 To 1 Step -1
                    Dim itLeft = mSR(i).Left
                    If itLeft < prev Then
                        prev = itLeft
                    End If
                Next

                ' Width is changed before Left, so the right edge (old Left + old Width) stays
                ' where it was. For example, prev 20 and a shape at Left 60 with Width 30 give
                ' Width 70 and Left 20, and the right edge stays at 90.
                For Each shape As Shape In mSR
                    shape.LockAspectRatio = MsoTriState.msoFalse
                    shape.Width += shape.Left - prev
                    shape.Left = prev
                Next

                ' The anchor was stretched by the loop too, so its saved geometry is written back.
                mSR(mSR.Count).Width = width
                mSR(mSR.Count).Left = left
            End If

        End If
    End Sub

    Public Sub DockStretch_Right()
        Dim selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

        If selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim mSR As ShapeRange = selection.ShapeRange
            If mSR.Count > 1 Then

                Dim lastSelected As Shape = mSR(mSR.Count)
                Dim left = lastSelected.Left
                Dim width = lastSelected.Width

                Dim prev = left + width

                For i As Integer = mSR.Count - 1 To 1 Step -1
                    Dim itLeft = mSR(i).Left
                    If itLeft > prev Then
                        prev = itLeft
                    End If
                Next

                ' Each shape keeps its Left, and its width is set so that its right edge lands on
                ' the anchor's left edge. For example, an anchor at Left 300 and a shape at Left
                ' 100 give Width 200.
                For Each shape As Shape In mSR
                    shape.LockAspectRatio = MsoTriState.msoFalse
                    shape.Width = left - shape.Left
                Next

                ' This undoes the loop's change to the anchor, which had set its own width to
                ' zero.
                mSR(mSR.Count).Width = width
                mSR(mSR.Count).Left = left
            End If

        End If
    End Sub

    Public Sub DockStretch_Top()
        Dim selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

        If selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim mSR As ShapeRange = selection.ShapeRange
            If mSR.Count > 1 Then

                Dim lastSelected As Shape = mSR(mSR.Count)
                Dim _top = lastSelected.Top
                Dim _height = lastSelected.Height

                ' prev is the anchor's bottom edge, which is the line that the other shapes' tops
                ' are moved to.
                Dim prev = _top + _height

                For Each shp As Shape In mSR
                    Dim shpTop = shp.Top
                    If shpTop < _top Then
                        _top = shpTop
                    End If

                Next

                For Each shp As Shape In mSR
                    shp.LockAspectRatio = MsoTriState.msoFalse
                    ' Height grows by as much as Top moves up, so the bottom edge stays fixed. For
                    ' example, prev 150 and a shape at Top 200 with Height 80 give Height 130 and
                    ' Top 150, and the bottom stays at 280.
                    shp.Height += shp.Top - prev
                    shp.Top = prev
                Next

                mSR(mSR.Count).Height = _height
                ' prev minus the saved height gives back the anchor's original top, because _top
                ' may have been lowered by the first loop.
                mSR(mSR.Count).Top = prev - _height
            End If

        End If
    End Sub

    Public Sub DockStretch_Bottom()
        Dim selection = Globals.ThisAddIn.Application.ActiveWindow.Selection

        If selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim mSR As ShapeRange = selection.ShapeRange
            If mSR.Count > 1 Then

                Dim lastSelected As Shape = mSR(mSR.Count)
                Dim _top = lastSelected.Top
                Dim _height = lastSelected.Height

                Dim prev = _top + _height

                ' _top becomes the greatest Top in the selection, anchor included.
                For Each shp As Shape In mSR
                    Dim shpTop = shp.Top
                    If shpTop > _top Then
                        _top = shpTop
                    End If

                Next

                For Each shp As Shape In mSR
                    shp.LockAspectRatio = MsoTriState.msoFalse
                    ' Tops stay in place, and each bottom edge is moved to that greatest Top. For
                    ' example, shapes at Top 50 and an anchor at Top 200 give the first shape
                    ' Height 150.
                    shp.Height = _top - shp.Top
                Next

                mSR(mSR.Count).Height = _height
                ' The anchor is restored from its saved height and from prev, its original bottom
                ' edge. It cannot use _top, because the loop may have raised that value.
                mSR(mSR.Count).Top = prev - _height
            End If

        End If
    End Sub

End Module
