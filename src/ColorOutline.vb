' Shows or hides the outlines of whatever is selected in the active PowerPoint window. Each public
' method reads the selection and acts only when it holds shapes or text. It then walks each
' selected shape: for a shape holding a table it changes the four borders of each selected cell
' with a text frame, and for any other shape it changes the shape's own line. No_Outline hides
' these lines and borders, while each Outline_ method shows them in one fixed color whose red,
' green and blue parts are equal. The methods share no state, so they can be called in any order,
' and each acts alone on the current selection.
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core

''' <summary>
''' Applies and removes outlines of different colors on a table or shape.
''' </summary>
Public Class ColorOutline

    ''' <summary>
    ''' Hides outlines on the selection. All four borders of every selected table cell become
    ''' invisible, and a shape without a table has its line hidden while keeping its size and
    ''' position. Colors are left as they are; a later Outline_ call sets visibility and color
    ''' together anyway.
    ''' </summary>
    Public Sub No_Outline()

        ' Unlike the Outline_ methods, this one obtains the application object with New rather
        ' than from the add-in's Globals, then reads the selection from its ActiveWindow.
        Dim pa As New PowerPoint.Application
        ' Set once per cell inside the table loops and read only within that same iteration.
        Dim objCell As PowerPoint.Cell

        ' Determine that a shape is selected.
        With pa.ActiveWindow.Selection
            ' Or evaluates both comparisons. A text selection is accepted because its ShapeRange
            ' still yields the shape that holds the text, so a cursor inside a table cell still
            ' reaches the table. Slide or empty selections fall through, and nothing changes.
            If .Type = PowerPoint.PpSelectionType.ppSelectionShapes Or _
               .Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Loop through the selected shapes.
                For Each sdrawing As PowerPoint.Shape In .ShapeRange
                    ' A shape holding a table never has its own Line touched here; only its cell
                    ' borders change.
                    If sdrawing.HasTable Then

                        ' Loop through the table.
                        With sdrawing.Table
                            ' Rows and columns are 1-based in the PowerPoint object model, so a
                            ' 3x4 table visits Cell(1,1) through Cell(3,4), twelve cells in row
                            ' order.
                            For r = 1 To .Rows.Count
                                For c = 1 To .Columns.Count
                                    ' Cell(r, c) gives the cell at row r and column c, and it is
                                    ' held in objCell for the test and the border changes below.
                                    objCell = .Cell(r, c)

                                    ' If a cell is selected, remove its borders.
                                    With objCell
                                        ' And does not short-circuit, so both HasTextFrame and
                                        ' Selected are read for every cell. A cell changes only
                                        ' when both hold, so cells outside the selected range keep
                                        ' their borders.
                                        If .Shape.HasTextFrame And _
                                            .Selected = True Then

                                            ' The inner With names the same cell as the outer one.
                                            ' Top, bottom, left and right are hidden one at a
                                            ' time, and diagonal borders are not touched.
                                            With objCell
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoFalse
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoFalse
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoFalse
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoFalse
                                            End With

                                        End If
                                    End With
                                Next c
                            Next r
                        End With
                    Else
                        ' Shapes without a table, groups included, take this path. The bounds are
                        ' read first because they are written back once the line is hidden.
                        With sdrawing
                            'keep size and position for groups
                            Dim _apWidth As Single = .Width
                            Dim _apHeight As Single = .Height
                            Dim _apLeft As Single = .Left
                            Dim _apTop As Single = .Top
                            ' Only Visible changes; the line keeps its weight, dash style and
                            ' color on the shape.
                            .Line.Visible = Office.MsoTriState.msoFalse
                            With sdrawing
                                ' Writes the saved values back so the shape ends with the Left,
                                ' Top, Width and Height it had before. For example, a group read
                                ' at Left 100, Top 50, 200 wide and 80 high is set back to exactly
                                ' those numbers.
                                .Left = _apLeft
                                .Top = _apTop
                                .Width = _apWidth
                                .Height = _apHeight
                            End With
                        End With
                    End If
                Next sdrawing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Shows a white outline on the selection. Every selected table cell gets all four borders made
    ''' visible and colored, and each shape without a table gets its line made visible and colored.
    ''' Weight and dash style are not set, so whatever the border or line already had is kept.
    ''' </summary>
    Public Sub Outline_White()
        ' Declare variables needed for macro.
        Dim pa As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objCell As PowerPoint.Cell

        With pa.ActiveWindow.Selection
            ' RGB packs red + green*256 + blue*65536, so RGB(255, 255, 255) is 255 + 65280 +
            ' 16711680 = 16777215, the packed value ForeColor.RGB takes.
            Dim outlineColor As Integer = RGB(255, 255, 255)
            ' Same gate as in No_Outline: shape and text selections proceed, and any other
            ' selection type leaves the slide as it is.
            If .Type = PowerPoint.PpSelectionType.ppSelectionShapes Or _
               .Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Loop through the selected shapes.
                For Each sdrawing As PowerPoint.Shape In .ShapeRange
                    If sdrawing.HasTable Then

                        ' Loop through the table.
                        With sdrawing.Table
                            ' Every cell is visited, but only those passing the test below are
                            ' changed; in a 2x2 table where only Cell(1,2) is selected, exactly
                            ' one cell is recolored.
                            For r = 1 To .Rows.Count
                                For c = 1 To .Columns.Count
                                    objCell = .Cell(r, c)

                                    ' If a cell is selected, apply the borders.
                                    With objCell
                                        ' Both parts are evaluated because And does not
                                        ' short-circuit; a cell that is not selected keeps its
                                        ' current borders.
                                        If .Shape.HasTextFrame And _
                                            .Selected = True Then

                                            With objCell
                                                ' Visibility is set first, so a border hidden
                                                ' earlier, for example by No_Outline, is shown again
                                                ' along with its new color.
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoTrue

                                                ' The same packed value goes to all four sides, so
                                                ' each selected cell ends with one uniform color
                                                ' around it.
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).ForeColor.RGB = outlineColor
                                            End With

                                        End If
                                    End With
                                Next c
                            Next r
                        End With
                    Else
                        ' A shape without a table, including a group, has its line made visible
                        ' and recolored. Unlike No_Outline, this path does not save and restore
                        ' the shape's bounds.
                        Dim lineFormatAdj As PowerPoint.LineFormat = sdrawing.Line
                        lineFormatAdj.Visible = Office.MsoTriState.msoTrue
                        lineFormatAdj.ForeColor.RGB = outlineColor
                    End If
                Next sdrawing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same steps as Outline_White but in black, applied to the selected table cells and to the
    ''' lines of shapes without a table.
    ''' </summary>
    Public Sub Outline_Black()
        ' Declare variables needed for macro.
        Dim pa As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objCell As PowerPoint.Cell

        With pa.ActiveWindow.Selection
            ' RGB(0, 0, 0) packs to 0 + 0*256 + 0*65536 = 0.
            Dim outlineColor As Integer = RGB(0, 0, 0)
            If .Type = PowerPoint.PpSelectionType.ppSelectionShapes Or _
               .Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Loop through the selected shapes.
                For Each sdrawing As PowerPoint.Shape In .ShapeRange
                    ' A table shape is handled only through its cells, so its own Line keeps its
                    ' current state.
                    If sdrawing.HasTable Then

                        ' Loop through the table.
                        With sdrawing.Table
                            For r = 1 To .Rows.Count
                                For c = 1 To .Columns.Count
                                    objCell = .Cell(r, c)

                                    ' If a cell is selected, apply the borders.
                                    With objCell
                                        ' A cell is recolored only when it has a text frame and is
                                        ' part of the selection; unselected cells keep their
                                        ' borders.
                                        If .Shape.HasTextFrame And _
                                            .Selected = True Then

                                            With objCell
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoTrue

                                                ' Each side is first made visible above and then
                                                ' given the color, in the order top, bottom, left,
                                                ' right.
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).ForeColor.RGB = outlineColor
                                            End With

                                        End If
                                    End With
                                Next c
                            Next r
                        End With
                    Else
                        ' Only Visible and ForeColor change; the line's existing weight and dash
                        ' style stay.
                        Dim lineFormatAdj As PowerPoint.LineFormat = sdrawing.Line
                        lineFormatAdj.Visible = Office.MsoTriState.msoTrue
                        lineFormatAdj.ForeColor.RGB = outlineColor
                    End If
                Next sdrawing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same steps as Outline_White, using the darkest of the grays here, with each color part set
    ''' to 38.
    ''' </summary>
    Public Sub Outline_DrakGrey()
        ' Declare variables needed for macro.
        Dim pa As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objCell As PowerPoint.Cell

        With pa.ActiveWindow.Selection
            ' RGB(38, 38, 38) = 38 + 38*256 + 38*65536 = 38 + 9728 + 2490368 = 2500134.
            Dim outlineColor As Integer = RGB(38, 38, 38)
            If .Type = PowerPoint.PpSelectionType.ppSelectionShapes Or _
               .Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Loop through the selected shapes.
                For Each sdrawing As PowerPoint.Shape In .ShapeRange
                    If sdrawing.HasTable Then

                        ' Loop through the table.
                        With sdrawing.Table
                            For r = 1 To .Rows.Count
                                For c = 1 To .Columns.Count
                                    objCell = .Cell(r, c)

                                    ' If a cell is selected, apply the borders.
                                    With objCell
                                        ' Only selected cells with a text frame change; the others
                                        ' in the same table keep their borders.
                                        If .Shape.HasTextFrame And _
                                            .Selected = True Then

                                            With objCell
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoTrue

                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).ForeColor.RGB = outlineColor
                                            End With

                                        End If
                                    End With
                                Next c
                            Next r
                        End With
                    Else
                        ' Lines of shapes without a table are shown and recolored; their bounds
                        ' are not saved or restored.
                        Dim lineFormatAdj As PowerPoint.LineFormat = sdrawing.Line
                        lineFormatAdj.Visible = Office.MsoTriState.msoTrue
                        lineFormatAdj.ForeColor.RGB = outlineColor
                    End If
                Next sdrawing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same steps as Outline_White, using a gray one step lighter than Outline_DrakGrey, with each
    ''' color part set to 67.
    ''' </summary>
    Public Sub Outline_MediumGrey()
        ' Declare variables needed for macro.
        Dim pa As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objCell As PowerPoint.Cell

        With pa.ActiveWindow.Selection
            ' RGB(67, 67, 67) = 67 + 67*256 + 67*65536 = 67 + 17152 + 4390912 = 4408131.
            Dim outlineColor As Integer = RGB(67, 67, 67)
            If .Type = PowerPoint.PpSelectionType.ppSelectionShapes Or _
               .Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Loop through the selected shapes.
                For Each sdrawing As PowerPoint.Shape In .ShapeRange
                    If sdrawing.HasTable Then

                        ' Loop through the table.
                        With sdrawing.Table
                            For r = 1 To .Rows.Count
                                For c = 1 To .Columns.Count
                                    objCell = .Cell(r, c)

                                    ' If a cell is selected, apply the borders.
                                    With objCell
                                        ' Both conditions are read for every cell; cells outside
                                        ' the selection stay as they are.
                                        If .Shape.HasTextFrame And _
                                            .Selected = True Then

                                            With objCell
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoTrue

                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).ForeColor.RGB = outlineColor
                                            End With

                                        End If
                                    End With
                                Next c
                            Next r
                        End With
                    Else
                        ' Only visibility and color of the line are set, leaving weight and dash
                        ' style unchanged.
                        Dim lineFormatAdj As PowerPoint.LineFormat = sdrawing.Line
                        lineFormatAdj.Visible = Office.MsoTriState.msoTrue
                        lineFormatAdj.ForeColor.RGB = outlineColor
                    End If
                Next sdrawing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same steps as Outline_White, using a gray with each color part set to 94, between medium and
    ''' ash.
    ''' </summary>
    Public Sub Outline_Grey()
        ' Declare variables needed for macro.
        Dim pa As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objCell As PowerPoint.Cell

        With pa.ActiveWindow.Selection
            ' RGB(94, 94, 94) = 94 + 94*256 + 94*65536 = 94 + 24064 + 6160384 = 6184542.
            Dim outlineColor As Integer = RGB(94, 94, 94)
            If .Type = PowerPoint.PpSelectionType.ppSelectionShapes Or _
               .Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Loop through the selected shapes.
                For Each sdrawing As PowerPoint.Shape In .ShapeRange
                    If sdrawing.HasTable Then

                        ' Loop through the table.
                        With sdrawing.Table
                            For r = 1 To .Rows.Count
                                For c = 1 To .Columns.Count
                                    objCell = .Cell(r, c)

                                    ' If a cell is selected, apply the borders.
                                    With objCell
                                        ' A cell changes only when it has a text frame and is
                                        ' selected.
                                        If .Shape.HasTextFrame And _
                                            .Selected = True Then

                                            With objCell
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoTrue

                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).ForeColor.RGB = outlineColor
                                            End With

                                        End If
                                    End With
                                Next c
                            Next r
                        End With
                    Else
                        ' A shape without a table gets its line shown and recolored; its size and
                        ' position are not touched.
                        Dim lineFormatAdj As PowerPoint.LineFormat = sdrawing.Line
                        lineFormatAdj.Visible = Office.MsoTriState.msoTrue
                        lineFormatAdj.ForeColor.RGB = outlineColor
                    End If
                Next sdrawing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same steps as Outline_White, using a gray with each color part set to 134, lighter than
    ''' Outline_Grey.
    ''' </summary>
    Public Sub Outline_AshGrey()
        ' Declare variables needed for macro.
        Dim pa As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objCell As PowerPoint.Cell

        With pa.ActiveWindow.Selection
            ' RGB(134, 134, 134) = 134 + 134*256 + 134*65536 = 134 + 34304 + 8781824 = 8816262.
            Dim outlineColor As Integer = RGB(134, 134, 134)
            If .Type = PowerPoint.PpSelectionType.ppSelectionShapes Or _
               .Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Loop through the selected shapes.
                For Each sdrawing As PowerPoint.Shape In .ShapeRange
                    If sdrawing.HasTable Then

                        ' Loop through the table.
                        With sdrawing.Table
                            For r = 1 To .Rows.Count
                                For c = 1 To .Columns.Count
                                    objCell = .Cell(r, c)

                                    ' If a cell is selected, apply the borders.
                                    With objCell
                                        ' Unselected cells in the table are visited but left
                                        ' unchanged.
                                        If .Shape.HasTextFrame And _
                                            .Selected = True Then

                                            With objCell
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoTrue

                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).ForeColor.RGB = outlineColor
                                            End With

                                        End If
                                    End With
                                Next c
                            Next r
                        End With
                    Else
                        ' The line is made visible before its color is set, so a line hidden
                        ' earlier by No_Outline shows again.
                        Dim lineFormatAdj As PowerPoint.LineFormat = sdrawing.Line
                        lineFormatAdj.Visible = Office.MsoTriState.msoTrue
                        lineFormatAdj.ForeColor.RGB = outlineColor
                    End If
                Next sdrawing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same steps as Outline_White, using a light gray with each color part set to 217.
    ''' </summary>
    Public Sub Outline_LightGrey()
        ' Declare variables needed for macro.
        Dim pa As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objCell As PowerPoint.Cell

        With pa.ActiveWindow.Selection
            ' RGB(217, 217, 217) = 217 + 217*256 + 217*65536 = 217 + 55552 + 14221312 = 14277081.
            Dim outlineColor As Integer = RGB(217, 217, 217)
            If .Type = PowerPoint.PpSelectionType.ppSelectionShapes Or _
               .Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Loop through the selected shapes.
                For Each sdrawing As PowerPoint.Shape In .ShapeRange
                    If sdrawing.HasTable Then

                        ' Loop through the table.
                        With sdrawing.Table
                            For r = 1 To .Rows.Count
                                For c = 1 To .Columns.Count
                                    objCell = .Cell(r, c)

                                    ' If a cell is selected, apply the borders.
                                    With objCell
                                        ' Only selected cells with a text frame receive the new
                                        ' borders.
                                        If .Shape.HasTextFrame And _
                                            .Selected = True Then

                                            With objCell
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoTrue

                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).ForeColor.RGB = outlineColor
                                            End With

                                        End If
                                    End With
                                Next c
                            Next r
                        End With
                    Else
                        ' Only Visible and ForeColor of the line change for shapes without a
                        ' table.
                        Dim lineFormatAdj As PowerPoint.LineFormat = sdrawing.Line
                        lineFormatAdj.Visible = Office.MsoTriState.msoTrue
                        lineFormatAdj.ForeColor.RGB = outlineColor
                    End If
                Next sdrawing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same steps as Outline_White, using the lightest gray here, with each color part set to 242,
    ''' just under white's 255.
    ''' </summary>
    Public Sub Outline_LighterGrey()
        ' Declare variables needed for macro.
        Dim pa As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim objCell As PowerPoint.Cell

        With pa.ActiveWindow.Selection
            ' RGB(242, 242, 242) = 242 + 242*256 + 242*65536 = 242 + 61952 + 15859712 = 15921906.
            Dim outlineColor As Integer = RGB(242, 242, 242)
            If .Type = PowerPoint.PpSelectionType.ppSelectionShapes Or _
               .Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Loop through the selected shapes.
                For Each sdrawing As PowerPoint.Shape In .ShapeRange
                    If sdrawing.HasTable Then

                        ' Loop through the table.
                        With sdrawing.Table
                            For r = 1 To .Rows.Count
                                For c = 1 To .Columns.Count
                                    objCell = .Cell(r, c)

                                    ' If a cell is selected, apply the borders.
                                    With objCell
                                        ' The cell must have a text frame and be part of the
                                        ' selection for its borders to change.
                                        If .Shape.HasTextFrame And _
                                            .Selected = True Then

                                            With objCell
                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).Visible = Office.MsoTriState.msoTrue
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).Visible = Office.MsoTriState.msoTrue

                                                .Borders(PowerPoint.PpBorderType.ppBorderTop).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderBottom).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderLeft).ForeColor.RGB = outlineColor
                                                .Borders(PowerPoint.PpBorderType.ppBorderRight).ForeColor.RGB = outlineColor
                                            End With

                                        End If
                                    End With
                                Next c
                            Next r
                        End With
                    Else
                        ' The line is shown and recolored, while its weight and dash style, as
                        ' well as the shape's bounds, stay as they were.
                        Dim lineFormatAdj As PowerPoint.LineFormat = sdrawing.Line
                        lineFormatAdj.Visible = Office.MsoTriState.msoTrue
                        lineFormatAdj.ForeColor.RGB = outlineColor
                    End If
                Next sdrawing
            End If
        End With
    End Sub

End Class
