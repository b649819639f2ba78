Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Linq
Imports System.Collections.Generic
Imports System.IO
Imports A = System.Windows
Imports B = System.Drawing
Imports C = System.Windows.Forms
Imports D = System.Xml
Imports H = System.IO
Imports L = System.Net.Mail
Imports M = System.Windows
Imports O = System.Net
Imports Q = System.Text
Imports R = System.Data.SqlClient
Imports S = System.ComponentModel
Imports T = System.Configuration
Imports U = System.Xml.Linq
Imports W = Microsoft.Office.Interop
Imports X = Microsoft.Office.Core
Imports Y = System.Windows.Forms.Form
Imports Excel = Microsoft.Office.Interop.Excel
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports System.Drawing
Imports System.Windows.Forms.Integration
Partial Public Class ChartGuestimator
    Inherits Window

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub BtnSelectPlotArea_Click(sender As Object, e As RoutedEventArgs) Handles BtnSelectPlotArea.Click
        ' Get PowerPoint application
        Dim pptApp As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSlide As Object = pptApp.ActiveWindow.View.Slide
        ' Each click recreates the box at this fixed size and position, so any resizing of the
        ' previous box is discarded.
        Dim plotWidth As Single = 400 ' Ensure consistent plot width
        Dim plotHeight As Single = 300 ' Ensure consistent plot height
        Dim plotLeft As Single = 100
        Dim plotTop As Single = 100

        ' Remove the existing plot area if it exists
        For Each shape As Object In pptSlide.Shapes
            ' Any earlier box is removed so that only one shape is named PlotAreaBox for the name
            ' lookup in BtnGenerateData_Click.
            If shape.Name = "PlotAreaBox" Then
                shape.Delete()
            End If
        Next

        ' Create a rectangle shape for the plot area
        Dim plotAreaBox As Object = pptSlide.Shapes.AddShape(X.MsoAutoShapeType.msoShapeRectangle, plotLeft, plotTop, plotWidth, plotHeight)

        ' Set properties of the plot area box
        plotAreaBox.Name = "PlotAreaBox"
        With plotAreaBox
            .Line.Visible = X.MsoTriState.msoTrue
            .Line.ForeColor.RGB = RGB(255, 0, 0) ' Set red color
            .Line.Weight = 2
            .Line.DashStyle = X.MsoLineDashStyle.msoLineSolid
            .Fill.Visible = X.MsoTriState.msoFalse
        End With
    End Sub

    Private Sub BtnGenerateData_Click(sender As Object, e As RoutedEventArgs) Handles BtnGenerateData.Click
        ' Get PowerPoint application
        Dim pptApp As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSlide As Object = pptApp.ActiveWindow.View.Slide
        ' The loader is only shown on the Excel path, where writing cells one at a time can take a
        ' while.
        Dim loader As New CCloading1 With {.LoadingMessage = "Generating..."}

        ' Check if plot area is defined
        Dim plotAreaBox As Object = Nothing
        Try
            ' Looking up a missing name throws, so the error is caught and treated as "no plot
            ' area". The lookup depends on the name given in BtnSelectPlotArea_Click.
            plotAreaBox = pptSlide.Shapes("PlotAreaBox")
        Catch ex As Exception
            plotAreaBox = Nothing
        End Try
        If plotAreaBox Is Nothing Then
            MessageBox.Show("Please define a plot area first.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Return
        End If

        ' Get the axis values from the textboxes
        Dim xMin, xMax, yMin, yMax As Double
        ' Double.TryParse fails on empty or non-numeric text and follows the current culture's
        ' decimal separator.
        If Not (Double.TryParse(txtXMin.Text, xMin) AndAlso Double.TryParse(txtXMax.Text, xMax) AndAlso Double.TryParse(txtYMin.Text, yMin) AndAlso Double.TryParse(txtYMax.Text, yMax)) Then
            MessageBox.Show("Please enter a number in each axis box.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Return
        End If

        ' List to hold points
        Dim pointList As New List(Of Tuple(Of Double?, Double?, Double?))()

        ' Get the selected chart type
        Dim chartType As String = If(LineChartRadio.IsChecked, "Line", If(BubbleChartRadio.IsChecked, "Bubble", "StackedBar"))

        ' Get selected shapes in PowerPoint; with nothing or only slides selected there is no shape
        ' range to read.
        Dim pptSelection As PowerPoint.ShapeRange = If(pptApp.ActiveWindow.Selection.Type < PowerPoint.PpSelectionType.ppSelectionShapes, Nothing, pptApp.ActiveWindow.Selection.ShapeRange)

        If pptSelection Is Nothing OrElse pptSelection.Count = 0 Then
            MessageBox.Show("Please select one or more shapes.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Return
        End If

        If chartType = "Line" Then
            ' Line Chart Logic
            For Each shape As Object In pptSelection
                If shape.Type = X.MsoShapeType.msoFreeform Then
                    For i As Object = 1 To shape.Nodes.Count
                        Dim node As Object = shape.Nodes(i)
                        ' Only the first row of the node's point array is read: column 1 holds x
                        ' and column 2 holds y, both in slide points.
                        Dim points As Object = node.Points
                        ' The fraction runs from 0 at the box's left edge to 1 at its right edge.
                        ' With the default box (left 100, width 400), a node at x = 300 gives 0.5,
                        ' which maps to 50 on a 0 to 100 axis. Nodes outside the box give values
                        ' outside the axis range.
                        Dim xPoint As Object = (points(1, 1) - plotAreaBox.Left) / plotAreaBox.Width
                        Dim yPoint As Object = (points(1, 2) - plotAreaBox.Top) / plotAreaBox.Height

                        ' Add relative positioned points based on user input with rounding
                        Dim scaledX = xMin + xPoint * (xMax - xMin)
                        ' Slide coordinates grow downward, so Y is flipped: a node a quarter of
                        ' the way down the box maps to yMax - 0.25 * (yMax - yMin), which is 75
                        ' with the default 0 to 100 axis.
                        Dim scaledY = yMax - yPoint * (yMax - yMin)
                        pointList.Add(New Tuple(Of Double?, Double?, Double?)(Math.Round(scaledX, 2), Math.Round(scaledY, 2), Nothing))
                    Next
                End If
            Next
        ElseIf chartType = "Bubble" Then
            ' Bubble Chart Logic
            For Each shape As Object In pptSelection
                If shape.Type = X.MsoShapeType.msoAutoShape Then
                    If shape.AutoShapeType = X.MsoAutoShapeType.msoShapeOval Then
                        ' Calculate the position of the bubble based on the shape's left, top, and size
                        Dim centerX = shape.Left + shape.Width / 2
                        Dim centerY = shape.Top + shape.Height / 2
                        ' Half the shape's width is used as the radius and is never scaled, so
                        ' Size is in slide points rather than axis units.
                        Dim radius = shape.Width / 2

                        ' Calculate the relative position within the plot area
                        Dim xPoint = (centerX - plotAreaBox.Left) / plotAreaBox.Width
                        Dim yPoint = (centerY - plotAreaBox.Top) / plotAreaBox.Height

                        ' Add relative positioned points based on user input with rounding
                        Dim scaledX = xMin + xPoint * (xMax - xMin)
                        Dim scaledY = yMax - yPoint * (yMax - yMin)

                        pointList.Add(New Tuple(Of Double?, Double?, Double?)(Math.Round(scaledX, 2), Math.Round(scaledY, 2), Math.Round(radius, 2)))
                    Else
                        ' A single non-oval selection aborts the whole run, with no table or
                        ' workbook produced and the window left open.
                        MessageBox.Show("Please select a circle (oval) shape for Bubble Chart.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                        Return
                    End If
                Else
                    MessageBox.Show("Please select AutoShape(s) for Bubble Chart.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                    Return
                End If
            Next
        ElseIf chartType = "StackedBar" Then
            ' Stacked Bar Chart Logic
            Dim lastY As Double? = Nothing ' Use Nullable(Of Double)

            For Each shape As Object In pptSelection
                ' Each shape is its own bar, so its first node starts a new run.
                lastY = Nothing
                If shape.Type = X.MsoShapeType.msoFreeform Then
                    For i As Object = 1 To shape.Nodes.Count
                        Dim node As Object = shape.Nodes(i)
                        Dim points As Object = node.Points
                        Dim xPoint As Object = (points(1, 1) - plotAreaBox.Left) / plotAreaBox.Width
                        Dim yPoint As Object = (points(1, 2) - plotAreaBox.Top) / plotAreaBox.Height

                        ' Add relative positioned points based on user input
                        Dim scaledX = xMin + xPoint * (xMax - xMin)
                        Dim scaledY = yMax - yPoint * (yMax - yMin)

                        ' Stacked chart adjustments: Calculate the delta (difference) between points and generate point for the bar
                        If scaledX < xMin OrElse scaledX > xMax OrElse scaledY < yMin OrElse scaledY > yMax Then
                            lastY = Nothing
                            pointList.Add(New Tuple(Of Double?, Double?, Double?)(Nothing, Nothing, Nothing)) ' Add a null tuple for out-of-bounds points
                        Else
                            ' The first in-range node of a run keeps its absolute Y. Each later
                            ' node stores the difference from the previous node, so nodes at 20
                            ' then 35 give rows of 20 and 15.
                            If Not lastY.HasValue Then
                                ' This is the first point (start of the bar)
                                lastY = scaledY
                                ' Add the first point of the bar (base)
                                pointList.Add(New Tuple(Of Double?, Double?, Double?)(Math.Round(scaledX, 2), Math.Round(scaledY, 2), Nothing))
                            Else
                                ' This is the second point (end of the bar)
                                Dim deltaY As Object = scaledY - lastY.Value
                                ' Add the point with the delta (change in height)
                                pointList.Add(New Tuple(Of Double?, Double?, Double?)(Math.Round(scaledX, 2), Math.Round(deltaY, 2), Nothing))
                                lastY = scaledY ' Update lastY for the next pair of points
                            End If
                        End If
                    Next
                End If
            Next
        End If


        ' Export points to Excel
        If pointList.Count >= 75 Then
            ' Exactly 75 points satisfies this first test, so the slide table below only ever
            ' receives fewer than 75 rows.
            loader.Show()
            ' The workbook is left open and unsaved for the user. Alerts are turned off so Excel
            ' doesn't prompt while cells are written, and back on once they are.
            Dim excelApp As W.Excel.Application = New W.Excel.Application With {
            .Visible = True,
            .DisplayAlerts = False
        }
            Dim workbook As W.Excel.Workbook = excelApp.Workbooks.Add()
            Dim worksheet As W.Excel.Worksheet = workbook.Sheets(1)

            ' Add data headers
            worksheet.Cells(1, 1).Value = "X"
            worksheet.Cells(1, 2).Value = "Y"
            worksheet.Cells(1, 3).Value = "Size"

            ' Add data points
            For i As Integer = 0 To pointList.Count - 1
                ' Empty rows from stacked-bar gaps are written as empty strings instead of
                ' numbers.
                worksheet.Cells(i + 2, 1).Value = If(pointList(i).Item1, "")        'scaledX
                worksheet.Cells(i + 2, 2).Value = If(pointList(i).Item2, "")        'scaledY
                worksheet.Cells(i + 2, 3).Value = If(pointList(i).Item3, "")        'size
            Next

            ' Auto-fit columns for better visibility
            worksheet.Columns("A:C").AutoFit()
            loader.Close()
            excelApp.DisplayAlerts = True
            excelApp.Visible = True
        ElseIf pointList.Count <= 75 Then
            ' Add a table to the slide if the number of points is less than 75
            Dim numRows As Integer = pointList.Count + 1 ' Add one for the headers
            Dim numCols As Integer = 3 ' X, Y, Size

            ' Define the position and size of the table based on the chart area
            Dim tableLeft As Object = plotAreaBox.Left + plotAreaBox.Width + 20
            Dim tableTop As Object = plotAreaBox.Top
            Dim tableWidth As Integer = 200
            ' Rows are 15 points each, so 74 points plus the header gives a table 1125 points
            ' tall.
            Dim tableHeight As Integer = 15 * numRows ' Adjust row height

            Dim table As Object = pptSlide.Shapes.AddTable(numRows, numCols, tableLeft, tableTop, tableWidth, tableHeight).Table

            ' Add headers
            table.Cell(1, 1).Shape.TextFrame.TextRange.Text = "X"
            table.Cell(1, 2).Shape.TextFrame.TextRange.Text = "Y"
            table.Cell(1, 3).Shape.TextFrame.TextRange.Text = "Size"

            ' Add data points
            For i As Integer = 0 To pointList.Count - 1
                ' ToString follows the current culture, so the decimal separator in the table can
                ' differ from the one typed in the axis boxes.
                table.Cell(i + 2, 1).Shape.TextFrame.TextRange.Text = If(pointList(i).Item1 Is Nothing, "", pointList(i).Item1.ToString())
                table.Cell(i + 2, 2).Shape.TextFrame.TextRange.Text = If(pointList(i).Item2 Is Nothing, "", pointList(i).Item2.ToString())
                table.Cell(i + 2, 3).Shape.TextFrame.TextRange.Text = If(pointList(i).Item3 Is Nothing, "", pointList(i).Item3.ToString())
            Next


        End If

        ' Close the window
        Me.Close()
    End Sub

    ''' <summary>
    ''' The window has no title bar (WindowStyle None), so dragging any part of the grid moves it.
    ''' </summary>
    Private Sub Grid_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.LeftButton = MouseButtonState.Pressed Then Me.DragMove()
    End Sub

    Private Sub BtnCheckPlot_Click(sender As Object, e As RoutedEventArgs) Handles BtnCheckPlot.Click
        ' Get PowerPoint application
        Dim pptApp As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim pptSlide As Object = pptApp.ActiveWindow.View.Slide

        ' Check if shape is selected; with nothing or only slides selected there is no shape range
        ' to read.
        Dim pptSelection As PowerPoint.ShapeRange = If(pptApp.ActiveWindow.Selection.Type < PowerPoint.PpSelectionType.ppSelectionShapes, Nothing, pptApp.ActiveWindow.Selection.ShapeRange)

        If pptSelection Is Nothing OrElse pptSelection.Count = 0 Then
            MessageBox.Show("Please select a shape to check the plot.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Return
        End If

        ' Only the first selected shape is marked, even when several are selected.
        Dim plottedShape As PowerPoint.Shape = pptApp.ActiveWindow.Selection.ShapeRange(1)

        If plottedShape.Type = X.MsoShapeType.msoFreeform Then
            For i As Integer = 1 To plottedShape.Nodes.Count
                Dim node As PowerPoint.ShapeNode = plottedShape.Nodes(i)
                Dim points As Object = node.Points
                ' The 5-point offset centres the 10-point marker on the node.
                Dim xPoint As Object = points(1, 1) - 5
                Dim yPoint As Object = points(1, 2) - 5
                Dim size As Integer = 10

                Dim point As Object = pptSlide.Shapes.AddShape(X.MsoAutoShapeType.msoShapeOval, xPoint, yPoint, size, size)
                point.Fill.ForeColor.RGB = RGB(255, 0, 0)
                point.Line.Visible = X.MsoTriState.msoFalse
            Next
        Else
        End If
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub ExportPointsToExcel(pointList As List(Of Tuple(Of Double?, Double?, Double?)))
        Try
            ' Create Excel application and workbook
            Dim excelApp As W.Excel.Application = New W.Excel.Application With {
            .Visible = True,
            .DisplayAlerts = False
        }
            Dim workbook As W.Excel.Workbook = excelApp.Workbooks.Add()
            Dim worksheet As W.Excel.Worksheet = workbook.Sheets(1)

            ' Add data headers
            worksheet.Cells(1, 1).Value = "X"
            worksheet.Cells(1, 2).Value = "Y"
            worksheet.Cells(1, 3).Value = "Size"

            ' Add data points
            For i As Integer = 0 To pointList.Count - 1
                worksheet.Cells(i + 2, 1).Value = If(pointList(i).Item1, Nothing)
                worksheet.Cells(i + 2, 2).Value = If(pointList(i).Item2, Nothing)
                worksheet.Cells(i + 2, 3).Value = If(pointList(i).Item3, Nothing)
            Next

            ' Auto-fit columns for better visibility
            worksheet.Columns.AutoFit()

            ' Save the workbook
            Dim filePath As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "ExportedPoints.xlsx")
            ' With DisplayAlerts off, an existing ExportedPoints.xlsx in the temp folder is
            ' overwritten without a prompt.
            workbook.SaveAs(filePath)

        Catch ex As Exception
            MessageBox.Show("Failed to export to Excel: " & ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
End Class
