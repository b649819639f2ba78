' Applies fill and outline changes to the current selection in the active PowerPoint window,
' through the PowerPoint interop object model. Each public formatting method reads the selection
' and acts only when it is a shape or text selection, then walks its shape range. A table shape is
' handled cell by cell, touching only selected cells with a text frame, while any other shape is
' changed directly. FillColor needs SetRGBColor to have stored a three-element array first, and
' CleanupResources clears that array. FillColor and NoFill report a wrong selection or an
' exception in a message box, while Fill_GradientBlue and No_Outline do neither.
Imports System.Windows.Forms
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Public Class ColorFill
    ''' <summary>
    ''' Red, green and blue parts, read by FillColor at indexes 0, 1 and 2. It is Nothing until
    ''' SetRGBColor runs and again after CleanupResources.
    ''' </summary>
    Private RGBColor As Integer()
    Private ReadOnly pptApp As PowerPoint.Application

    Public Sub New(app As PowerPoint.Application)
        pptApp = app
    End Sub

    ''' <summary>
    ''' Write-only, so callers can store the color but never read it back. The array is kept as
    ''' given, with no length check.
    ''' </summary>
    Public WriteOnly Property SetRGBColor As Integer()
        Set(value As Integer())
            RGBColor = value
        End Set
    End Property

    ''' <summary>
    ''' Gives every targeted cell or shape a visible solid fill in the stored color.
    ''' </summary>
    Public Sub FillColor()
        Try
            Dim pptSel = pptApp.ActiveWindow.Selection
            ' RGB packs the parts into one integer with red in the lowest byte, so (255, 0, 0)
            ' gives 255 and (0, 0, 255) gives 16711680. If RGBColor is Nothing or has fewer than
            ' three elements, this line throws and the Catch below shows the error.
            Dim rgbColorValue As Integer = RGB(RGBColor(0), RGBColor(1), RGBColor(2))

            ' A text selection, such as a cursor inside a text box or table cell, still exposes
            ' the containing shape through ShapeRange, so both selection types share one loop.
            If pptSel.Type = PpSelectionType.ppSelectionShapes OrElse
               pptSel.Type = PpSelectionType.ppSelectionText Then

                For Each shape As Microsoft.Office.Interop.PowerPoint.Shape In pptSel.ShapeRange

                    If shape.HasTable Then
                        ' shape is a Table
                        Dim tab As Microsoft.Office.Interop.PowerPoint.Table = shape.Table
                        ' Table rows and columns are 1-based, so both loops run from 1 to Count
                        ' inclusive.
                        For i As Integer = 1 To tab.Rows.Count

                            For j As Integer = 1 To tab.Columns.Count
                                ' Use one cell in table for fill setting
                                Dim cell As Microsoft.Office.Interop.PowerPoint.Cell = tab.Cell(i, j)

                                ' Only format if cell.Shape HasTextFrame
                                If cell.Shape.HasTextFrame Then
                                    ' Only format if the cell is selected 
                                    If cell.Selected Then
                                        ' Apply method to that cell
                                        If cell.Shape.Fill.Type = MsoFillType.msoFillGradient Then
                                            ' A gradient fill gets its back color set to the
                                            ' chosen value and is then converted to solid. Other
                                            ' fill types go straight to the fore color below.
                                            cell.Shape.Fill.BackColor.RGB = rgbColorValue
                                            cell.Shape.Fill.Solid()
                                        End If
                                        cell.Shape.Fill.ForeColor.RGB = rgbColorValue
                                        ' Making the fill visible after coloring it means a cell
                                        ' that previously had no fill also shows the new color.
                                        cell.Shape.Fill.Visible = MsoTriState.msoTrue
                                    End If
                                End If
                            Next
                        Next
                    Else
                        ' shape is not a table
                        If shape.Fill.Type = MsoFillType.msoFillGradient Then
                            ' Same gradient handling as the table-cell branch, applied to the
                            ' whole shape.
                            shape.Fill.BackColor.RGB = rgbColorValue
                            shape.Fill.Solid()
                        End If
                        shape.Fill.ForeColor.RGB = rgbColorValue
                        shape.Fill.Visible = MsoTriState.msoTrue
                    End If

                Next

            Else
                ' Any other selection type, such as nothing or whole slides, ends up here and
                ' nothing is changed.
                MessageBox.Show("Please select shapes/tables/textboxes to change the fill color.",
                                "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch excp As Exception
            ' excp.ToString includes the exception type and stack trace, not just the message.
            MessageBox.Show("Error Encountered: " & excp.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Hides fills instead of recoloring them, with the same selection and cell filtering as
    ''' FillColor. FillColor sets Visible back to true when it recolors.
    ''' </summary>
    Public Sub NoFill()
        Try
            Dim pptSel = pptApp.ActiveWindow.Selection

            If pptSel.Type = PpSelectionType.ppSelectionShapes OrElse
               pptSel.Type = PpSelectionType.ppSelectionText Then

                For Each shape As Microsoft.Office.Interop.PowerPoint.Shape In pptSel.ShapeRange

                    If shape.HasTable Then
                        ' shape is a Table
                        Dim tab As Microsoft.Office.Interop.PowerPoint.Table = shape.Table
                        For i As Integer = 1 To tab.Rows.Count

                            For j As Integer = 1 To tab.Columns.Count
                                ' Use one cell in table for fill setting
                                Dim cell As Microsoft.Office.Interop.PowerPoint.Cell = tab.Cell(i, j)

                                ' Only format if cell.Shape HasTextFrame
                                If cell.Shape.HasTextFrame Then
                                    ' Only format if the cell is selected 
                                    If cell.Selected Then
                                        ' Only visibility changes, so the cell's fill colors stay
                                        ' as they were.
                                        cell.Shape.Fill.Visible = MsoTriState.msoFalse
                                    End If
                                End If
                            Next
                        Next
                    Else
                        ' shape is not a table
                        shape.Fill.Visible = MsoTriState.msoFalse
                    End If

                Next

            Else
                MessageBox.Show("Please select shapes/tables/textboxes to change the fill color.",
                                "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch excp As Exception
            MessageBox.Show("Error Encountered: " & excp.ToString, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Applies a fixed vertical two-color blue gradient. With no Try block, interop errors reach
    ''' the caller, and a wrong selection type silently does nothing.
    ''' </summary>
    Public Sub Fill_GradientBlue()
        Dim pptSel = pptApp.ActiveWindow.Selection
        Dim rgbColorValue As Integer = RGB(0, 55, 255)
        Dim rgbLightBlue = RGB(0, 158, 255)

        If pptSel.Type = PpSelectionType.ppSelectionShapes OrElse
               pptSel.Type = PpSelectionType.ppSelectionText Then

            For Each shape As Microsoft.Office.Interop.PowerPoint.Shape In pptSel.ShapeRange

                If shape.HasTable Then
                    ' shape is a Table
                    Dim tab As Microsoft.Office.Interop.PowerPoint.Table = shape.Table
                    For i As Integer = 1 To tab.Rows.Count

                        For j As Integer = 1 To tab.Columns.Count
                            ' Use one cell in table for fill setting
                            Dim cell As Microsoft.Office.Interop.PowerPoint.Cell = tab.Cell(i, j)

                            ' Only format if cell.Shape HasTextFrame
                            If cell.Shape.HasTextFrame Then
                                ' Only format if the cell is selected 
                                If cell.Selected Then
                                    With cell.Shape.Fill
                                        ' TwoColorGradient runs first because it sets up the two
                                        ' gradient stops that are then colored. Stop 1 gets (0,
                                        ' 55, 255) and stop 2 gets the lighter (0, 158, 255).
                                        .TwoColorGradient(MsoGradientStyle.msoGradientVertical, 1)
                                        .GradientStops(1).Color.RGB = rgbColorValue
                                        .GradientStops(2).Color.RGB = rgbLightBlue
                                    End With
                                End If
                            End If
                        Next
                    Next
                Else
                    ' shape is not a table
                    With shape.Fill
                        ' The plain-shape branch forces the fill visible before building the
                        ' gradient. The table-cell branch above does not set Visible.
                        .Visible = MsoTriState.msoTrue
                        .TwoColorGradient(MsoGradientStyle.msoGradientVertical, 1)
                        .GradientStops(1).Color.RGB = rgbColorValue
                        .GradientStops(2).Color.RGB = rgbLightBlue
                    End With
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes cell borders from selected table cells and outlines from other shapes. There is no
    ''' error handling and no message for an unsupported selection.
    ''' </summary>
    Public Sub No_Outline()
        Dim pptSel As PowerPoint.Selection

        pptSel = pptApp.ActiveWindow.Selection

        ' Or evaluates both comparisons, unlike the OrElse used in the other methods. The result
        ' is the same here.
        If (pptSel.Type = PpSelectionType.ppSelectionShapes) Or (pptSel.Type = PpSelectionType.ppSelectionText) Then

            For Each shape As Microsoft.Office.Interop.PowerPoint.Shape In pptSel.ShapeRange

                If shape.HasTable Then
                    ' shape is a Table
                    Dim tab As Microsoft.Office.Interop.PowerPoint.Table = shape.Table
                    For i As Integer = 1 To tab.Rows.Count

                        For j As Integer = 1 To tab.Columns.Count
                            ' Use one cell in table for border setting
                            Dim cell As Microsoft.Office.Interop.PowerPoint.Cell = tab.Cell(i, j)

                            ' Only format if cell.Shape HasTextFrame
                            If (cell.Shape.HasTextFrame) And (cell.Selected) Then
                                ' Only the top, bottom, left and right borders are hidden;
                                ' diagonal border types are left as they were.
                                With cell
                                    ' Apply borders method to that cell
                                    .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = MsoTriState.msoFalse
                                    .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = MsoTriState.msoFalse
                                    .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = MsoTriState.msoFalse
                                    .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = MsoTriState.msoFalse
                                End With
                            End If
                        Next
                    Next
                Else
                    ' shape is not a table
                    shape.Line.Visible = MsoTriState.msoFalse

                    ' Shapes without lines tend to get a thin line border
                    ' Hack is to reset the left, top, width, height here
                    Dim w As Single = shape.Width
                    Dim h As Single = shape.Height
                    Dim l As Single = shape.Left
                    Dim t As Single = shape.Top
                    ' All four values are captured before any is written back, so each assignment
                    ' restores the position or size read beforehand rather than one already
                    ' changed.
                    With shape
                        .Left = l
                        .Top = t
                        .Width = w
                        .Height = h
                    End With
                End If
            Next
        Else
        End If
    End Sub

    ''' <summary>
    ''' Only the stored color is released; pptApp is kept. Calling FillColor afterwards fails into
    ''' its Catch until SetRGBColor is called again.
    ''' </summary>
    Public Sub CleanupResources()
        RGBColor = Nothing
    End Sub
End Class
