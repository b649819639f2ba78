' Lets the user choose, in a draggable WPF window, which properties other shapes must share with
' the first shape of the current PowerPoint selection, and then selects every matching shape on
' the active slide. Select_Click puts the reference shape first and compares each other shape
' against it directly, while Button_Click runs SelectSimilarShapes, which reads the reference
' values once and tests every shape against them, the reference included. Each checkbox that
' exists and is ticked adds one condition, so with nothing ticked every shape on the slide is
' selected. Matches are gathered by name into a ShapeRange and selected.
Imports System.Windows
Imports System.Windows.Controls
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core

Public Class SelectShape

    Private Sub Select_Click(sender As Object, e As RoutedEventArgs) Handles [Select].Click
        Dim PPTApp As PowerPoint.Application
        PPTApp = New PowerPoint.Application()
        ' The selection is read from the active PowerPoint window, so that window has to exist.
        Dim currentSelection As PowerPoint.Selection = PPTApp.ActiveWindow.Selection

        ' Get the selected shape
        Dim selectedShape As PowerPoint.Shape = Nothing
        Dim addShapes As New List(Of PowerPoint.Shape)

        If currentSelection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            ' Only the first shape of a multi-shape selection becomes the reference; ShapeRange is
            ' indexed from 1.
            selectedShape = currentSelection.ShapeRange(1)
        End If

        If selectedShape IsNot Nothing Then
            addShapes.Add(selectedShape)
            ' The reference is already in the list at position 0, so the identity check below
            ' keeps it from being added twice.
            For Each shape In PPTApp.ActiveWindow.View.Slide.Shapes
                If shape Is selectedShape Then
                    Continue For
                End If
                Dim [select] As Boolean = True
                If ShapeWV IsNot Nothing Then
                    If ShapeWV.IsChecked Then
                        ' Both the general shape type and the AutoShape kind must match, so a
                        ' rectangle and a rounded rectangle differ here.
                        [select] = [select] AndAlso (shape.Type = selectedShape.Type) AndAlso (shape.AutoShapeType = selectedShape.AutoShapeType)
                    End If
                End If
                If FillColorWV IsNot Nothing Then
                    If FillColorWV.IsChecked Then
                        ' Colours are compared as packed RGB values, so two shades that look the
                        ' same but differ by one unit do not match.
                        [select] = [select] AndAlso (shape.Fill.ForeColor.RGB = selectedShape.Fill.ForeColor.RGB)
                    End If
                End If
                If FontStyleWV IsNot Nothing Then
                    If FontStyleWV.IsChecked Then
                        ' A shape without a text frame cannot match on font, so it is excluded
                        ' whenever Font Style is ticked, as is every shape when the reference has
                        ' no text frame.
                        If shape.HasTextFrame AndAlso selectedShape.HasTextFrame Then
                            [select] = [select] AndAlso (shape.TextFrame.TextRange.Font.Name = selectedShape.TextFrame.TextRange.Font.Name)
                        Else
                            [select] = False
                        End If
                    End If
                End If
                If LineColorWV IsNot Nothing Then
                    If LineColorWV.IsChecked Then
                        [select] = [select] AndAlso (shape.Line.ForeColor.RGB = selectedShape.Line.ForeColor.RGB)
                    End If
                End If

                If HeightWV IsNot Nothing Then
                    If HeightWV.IsChecked Then
                        ' Sizes are compared exactly as Single values, so a height of 100 does not
                        ' match 100.01.
                        [select] = [select] AndAlso (shape.Height = selectedShape.Height)
                    End If
                End If
                If WidthWV IsNot Nothing Then
                    If WidthWV.IsChecked Then
                        [select] = [select] AndAlso (shape.Width = selectedShape.Width)
                    End If
                End If

                If [select] Then
                    addShapes.Add(shape)
                End If
            Next
        End If
        If addShapes.Count > 0 Then
            ' Range looks shapes up by name, and Select replaces the current PowerPoint selection
            ' with the result.
            Dim shr As PowerPoint.ShapeRange = PPTApp.ActiveWindow.View.Slide.Shapes.Range(addShapes.Select(Function(s) s.Name).ToArray())
            shr.Select()
        End If
        ' The reference is always added when it exists, so the window stays open only when nothing
        ' usable was selected.
        If addShapes.Count > 0 Then
            Me.Close()
        End If
    End Sub

    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        SelectSimilarShapes()
        ' The window closes even when SelectSimilarShapes returned early and selected nothing.
        Me.Close()
    End Sub

    Private Sub Grid_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' Dragging starts only while the left button is held, so the borderless grid can be used
        ' to move the window.
        If e.LeftButton = Input.MouseButtonState.Pressed Then DragMove()
    End Sub

    Sub SelectSimilarShapes()
        Dim PPTApp As PowerPoint.Application
        PPTApp = New PowerPoint.Application()
        Dim currentSelection As PowerPoint.Selection = PPTApp.ActiveWindow.Selection
        ' Get the selected shape
        Dim selectedShape As PowerPoint.Shape = Nothing
        Dim addShapes As New List(Of String)

        If currentSelection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then
            selectedShape = currentSelection.ShapeRange(1)
        End If

        If selectedShape Is Nothing Then
            ' Without a shape selection there is no reference, and the slide selection is left as
            ' it was.
            Return
        End If

        ' Reference values are captured once before the loop, so later checks do not query the
        ' reference shape again.
        Dim shapeType As MsoAutoShapeType = selectedShape.AutoShapeType
        Dim fillColor As Long = selectedShape.Fill.ForeColor.RGB
        Dim lineColor As Long = selectedShape.Line.ForeColor.RGB
        ' A reference without a text frame yields an empty font name, which any text shape with a
        ' named font then fails to match.
        Dim fontName As String = If(selectedShape.HasTextFrame, selectedShape.TextFrame.TextRange.Font.Name, "")
        Dim height As Single = selectedShape.Height
        Dim width As Single = selectedShape.Width

        For Each shape In PPTApp.ActiveWindow.View.Slide.Shapes
            Dim [select] As Boolean = True
            If ShapeWV IsNot Nothing Then
                If ShapeWV.IsChecked = True Then
                    ' Unlike Select_Click, only the AutoShape kind is compared here, not the
                    ' general shape type.
                    If shape.AutoShapeType <> shapeType Then
                        [select] = False
                    End If
                End If
            End If
            If FillColorWV IsNot Nothing Then
                If FillColorWV.IsChecked = True Then
                    If shape.Fill.ForeColor.RGB <> fillColor Then
                        [select] = False
                    End If
                End If
            End If
            If LineColorWV IsNot Nothing Then
                If LineColorWV.IsChecked = True Then
                    If shape.Line.ForeColor.RGB <> lineColor Then
                        [select] = False
                    End If
                End If
            End If
            ' Shapes without a text frame pass the font test, whereas Select_Click drops them. If
            ' the checkbox is missing, ?. yields Nothing, which is not True, so no font test runs.
            If FontStyleWV?.IsChecked = True AndAlso shape.HasTextFrame AndAlso shape.TextFrame.TextRange.Font.Name <> fontName Then
                [select] = False
            End If
            If HeightWV IsNot Nothing Then
                If HeightWV.IsChecked = True Then
                    If shape.Height <> height Then
                        [select] = False
                    End If
                End If
            End If
            If WidthWV IsNot Nothing Then
                If WidthWV.IsChecked = True Then
                    If shape.Width <> width Then
                        [select] = False
                    End If
                End If
            End If
            If [select] Then
                ' The reference matches its own captured values, so it is normally selected along
                ' with the others.
                addShapes.Add(shape.Name)
            End If
        Next

        If addShapes.Count > 0 Then
            Dim shr As PowerPoint.ShapeRange = PPTApp.ActiveWindow.View.Slide.Shapes.Range(addShapes.ToArray())
            shr.Select()
        End If
    End Sub

End Class
