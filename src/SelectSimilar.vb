Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Each routine tests every shape on the current slide against the first selected shape and
''' replaces the selection with the matches. The reference shape passes its own test, so it normally
''' stays selected.
''' </summary>
Module SelectSimilar

    Public Sub Similar_Shape()
        ' selects similar shapes in a slide
        Dim pptApp = New PowerPoint.Application()
        Dim pptSel As PowerPoint.Selection = pptApp.ActiveWindow.Selection
        ' Stays Nothing unless shapes are selected, in which case the list stays empty and the
        ' selection is not touched.
        Dim firstShape As PowerPoint.Shape = Nothing
        Dim shapeList As New List(Of String)

        ' check to see if a shape is selected
        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then firstShape = pptSel.ShapeRange(1)

        ' go through all shapes and if the shape type and AutoShape type are identical
        ' add the shape name to a list
        If firstShape IsNot Nothing Then
            Dim shapeInitialRGBColor As Long = firstShape.Line.ForeColor.RGB

            For Each pptShape In pptApp.ActiveWindow.View.Slide.Shapes
                ' Type alone is not enough, because autoshapes of different kinds share the same
                ' Type, so AutoShapeType must match as well.
                If pptShape.Type = firstShape.Type Then
                    If pptShape.AutoShapeType = firstShape.AutoShapeType Then
                        shapeList.Add(pptShape.Name)
                    End If
                End If
            Next
        End If

        ' The selection changes only when at least one shape matched.
        If shapeList.Count > 0 Then
            ' Matches are collected by name and turned back into a ShapeRange, since Shapes.Range
            ' takes an array of names.
            Dim shapesToSelect() As String = shapeList.ToArray
            Dim selectRange As PowerPoint.ShapeRange = pptApp.ActiveWindow.View.Slide.Shapes.Range(shapesToSelect)
            selectRange.Select()
        End If
        Return
    End Sub

    Public Sub Similar_FillColor()
        ' selects similar shapes in a slide
        Dim pptApp = New PowerPoint.Application()
        Dim pptSel As PowerPoint.Selection = pptApp.ActiveWindow.Selection
        Dim firstShape As PowerPoint.Shape = Nothing
        Dim shapeList As New List(Of String)

        ' check to see if a shape is selected
        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then firstShape = pptSel.ShapeRange(1)

        ' go through all shapes and if the Fill color is identical
        ' add the shape name to a list
        If firstShape IsNot Nothing Then
            Dim shapeInitialRGBColor As Long = firstShape.Fill.ForeColor.RGB

            For Each pptShape In pptApp.ActiveWindow.View.Slide.Shapes
                ' Only the packed RGB value of the fore colour is compared, so fill type and
                ' transparency play no part.
                If pptShape.Fill.ForeColor.RGB = shapeInitialRGBColor Then
                    shapeList.Add(pptShape.Name)
                End If
            Next
        End If

        If shapeList.Count > 0 Then
            Dim shapesToSelect() As String = shapeList.ToArray
            Dim selectRange As PowerPoint.ShapeRange = pptApp.ActiveWindow.View.Slide.Shapes.Range(shapesToSelect)
            selectRange.Select()
        End If
        Return
    End Sub

    Public Sub Similar_LineColor()
        ' selects similar shapes in a slide
        Dim pptApp = New PowerPoint.Application()
        Dim pptSel As PowerPoint.Selection = pptApp.ActiveWindow.Selection
        Dim firstShape As PowerPoint.Shape = Nothing
        Dim shapeList As New List(Of String)

        ' check to see if a shape is selected
        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then firstShape = pptSel.ShapeRange(1)

        ' go through all shapes and if the Line color is identical
        ' add the shape name to a list
        If firstShape IsNot Nothing Then
            Dim shapeInitialRGBColor As Long = firstShape.Line.ForeColor.RGB

            For Each pptShape In pptApp.ActiveWindow.View.Slide.Shapes
                ' Only the packed RGB value of the line colour is compared, so line weight and
                ' dash style play no part.
                If pptShape.Line.ForeColor.RGB = shapeInitialRGBColor Then
                    shapeList.Add(pptShape.Name)
                End If
            Next
        End If

        If shapeList.Count > 0 Then
            Dim shapesToSelect() As String = shapeList.ToArray
            Dim selectRange As PowerPoint.ShapeRange = pptApp.ActiveWindow.View.Slide.Shapes.Range(shapesToSelect)
            selectRange.Select()
        End If
        Return
    End Sub

    Public Sub Similar_FontStyle()
        ' selects similar shapes in a slide
        Dim pptApp = New PowerPoint.Application()
        Dim pptSel As PowerPoint.Selection = pptApp.ActiveWindow.Selection
        Dim firstShape As PowerPoint.Shape = Nothing
        Dim shapeList As New List(Of String)

        ' check to see if a shape is selected
        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then firstShape = pptSel.ShapeRange(1)

        ' go through all shapes and if the shape has the same font as the
        ' firstShape, then add the shape name to a list
        If firstShape IsNot Nothing AndAlso firstShape.HasTextFrame Then
            ' get the  font name associated with the shape
            Dim shapeFontName As String = firstShape.TextFrame.TextRange.Font.Name

            For Each pptShape In pptApp.ActiveWindow.View.Slide.Shapes
                ' Shapes without a text frame are skipped instead of having their font read.
                If pptShape.HasTextFrame Then
                    ' The font name is read from the whole text range, so a shape with mixed fonts
                    ' is compared by that single value.
                    If pptShape.TextFrame.TextRange.Font.Name = shapeFontName Then
                        shapeList.Add(pptShape.Name)
                    End If
                End If
            Next
        End If

        If shapeList.Count > 0 Then
            Dim shapesToSelect() As String = shapeList.ToArray
            Dim selectRange As PowerPoint.ShapeRange = pptApp.ActiveWindow.View.Slide.Shapes.Range(shapesToSelect)
            selectRange.Select()
        End If
        Return
    End Sub

    Public Sub Similar_Height()
        ' selects similar shapes in a slide
        Dim pptApp = New PowerPoint.Application()
        Dim pptSel As PowerPoint.Selection = pptApp.ActiveWindow.Selection
        Dim refShape As PowerPoint.Shape = Nothing
        Dim shapeList As New List(Of String)

        ' check to see if a shape is selected
        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then refShape = pptSel.ShapeRange(1)

        ' go through all shapes and if the shape has identical height add the
        ' shape name to a list
        If refShape IsNot Nothing Then
            ' get the height associated with the shape
            Dim shapeHeight As Single = refShape.Height

            For Each pptShape In pptApp.ActiveWindow.View.Slide.Shapes
                ' Heights are compared as exact Single values in points, so a shape that differs
                ' by a fraction of a point is not matched.
                If pptShape.Height = shapeHeight Then
                    shapeList.Add(pptShape.Name)
                End If
            Next
        End If

        If shapeList.Count > 0 Then
            Dim shapesToSelect() As String = shapeList.ToArray
            Dim selectRange As PowerPoint.ShapeRange = pptApp.ActiveWindow.View.Slide.Shapes.Range(shapesToSelect)
            selectRange.Select()
        End If
        Return
    End Sub

    Public Sub Similar_Width()
        ' selects similar shapes in a slide
        Dim pptApp = New PowerPoint.Application()
        Dim pptSel As PowerPoint.Selection = pptApp.ActiveWindow.Selection
        Dim refShape As PowerPoint.Shape = Nothing
        Dim shapeList As New List(Of String)

        ' check to see if a shape is selected
        If pptSel.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then refShape = pptSel.ShapeRange(1)

        ' go through all shapes and if the shape has identical width add the
        ' shape name to a list
        If refShape IsNot Nothing Then
            ' get the width associated with the shape
            Dim shapeWidth As Single = refShape.Width

            For Each pptShape In pptApp.ActiveWindow.View.Slide.Shapes
                ' Widths are compared as exact Single values in points, so a shape that differs by
                ' a fraction of a point is not matched.
                If pptShape.Width = shapeWidth Then
                    shapeList.Add(pptShape.Name)
                End If
            Next
        End If

        If shapeList.Count > 0 Then
            Dim shapesToSelect() As String = shapeList.ToArray
            Dim selectRange As PowerPoint.ShapeRange = pptApp.ActiveWindow.View.Slide.Shapes.Range(shapesToSelect)
            selectRange.Select()
        End If
        Return
    End Sub

End Module
