Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Window that moves every selected non-table shape onto the nearest cell of a table that is in the
''' same selection. Each of the nine buttons runs the same search and differs only in where the
''' shape lands inside that cell. Shape sizes are never changed.
''' </summary>
Public Class Table_Align
    ''' <summary>
    ''' Closes the window without touching the selection.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The window has no title bar (WindowStyle None), so dragging the border is the only way to
    ''' move it.
    ''' </summary>
    Private Sub Grid_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.LeftButton = MouseButtonState.Pressed Then Me.DragMove()
    End Sub

    ''' <summary>
    ''' Top left: the shape's Left and Top are copied from the cell, so the two top-left corners
    ''' coincide. The shape's size plays no part.
    ''' </summary>
    Private Sub Button_Click_1(sender As Object, e As RoutedEventArgs)
        ' tbl stays Nothing unless a table is found, and that Nothing is what leads to the "Table
        ' not found" warning.
        Dim tbl As Table = Nothing
        ' Only a ppSelectionShapes selection is handled. Text, slide or empty selections go
        ' straight to the "No shapes are selected" warning.
        Dim shp As Shape
        ' Check if shapes are selected
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim sel As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
            ' Find the table
            For Each shp In sel.ShapeRange
                ' Each table found overwrites tbl, so when several tables are selected the last
                ' one in ShapeRange order is the target. Earlier tables are neither used as
                ' targets nor moved.
                If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next
            ' This branch needs at least one table anywhere in the selection. Its position in
            ' ShapeRange only decides which table wins when there are several.
            If tbl IsNot Nothing Then

                For Each shp In sel.ShapeRange
                    ' Every table shape is skipped, not just tbl, so tables are never
                    ' repositioned. A selection holding only a table moves nothing and the window
                    ' still closes.
                    If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then Continue For
                    ' Get the center of the shape to move
                    Dim shapeCenterX As Single = shp.Left + (shp.Width / 2)
                    ' Matching uses the shape's centre, read before the shape is moved. Left 80,
                    ' Width 40, Top 30, Height 40 gives a centre of (100, 50).
                    Dim shapeCenterY As Single = shp.Top + (shp.Height / 2)

                    ' Initialize the closest cell and reset the minimum distance
                    Dim closestRow As Integer
                    ' closestRow receives the row index and closestColumn the column index.
                    ' Cell(closestRow, closestColumn) reads them in that same order. Both start at 0
                    ' and hold valid 1-based indexes only after the first cell has been compared.
                    Dim closestColumn As Integer
                    ' Starting at Single.MaxValue lets the first cell examined always become the
                    ' current best.
                    Dim minDistance As Single = Single.MaxValue

                    ' Iterate over each cell in the table to find the one closest to the center of the shape
                    For rowIndex As Integer = 1 To tbl.Rows.Count
                        ' Rows and columns are scanned row by row from 1, matching the 1-based
                        ' Cell(row, column) of the interop table.
                        For colIndex As Integer = 1 To tbl.Columns.Count
                            Dim cell As Cell = tbl.Cell(rowIndex, colIndex)

                            ' Get the center of the current table cell
                            Dim cellCenterX As Single = cell.Shape.Left + (cell.Shape.Width / 2)
                            ' A shape centre of (100, 50) and a cell centre of (130, 90) differ by
                            ' 30 and 40, so the distance is 50.
                            Dim cellCenterY As Single = cell.Shape.Top + (cell.Shape.Height / 2)

                            ' Calculate the distance between the shape and the cell
                            Dim distance As Single = CSng(Math.Sqrt((shapeCenterX - cellCenterX) ^ 2 + (shapeCenterY - cellCenterY) ^ 2))

                            ' Update the closest cell if this one is closer
                            If distance < minDistance Then
                                ' Strict less-than keeps the earlier cell on a tie, which is the
                                ' upper row first and then the leftmost column.
                                minDistance = distance
                                closestRow = rowIndex
                                closestColumn = colIndex
                            End If
                        Next
                    Next

                    ' Get the bounds of the closest cell
                    Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                    Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                    Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                    Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                    ' Place the shape at the top left of the closest cell
                    shp.Left = cellLeft
                    ' With a cell at Left 200, Top 100, the shape's Left becomes 200 and its Top
                    ' 100 whatever its size. A shape larger than the cell spills past the cell's
                    ' right and bottom edges.
                    shp.Top = cellTop
                Next
            Else
                ' Handle case where no table is found
                MsgBox("Please select the table last.", vbExclamation, "Table not found")
            End If
        Else
            ' Reached for any selection that is not of shapes, including an empty one.
            MsgBox("No shapes are selected.", vbExclamation, "Selection Error")
        End If

        ' Close runs on every path, including after either warning, so each opening of the window
        ' allows one alignment.
        Close()
    End Sub

    ''' <summary>
    ''' Middle left: the left edges coincide and the shape is centred vertically in the cell.
    ''' </summary>
    Private Sub Button_Click_2(sender As Object, e As RoutedEventArgs)
        Dim tbl As Table = Nothing
        Dim shp As Shape
        ' Check if shapes are selected
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim sel As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
            ' Find the table
            For Each shp In sel.ShapeRange
                If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next
            If tbl IsNot Nothing Then

                For Each shp In sel.ShapeRange
                    If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then Continue For
                    ' Get the center of the shape to move
                    Dim shapeCenterX As Single = shp.Left + (shp.Width / 2)
                    Dim shapeCenterY As Single = shp.Top + (shp.Height / 2)

                    ' Initialize the closest cell and reset the minimum distance
                    Dim closestRow As Integer
                    Dim closestColumn As Integer
                    Dim minDistance As Single = Single.MaxValue

                    ' Iterate over each cell in the table to find the one closest to the center of the shape
                    For rowIndex As Integer = 1 To tbl.Rows.Count
                        For colIndex As Integer = 1 To tbl.Columns.Count
                            Dim cell As Cell = tbl.Cell(rowIndex, colIndex)

                            ' Get the center of the current table cell
                            Dim cellCenterX As Single = cell.Shape.Left + (cell.Shape.Width / 2)
                            Dim cellCenterY As Single = cell.Shape.Top + (cell.Shape.Height / 2)

                            ' Calculate the distance between the shape and the cell
                            Dim distance As Single = CSng(Math.Sqrt((shapeCenterX - cellCenterX) ^ 2 + (shapeCenterY - cellCenterY) ^ 2))

                            ' Update the closest cell if this one is closer
                            If distance < minDistance Then
                                minDistance = distance
                                closestRow = rowIndex
                                closestColumn = colIndex
                            End If
                        Next
                    Next

                    ' Get the bounds of the closest cell
                    Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                    Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                    Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                    ' Place the shape at the middle left of the closest cell
                    shp.Left = cellLeft
                    ' A cell at Top 100 with Height 40 and a shape of Height 10 gives 100 + 20 − 5
                    ' = 115. A shape taller than the cell overhangs equally above and below it.
                    shp.Top = cellTop + (cellHeight / 2) - (shp.Height / 2)
                Next
            Else
                ' Handle case where no table is found
                MsgBox("Please select the table last.", vbExclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", vbExclamation, "Selection Error")
        End If

        Close()
    End Sub

    ''' <summary>
    ''' Bottom left: the left edges coincide and the shape's bottom edge sits on the cell's bottom
    ''' edge.
    ''' </summary>
    Private Sub Button_Click_3(sender As Object, e As RoutedEventArgs)
        Dim tbl As Table = Nothing
        Dim shp As Shape
        ' Check if shapes are selected
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim sel As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
            ' Find the table
            For Each shp In sel.ShapeRange
                If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next
            If tbl IsNot Nothing Then

                For Each shp In sel.ShapeRange
                    If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then Continue For
                    ' Get the center of the shape to move
                    Dim shapeCenterX As Single = shp.Left + (shp.Width / 2)
                    Dim shapeCenterY As Single = shp.Top + (shp.Height / 2)

                    ' Initialize the closest cell and reset the minimum distance
                    Dim closestRow As Integer
                    Dim closestColumn As Integer
                    Dim minDistance As Single = Single.MaxValue

                    ' Iterate over each cell in the table to find the one closest to the center of the shape
                    For rowIndex As Integer = 1 To tbl.Rows.Count
                        For colIndex As Integer = 1 To tbl.Columns.Count
                            Dim cell As Cell = tbl.Cell(rowIndex, colIndex)

                            ' Get the center of the current table cell
                            Dim cellCenterX As Single = cell.Shape.Left + (cell.Shape.Width / 2)
                            Dim cellCenterY As Single = cell.Shape.Top + (cell.Shape.Height / 2)

                            ' Calculate the distance between the shape and the cell
                            Dim distance As Single = CSng(Math.Sqrt((shapeCenterX - cellCenterX) ^ 2 + (shapeCenterY - cellCenterY) ^ 2))

                            ' Update the closest cell if this one is closer
                            If distance < minDistance Then
                                minDistance = distance
                                closestRow = rowIndex
                                closestColumn = colIndex
                            End If
                        Next
                    Next

                    ' Get the bounds of the closest cell
                    Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                    Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                    Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                    ' Place the shape at the bottom left of the closest cell
                    shp.Left = cellLeft
                    ' A cell at Top 100 with Height 40 and a shape of Height 10 gives Top 130, so
                    ' the shape's bottom is at 140, the cell's bottom. A shape taller than the
                    ' cell rises above the cell's top.
                    shp.Top = cellTop + cellHeight - shp.Height
                Next
            Else
                ' Handle case where no table is found
                MsgBox("Please select the table last.", vbExclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", vbExclamation, "Selection Error")
        End If

        Close()
    End Sub

    ''' <summary>
    ''' Top center: the top edges coincide and the shape is centred horizontally in the cell.
    ''' </summary>
    Private Sub Button_Click_4(sender As Object, e As RoutedEventArgs)
        Dim tbl As Table = Nothing
        Dim shp As Shape
        ' Check if shapes are selected
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim sel As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
            ' Find the table
            For Each shp In sel.ShapeRange
                If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next
            If tbl IsNot Nothing Then

                For Each shp In sel.ShapeRange
                    If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then Continue For
                    ' Get the center of the shape to move
                    Dim shapeCenterX As Single = shp.Left + (shp.Width / 2)
                    Dim shapeCenterY As Single = shp.Top + (shp.Height / 2)

                    ' Initialize the closest cell and reset the minimum distance
                    Dim closestRow As Integer
                    Dim closestColumn As Integer
                    Dim minDistance As Single = Single.MaxValue

                    ' Iterate over each cell in the table to find the one closest to the center of the shape
                    For rowIndex As Integer = 1 To tbl.Rows.Count
                        For colIndex As Integer = 1 To tbl.Columns.Count
                            Dim cell As Cell = tbl.Cell(rowIndex, colIndex)

                            ' Get the center of the current table cell
                            Dim cellCenterX As Single = cell.Shape.Left + (cell.Shape.Width / 2)
                            Dim cellCenterY As Single = cell.Shape.Top + (cell.Shape.Height / 2)

                            ' Calculate the distance between the shape and the cell
                            Dim distance As Single = CSng(Math.Sqrt((shapeCenterX - cellCenterX) ^ 2 + (shapeCenterY - cellCenterY) ^ 2))

                            ' Update the closest cell if this one is closer
                            If distance < minDistance Then
                                minDistance = distance
                                closestRow = rowIndex
                                closestColumn = colIndex
                            End If
                        Next
                    Next

                    ' Get the bounds of the closest cell
                    Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                    Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                    ' A cell at Left 200 with Width 60 and a shape of Width 20 gives 200 + 30 − 10
                    ' = 220. A shape wider than the cell overhangs equally on both sides.
                    Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width

                    ' Place the shape at the top center of the closest cell
                    shp.Left = cellLeft + (cellWidth / 2) - (shp.Width / 2)
                    shp.Top = cellTop
                Next
            Else
                ' Handle case where no table is found
                MsgBox("Please select the table last.", vbExclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", vbExclamation, "Selection Error")
        End If

        Close()
    End Sub

    ''' <summary>
    ''' Center: the shape is centred on both axes, so its centre lands on the cell centre that was
    ''' used for matching.
    ''' </summary>
    Private Sub Button_Click_5(sender As Object, e As RoutedEventArgs)
        Dim tbl As Table = Nothing
        Dim shp As Shape
        ' Check if shapes are selected
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim sel As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
            ' Find the table
            For Each shp In sel.ShapeRange
                If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next
            If tbl IsNot Nothing Then

                For Each shp In sel.ShapeRange
                    If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then Continue For
                    ' Get the center of the shape to move
                    Dim shapeCenterX As Single = shp.Left + (shp.Width / 2)
                    Dim shapeCenterY As Single = shp.Top + (shp.Height / 2)

                    ' Initialize the closest cell and reset the minimum distance
                    Dim closestRow As Integer
                    Dim closestColumn As Integer
                    Dim minDistance As Single = Single.MaxValue

                    ' Iterate over each cell in the table to find the one closest to the center of the shape
                    For rowIndex As Integer = 1 To tbl.Rows.Count
                        For colIndex As Integer = 1 To tbl.Columns.Count
                            Dim cell As Cell = tbl.Cell(rowIndex, colIndex)

                            ' Get the center of the current table cell
                            Dim cellCenterX As Single = cell.Shape.Left + (cell.Shape.Width / 2)
                            Dim cellCenterY As Single = cell.Shape.Top + (cell.Shape.Height / 2)

                            ' Calculate the distance between the shape and the cell
                            Dim distance As Single = CSng(Math.Sqrt((shapeCenterX - cellCenterX) ^ 2 + (shapeCenterY - cellCenterY) ^ 2))

                            ' Update the closest cell if this one is closer
                            If distance < minDistance Then
                                minDistance = distance
                                closestRow = rowIndex
                                closestColumn = colIndex
                            End If
                        Next
                    Next

                    ' Get the bounds of the closest cell
                    Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                    Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                    Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                    Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                    ' Place the shape at the center of the closest cell
                    shp.Left = cellLeft + (cellWidth / 2) - (shp.Width / 2)
                    ' A cell at (200, 100) sized 60 × 40 and a shape sized 20 × 10 give Left 220
                    ' and Top 115. The shape's centre is then (230, 120), the cell's centre.
                    shp.Top = cellTop + (cellHeight / 2) - (shp.Height / 2)
                Next
            Else
                ' Handle case where no table is found
                MsgBox("Please select the table last.", vbExclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", vbExclamation, "Selection Error")
        End If

        Close()
    End Sub

    ''' <summary>
    ''' Bottom center: the shape is centred horizontally and its bottom edge sits on the cell's
    ''' bottom edge.
    ''' </summary>
    Private Sub Button_Click_6(sender As Object, e As RoutedEventArgs)
        Dim tbl As Table = Nothing
        Dim shp As Shape
        ' Check if shapes are selected
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim sel As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
            ' Find the table
            For Each shp In sel.ShapeRange
                If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next
            If tbl IsNot Nothing Then

                For Each shp In sel.ShapeRange
                    If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then Continue For
                    ' Get the center of the shape to move
                    Dim shapeCenterX As Single = shp.Left + (shp.Width / 2)
                    Dim shapeCenterY As Single = shp.Top + (shp.Height / 2)

                    ' Initialize the closest cell and reset the minimum distance
                    Dim closestRow As Integer
                    Dim closestColumn As Integer
                    Dim minDistance As Single = Single.MaxValue

                    ' Iterate over each cell in the table to find the one closest to the center of the shape
                    For rowIndex As Integer = 1 To tbl.Rows.Count
                        For colIndex As Integer = 1 To tbl.Columns.Count
                            Dim cell As Cell = tbl.Cell(rowIndex, colIndex)

                            ' Get the center of the current table cell
                            Dim cellCenterX As Single = cell.Shape.Left + (cell.Shape.Width / 2)
                            Dim cellCenterY As Single = cell.Shape.Top + (cell.Shape.Height / 2)

                            ' Calculate the distance between the shape and the cell
                            Dim distance As Single = CSng(Math.Sqrt((shapeCenterX - cellCenterX) ^ 2 + (shapeCenterY - cellCenterY) ^ 2))

                            ' Update the closest cell if this one is closer
                            If distance < minDistance Then
                                minDistance = distance
                                closestRow = rowIndex
                                closestColumn = colIndex
                            End If
                        Next
                    Next

                    ' Get the bounds of the closest cell
                    Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                    Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                    Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                    Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                    ' Place the shape at the bottom center of the closest cell
                    shp.Left = cellLeft + (cellWidth / 2) - (shp.Width / 2)
                    ' A cell at (200, 100) sized 60 × 40 and a shape sized 20 × 10 give Left 220
                    ' and Top 130.
                    shp.Top = cellTop + cellHeight - shp.Height
                Next
            Else
                ' Handle case where no table is found
                MsgBox("Please select the table last.", vbExclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", vbExclamation, "Selection Error")
        End If

        Close()
    End Sub

    ''' <summary>
    ''' Top right: the top edges coincide and the shape's right edge sits on the cell's right edge.
    ''' </summary>
    Private Sub Button_Click_7(sender As Object, e As RoutedEventArgs)
        Dim tbl As Table = Nothing
        Dim shp As Shape
        ' Check if shapes are selected
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim sel As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
            ' Find the table
            For Each shp In sel.ShapeRange
                If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next
            If tbl IsNot Nothing Then

                For Each shp In sel.ShapeRange
                    If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then Continue For
                    ' Get the center of the shape to move
                    Dim shapeCenterX As Single = shp.Left + (shp.Width / 2)
                    Dim shapeCenterY As Single = shp.Top + (shp.Height / 2)

                    ' Initialize the closest cell and reset the minimum distance
                    Dim closestRow As Integer
                    Dim closestColumn As Integer
                    Dim minDistance As Single = Single.MaxValue

                    ' Iterate over each cell in the table to find the one closest to the center of the shape
                    For rowIndex As Integer = 1 To tbl.Rows.Count
                        For colIndex As Integer = 1 To tbl.Columns.Count
                            Dim cell As Cell = tbl.Cell(rowIndex, colIndex)

                            ' Get the center of the current table cell
                            Dim cellCenterX As Single = cell.Shape.Left + (cell.Shape.Width / 2)
                            Dim cellCenterY As Single = cell.Shape.Top + (cell.Shape.Height / 2)

                            ' Calculate the distance between the shape and the cell
                            Dim distance As Single = CSng(Math.Sqrt((shapeCenterX - cellCenterX) ^ 2 + (shapeCenterY - cellCenterY) ^ 2))

                            ' Update the closest cell if this one is closer
                            If distance < minDistance Then
                                minDistance = distance
                                closestRow = rowIndex
                                closestColumn = colIndex
                            End If
                        Next
                    Next

                    ' Get the bounds of the closest cell
                    Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                    Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                    ' A cell at Left 200 with Width 60 and a shape of Width 20 gives Left 240, so
                    ' the shape's right edge is at 260, the cell's right edge. A shape wider than
                    ' the cell extends past the cell's left edge.
                    Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width

                    ' Place the shape at the top right of the closest cell
                    shp.Left = cellLeft + cellWidth - shp.Width
                    shp.Top = cellTop
                Next
            Else
                ' Handle case where no table is found
                MsgBox("Please select the table last.", vbExclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", vbExclamation, "Selection Error")
        End If

        Close()
    End Sub

    ''' <summary>
    ''' Middle right: the shape's right edge sits on the cell's right edge and the shape is centred
    ''' vertically.
    ''' </summary>
    Private Sub Button_Click_8(sender As Object, e As RoutedEventArgs)
        Dim tbl As Table = Nothing
        Dim shp As Shape
        ' Check if shapes are selected
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim sel As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
            ' Find the table
            For Each shp In sel.ShapeRange
                If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next
            If tbl IsNot Nothing Then

                For Each shp In sel.ShapeRange
                    If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then Continue For
                    ' Get the center of the shape to move
                    Dim shapeCenterX As Single = shp.Left + (shp.Width / 2)
                    Dim shapeCenterY As Single = shp.Top + (shp.Height / 2)

                    ' Initialize the closest cell and reset the minimum distance
                    Dim closestRow As Integer
                    Dim closestColumn As Integer
                    Dim minDistance As Single = Single.MaxValue

                    ' Iterate over each cell in the table to find the one closest to the center of the shape
                    For rowIndex As Integer = 1 To tbl.Rows.Count
                        For colIndex As Integer = 1 To tbl.Columns.Count
                            Dim cell As Cell = tbl.Cell(rowIndex, colIndex)

                            ' Get the center of the current table cell
                            Dim cellCenterX As Single = cell.Shape.Left + (cell.Shape.Width / 2)
                            Dim cellCenterY As Single = cell.Shape.Top + (cell.Shape.Height / 2)

                            ' Calculate the distance between the shape and the cell
                            Dim distance As Single = CSng(Math.Sqrt((shapeCenterX - cellCenterX) ^ 2 + (shapeCenterY - cellCenterY) ^ 2))

                            ' Update the closest cell if this one is closer
                            If distance < minDistance Then
                                minDistance = distance
                                closestRow = rowIndex
                                closestColumn = colIndex
                            End If
                        Next
                    Next

                    ' Get the bounds of the closest cell
                    Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                    Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                    Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                    Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                    ' Place the shape at the middle right of the closest cell
                    shp.Left = cellLeft + cellWidth - shp.Width
                    ' A cell at (200, 100) sized 60 × 40 and a shape sized 20 × 10 give Left 240
                    ' and Top 115.
                    shp.Top = cellTop + (cellHeight / 2) - (shp.Height / 2)
                Next
            Else
                ' Handle case where no table is found
                MsgBox("Please select the table last.", vbExclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", vbExclamation, "Selection Error")
        End If

        Close()
    End Sub

    ''' <summary>
    ''' Bottom right: the shape's bottom-right corner coincides with the cell's bottom-right corner.
    ''' </summary>
    Private Sub Button_Click_9(sender As Object, e As RoutedEventArgs)
        Dim tbl As Table = Nothing
        Dim shp As Shape
        ' Check if shapes are selected
        If Globals.ThisAddIn.Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            Dim sel As Selection = Globals.ThisAddIn.Application.ActiveWindow.Selection
            ' Find the table
            For Each shp In sel.ShapeRange
                If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then
                    tbl = shp.Table
                End If
            Next
            If tbl IsNot Nothing Then

                For Each shp In sel.ShapeRange
                    If shp.Type = Microsoft.Office.Core.MsoShapeType.msoTable Then Continue For
                    ' Get the center of the shape to move
                    Dim shapeCenterX As Single = shp.Left + (shp.Width / 2)
                    Dim shapeCenterY As Single = shp.Top + (shp.Height / 2)

                    ' Initialize the closest cell and reset the minimum distance
                    Dim closestRow As Integer
                    Dim closestColumn As Integer
                    Dim minDistance As Single = Single.MaxValue

                    ' Iterate over each cell in the table to find the one closest to the center of the shape
                    For rowIndex As Integer = 1 To tbl.Rows.Count
                        For colIndex As Integer = 1 To tbl.Columns.Count
                            Dim cell As Cell = tbl.Cell(rowIndex, colIndex)

                            ' Get the center of the current table cell
                            Dim cellCenterX As Single = cell.Shape.Left + (cell.Shape.Width / 2)
                            Dim cellCenterY As Single = cell.Shape.Top + (cell.Shape.Height / 2)

                            ' Calculate the distance between the shape and the cell
                            Dim distance As Single = CSng(Math.Sqrt((shapeCenterX - cellCenterX) ^ 2 + (shapeCenterY - cellCenterY) ^ 2))

                            ' Update the closest cell if this one is closer
                            If distance < minDistance Then
                                minDistance = distance
                                closestRow = rowIndex
                                closestColumn = colIndex
                            End If
                        Next
                    Next

                    ' Get the bounds of the closest cell
                    Dim cellLeft As Single = tbl.Cell(closestRow, closestColumn).Shape.Left
                    Dim cellTop As Single = tbl.Cell(closestRow, closestColumn).Shape.Top
                    Dim cellWidth As Single = tbl.Cell(closestRow, closestColumn).Shape.Width
                    Dim cellHeight As Single = tbl.Cell(closestRow, closestColumn).Shape.Height

                    ' Place the shape at the bottom right of the closest cell
                    shp.Left = cellLeft + cellWidth - shp.Width
                    ' A cell at (200, 100) sized 60 × 40 and a shape sized 20 × 10 give Left 240
                    ' and Top 130. A shape larger than the cell spills past the cell's left and
                    ' top edges.
                    shp.Top = cellTop + cellHeight - shp.Height
                Next
            Else
                ' Handle case where no table is found
                MsgBox("Please select the table last.", vbExclamation, "Table not found")
            End If
        Else
            MsgBox("No shapes are selected.", vbExclamation, "Selection Error")
        End If

        Close()
    End Sub
End Class
