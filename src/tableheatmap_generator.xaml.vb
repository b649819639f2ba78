' Drives a PowerPoint add-in window that fills table cells with colors chosen from their numeric
' text, in two modes switched by radio buttons. In range mode, AddRange_Click builds rows of Min,
' Max and color controls. GetRangesFromUI reads and validates those rows, and
' ApplyHeatmapToSelectedCells passes them to ApplyHeatmapToTableCells, which fills each cell whose
' value lies in a range. In gradient mode, the Low, Mid and High buttons set three colors through
' a modal Theme_Colors picker, and Apply2_Click scales every numeric cell of the selected tables
' between their minimum and maximum and blends those colors. Both modes pack the fill color into
' PowerPoint's RGB integer with red in the low byte.
Imports System.Diagnostics.Contracts.Contract
Imports System.Drawing.Imaging
Imports System.Linq.Expressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Markup
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices.Marshal
Imports System.Text.RegularExpressions
Imports SelroTro.ApiConnection

Class TableHeatMap_Generator
    ''' <summary>
    ''' Number shown on the next added range row; AddRange_Click increments it before use and
    ''' UpdateRangeNumbers resets it to the row count after a delete, so with three rows left the
    ''' next row is labeled 4.
    ''' </summary>
    Private rangeCounter As Integer = 0
    ''' <summary>
    ''' Which gradient color the open picker will replace; Low_Click, Mid_Click or High_Click set it
    ''' just before opening the picker, and OnThemeColorSelected reads it.
    ''' </summary>
    Private ActiveColorTarget As String = "Low"
    ''' <summary>
    ''' Gradient colors are kept as WPF colors so the preview brush can use them directly;
    ''' Apply2_Click converts them to System.Drawing colors before blending. The defaults run red to
    ''' yellow to green.
    ''' </summary>
    Private LowColor As System.Windows.Media.Color = System.Windows.Media.Colors.Red
    Private MidColor As System.Windows.Media.Color = System.Windows.Media.Colors.Yellow
    Private HighColor As System.Windows.Media.Color = System.Windows.Media.Colors.Green

    'Drag function for popup
    Private Sub Border_MouseLeftButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        Try
            ' DragMove throws InvalidOperationException when the left button is no longer down, so
            ' the exception is swallowed and the window just stays put.
            Me.DragMove() ' Allows dragging when holding left mouse button
        Catch ex As InvalidOperationException
            ' Handle case where drag may not be allowed (optional)
        End Try
    End Sub

    ''' <summary>
    ''' Shared Checked handler for both mode radio buttons; the visible panel is decided by which
    ''' one is checked, not by the sender.
    ''' </summary>
    Private Sub Mode_Checked(sender As Object, e As RoutedEventArgs)
        UpdateModeVisibility()
    End Sub

    ''' <summary>
    ''' Shows exactly one of the two input panels. The null checks matter because a radio button's
    ''' Checked event can fire while the XAML is still loading, before the named elements are
    ''' assigned; Window_Loaded calls this again once everything exists. If neither button is
    ''' checked, the current visibility is left as it is.
    ''' </summary>
    Private Sub UpdateModeVisibility()
        ' Ensure all relevant controls exist
        If Range IsNot Nothing AndAlso Gradient IsNot Nothing AndAlso RangeSelection IsNot Nothing AndAlso GradientSelection IsNot Nothing Then
            If Range.IsChecked = True Then
                RangeSelection.Visibility = Visibility.Visible
                GradientSelection.Visibility = Visibility.Collapsed
            ElseIf Gradient.IsChecked = True Then
                RangeSelection.Visibility = Visibility.Collapsed
                GradientSelection.Visibility = Visibility.Visible
            End If
        End If
    End Sub

    'Range Creator Function
    Private Sub AddRange_Click(sender As Object, e As RoutedEventArgs)
        ' Add row number
        rangeCounter += 1
        ' The row's children are read back by position elsewhere: index 0 is this number label, 1
        ' the Min stack, 2 the Max stack, 3 the color stack and 4 the delete button, and in each
        ' stack the input sits at index 1. GetRangesFromUI and UpdateRangeNumbers depend on this
        ' order.
        Dim rowNumber As New TextBlock() With {
            .Text = rangeCounter.ToString(),
            .Style = CType(FindResource("HeatMapNumberLabel"), Style)
        }

        ' Min stacked vertically
        Dim minTextBlock As New TextBlock() With {
            .Text = ("Min"),
            .Style = CType(FindResource("HeatMapHeaderLabel"), Style)
        }

        ' Starts empty; a row whose Min or Max text does not parse as a Double is skipped when
        ' ranges are read.
        Dim minTextBox As New TextBox() With {
            .Text = (""),
            .Style = CType(FindResource("HeatMapTextBox"), Style)
        }

        ' StackPanel for "Min"
        Dim minStackPanel As New StackPanel() With {
            .Orientation = Orientation.Vertical,
            .Margin = New Thickness(5, 0, 5, 0)
        }
        minStackPanel.Children.Add(minTextBlock)
        minStackPanel.Children.Add(minTextBox)

        ' Max stacked vertically
        Dim maxTextBlock As New TextBlock() With {
            .Text = ("Max"),
            .Style = CType(FindResource("HeatMapHeaderLabel"), Style)
        }
        Dim maxTextBox As New TextBox() With {
            .Text = (""),
            .Style = CType(FindResource("HeatMapTextBox"), Style)
        }

        ' StackPanel for "Max"
        Dim maxStackPanel As New StackPanel() With {
            .Orientation = Orientation.Vertical,
            .Margin = New Thickness(5, 0, 5, 0)
        }
        maxStackPanel.Children.Add(maxTextBlock)
        maxStackPanel.Children.Add(maxTextBox)

        'Color stacked vertically
        Dim colorTextBlock As New TextBlock() With {
            .Text = ("Color"),
            .Style = CType(FindResource("HeatMapHeaderLabel"), Style)
        }

        ' The button's Background is the row's color. GetRangesFromUI only accepts a
        ' SolidColorBrush here, so a row whose button holds another kind of brush is skipped until
        ' a color is picked.
        Dim colorButton As New Button() With {
            .Style = CType(FindResource("ColorButtonStyle"), Style)
        }
        ' The lambda captures this row's own button, so each picker writes only to the row that
        ' opened it.
        AddHandler colorButton.Click, Sub(s, ev)
                                          ' Create a new Theme_Colors window
                                          Dim colorPicker As New Theme_Colors()

                                          ' Subscribe to the selection event
                                          AddHandler colorPicker.ThemeColorSelected, Sub(selectedBrush)
                                                                                         colorButton.Background = selectedBrush
                                                                                     End Sub

                                          ' Setting Owner keeps the picker above this window;
                                          ' ShowDialog blocks until it closes, and every color
                                          ' chosen meanwhile is applied to the button.
                                          colorPicker.Owner = Me ' Set owner window
                                          colorPicker.ShowDialog() ' Show as a modal dialog
                                      End Sub

        ' StackPanel for "Color"
        Dim colorStackPanel As New StackPanel() With {
            .Orientation = Orientation.Vertical,
            .Margin = New Thickness(5, 0, 5, 0)
        }
        colorStackPanel.Children.Add(colorTextBlock)
        colorStackPanel.Children.Add(colorButton)


        Dim deleteButton As New Button() With {
            .Style = CType(FindResource("HeatMapMinusButton"), Style)
        }

        ' Create the Row StackPanel and its Views
        Dim rowPanel As New StackPanel() With {
            .Style = CType(FindResource("HeatMapRowPanel"), Style)
        }

        Dim rowBorder As New Border() With {
            .Style = CType(FindResource("HeatMapRowBorder"), Style)
        }

        ' Add children to the Row StackPanel
        rowPanel.Children.Add(rowNumber)          ' Row number
        rowPanel.Children.Add(minStackPanel)      ' Min Value
        rowPanel.Children.Add(maxStackPanel)      ' Max Value
        rowPanel.Children.Add(colorStackPanel)    ' Color
        rowPanel.Children.Add(deleteButton)          ' Delete button

        ' Set the row border Child to the row stack panel
        rowBorder.Child = rowPanel

        ' Add the border to the parent StackPanel
        RangeData.Children.Add(rowBorder)

        ' ✅ Handle Delete
        AddHandler deleteButton.Click, Sub(s, ev)
                                           ' The closure holds this row's border, so removing it
                                           ' deletes exactly that row; the remaining rows are then
                                           ' renumbered from 1 and rangeCounter follows.
                                           RangeData.Children.Remove(rowBorder)
                                           UpdateRangeNumbers()
                                       End Sub

    End Sub

    ''' <summary>
    ''' Range-mode apply: reads the current PowerPoint selection and hands it on; the selection type
    ''' checks happen in ApplyHeatmapToSelectedCells.
    ''' </summary>
    Private Sub Apply_Click(sender As Object, e As RoutedEventArgs) Handles Apply.Click
        Dim app As PowerPoint.Application = Globals.ThisAddIn.Application
        Dim selection As PowerPoint.Selection = app.ActiveWindow.Selection

        If selection Is Nothing Then
            MsgBox("Please select a table first.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' The window stays open when the ranges are invalid, so they can be corrected.
        If ApplyHeatmapToSelectedCells(selection) Then Me.Close()
    End Sub

    Private Sub UpdateRangeNumbers()
        Dim rowIndex As Integer = 1
        ' Each child of RangeData is cast to Border as built in AddRange_Click; only rows whose
        ' first child is a TextBlock get a number, so the count advances per labeled row. Example:
        ' deleting row 2 of rows 1, 2, 3 relabels the rest as 1, 2.
        For Each rowBorder As Border In RangeData.Children
            ' The StackPanel inside the Border
            Dim rowPanel As StackPanel = TryCast(rowBorder.Child, StackPanel)
            If rowPanel IsNot Nothing AndAlso rowPanel.Children.Count > 0 Then
                ' The first child of the rowPanel should be the number TextBlock
                Dim numberBlock As TextBlock = TryCast(rowPanel.Children(0), TextBlock)
                If numberBlock IsNot Nothing Then
                    numberBlock.Text = rowIndex.ToString()
                    rowIndex += 1
                End If
            End If
        Next

        ' Resyncs the counter to the number of rows so the next added row continues the sequence.
        rangeCounter = RangeData.Children.Count
    End Sub

    'Parses the User input min and max ranges to be used in applying the heatmap.
    Private Function GetRangesFromUI() As List(Of (Min As Double, Max As Double, Color As System.Drawing.Color))
        ' Returns Nothing on the first row with Min not below Max, or on any overlap, after
        ' showing a warning. It returns an empty list when no row has parseable numbers and a
        ' solid color; rows with blank or non-numeric Min or Max are dropped without a message.
        ' Parsing uses Double.TryParse with the current culture.
        Dim ranges As New List(Of (Min As Double, Max As Double, Color As System.Drawing.Color))()

        For Each rowBorder As Border In RangeData.Children
            Dim rowPanel As StackPanel = TryCast(rowBorder.Child, StackPanel)
            If rowPanel Is Nothing Then Continue For

            ' Locate controls by expected structure
            Dim minStack As StackPanel = TryCast(rowPanel.Children(1), StackPanel)
            Dim maxStack As StackPanel = TryCast(rowPanel.Children(2), StackPanel)
            Dim colorStack As StackPanel = TryCast(rowPanel.Children(3), StackPanel)

            ' Any of these may be Nothing if the row's layout differs; such rows are skipped by
            ' the check below.
            Dim minText As TextBox = TryCast(minStack.Children(1), TextBox)
            Dim maxText As TextBox = TryCast(maxStack.Children(1), TextBox)
            Dim colorButton As Button = TryCast(colorStack.Children(1), Button)

            If minText Is Nothing OrElse maxText Is Nothing OrElse colorButton Is Nothing Then Continue For

            Dim minVal As Double
            Dim maxVal As Double

            If Double.TryParse(minText.Text, minVal) AndAlso Double.TryParse(maxText.Text, maxVal) Then
                ' --- 1. Range Validation: Min must be strictly less than Max ---
                If minVal >= maxVal Then
                    MessageBox.Show($"Invalid range: Minimum value ({minVal}) cannot be greater than or equal to Maximum value ({maxVal}).",
                            "Invalid Range", MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return Nothing ' Stop processing and signal failure
                End If

                Dim brush = TryCast(colorButton.Background, System.Windows.Media.SolidColorBrush)

                If brush IsNot Nothing Then
                    ' Alpha is carried over, but the fill later uses only the red, green and blue
                    ' bytes.
                    Dim wpfColor = brush.Color

                    ' Explicitly cast bytes to Integer
                    Dim drawingColor As System.Drawing.Color = System.Drawing.Color.FromArgb(
                        CInt(wpfColor.A),
                        CInt(wpfColor.R),
                        CInt(wpfColor.G),
                        CInt(wpfColor.B))

                    ranges.Add((minVal, maxVal, drawingColor))
                End If
            End If
        Next

        ' --- 2. Overlap Validation ---
        If ranges.Count > 1 Then
            ' Sort ranges by Min to prepare for checking sequential overlaps
            ranges = ranges.OrderBy(Function(r) r.Min).ToList()

            ' After sorting, only neighbours need comparing: if each range ends before the next
            ' begins, no pair can overlap. Example: 0–10 and 11–20 pass, while 0–10 and 10–20 fail
            ' because 10 <= 10. A value such as 10.5 between two accepted ranges matches neither
            ' and is left unfilled.
            For i As Integer = 0 To ranges.Count - 2
                Dim currentRange = ranges(i)
                Dim nextRange = ranges(i + 1)

                ' Stricter Check: The Min of the next range must be strictly greater than the Max of the current range.
                ' If nextRange.Min is less than or equal to currentRange.Max, they overlap or share a boundary.
                If nextRange.Min <= currentRange.Max Then
                    ' The range numbers in this message are positions in the sorted list, which
                    ' can differ from the row labels when rows were entered out of order.
                    MessageBox.Show("Overlapping or touching ranges detected:" & Chr(13) & Chr(10) &
                                    $"Range {i + 1}: {currentRange.Min} - {currentRange.Max}" & Chr(13) & Chr(10) &
                                    $"Range {i + 2}: {nextRange.Min} - {nextRange.Max}" & Chr(13) & Chr(10) & Chr(13) & Chr(10) &
                                    "Ranges cannot overlap or share boundaries. Please ensure each range starts after the previous one ends.",
                            "Invalid Range", MessageBoxButton.OK, MessageBoxImage.Warning)
                    Return Nothing ' Stop processing and signal failure
                End If
            Next
        End If

        Return ranges
    End Function

    ' Returns False only when no valid range was read, so the caller keeps the window open.
    Private Function ApplyHeatmapToSelectedCells(selection As PowerPoint.Selection) As Boolean
        Try
            ' 1. Get Ranges (Handles Range Validation and Overlap Validation)
            Dim ranges = GetRangesFromUI()
            ' Both the Nothing result from failed validation and an empty list count as no valid
            ' range here.
            If ranges Is Nothing OrElse ranges.Count = 0 Then Return False

            ' 2. Handle Selected Shapes (Full Table Selection)
            If selection Is Nothing Then
                MsgBox("Nothing selected. Please select or highlight table cells.", MsgBoxStyle.Exclamation)
                Return True

            ElseIf selection.Type = PowerPoint.PpSelectionType.ppSelectionShapes Then

                ' Whole-table selection: every selected shape holding a table is colored across
                ' all its cells, with no token filter.
                Dim totalColored As Integer = 0
                For Each shp As PowerPoint.Shape In selection.ShapeRange
                    If shp.HasTable Then
                        Dim wholeTable = shp.Table
                        ' For whole-shape selection, applyHeatmapToTableCells is called with selTokens = Nothing
                        totalColored += ApplyHeatmapToTableCells(wholeTable, ranges)
                    End If
                Next
                Return True

                ' 3. Handle Highlighted Text
            ElseIf selection.Type = PowerPoint.PpSelectionType.ppSelectionText Then

                ' Text selection: the highlighted text is broken into whitespace-separated tokens,
                ' compared case-insensitively.
                Dim selText As String = selection.TextRange.Text

                ' --- 3. Empty Selection Check ---
                If String.IsNullOrWhiteSpace(selText) Then
                    MsgBox("No text found in selection. Make sure you highlight the cells' text.", MsgBoxStyle.Exclamation)
                    Return True
                End If

                ' Build token dictionary (tokens preserved)
                Dim selTokens As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                ' Example: highlighting cells showing 12 and 45 yields the tokens 12 and 45.
                ' Matching is by text, not by cell position, so any cell in the table whose whole
                ' trimmed text equals one of the tokens is considered, even outside the highlight.
                Dim parts = Regex.Split(selText, "\s+")
                For Each ptRaw In parts
                    If Not String.IsNullOrWhiteSpace(ptRaw) Then selTokens.Add(ptRaw.Trim())
                Next

                Dim totalColored As Integer = 0

                ' Apply to whole shapes, but use token matching to avoid full numeric uniformity
                For Each shp As PowerPoint.Shape In selection.ShapeRange
                    If shp.HasTable Then
                        Dim wholeTable = shp.Table
                        totalColored += ApplyHeatmapToTableCells(wholeTable, ranges, selTokens)
                    End If
                Next
            Else
                ' --- 4. Invalid Selection Type ---
                MsgBox("Please highlight table text (drag across cells) or select the whole table.", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            ' --- General Error/Invalid Input Catch ---
            MsgBox("Invalid or overlapping ranges detected between ranges")
        End Try
        ' Reached by the text, unsupported-type and exception branches, so the window closes after
        ' those messages as well.
        Return True
    End Function

    ''' <summary>
    ''' Walks every cell of the table row by row (indices start at 1) and fills each cell whose
    ''' trimmed text parses as a number inside a range; both bounds are inclusive and the first
    ''' matching range wins, which after validation is the only one. When selTokens is given, a cell
    ''' must first match a token exactly. Returns how many cells were filled; a cell whose fill
    ''' fails is written to the debug output and not counted.
    ''' </summary>
    Private Function ApplyHeatmapToTableCells(tbl As PowerPoint.Table, ranges As List(Of (Min As Double, Max As Double, Color As System.Drawing.Color)), Optional selTokens As HashSet(Of String) = Nothing) As Integer
        Dim coloredCount As Integer = 0

        For r = 1 To tbl.Rows.Count
            For c = 1 To tbl.Columns.Count
                Dim cell As PowerPoint.Cell = tbl.Cell(r, c)
                If Not cell.Shape.HasTextFrame Then Continue For

                Dim txt = cell.Shape.TextFrame.TextRange.Text.Trim()
                If String.IsNullOrEmpty(txt) Then Continue For

                If selTokens IsNot Nothing Then
                    If Not selTokens.Contains(txt) Then Continue For
                End If

                Dim value As Double
                ' Parsed with the current culture only, unlike Apply2_Click, which also tries the
                ' invariant culture.
                If Not Double.TryParse(txt, value) Then Continue For

                For Each rng In ranges
                    If value >= rng.Min AndAlso value <= rng.Max Then
                        Try
                            cell.Shape.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                            cell.Shape.Fill.Solid()
                            cell.Shape.Fill.ForeColor.RGB = ColorToRgbLong(rng.Color)
                            ' Transparency 0 makes the fill fully opaque.
                            cell.Shape.Fill.Transparency = 0.0
                            coloredCount += 1
                        Catch ex As Exception
                            Debug.Print($"Error coloring cell: {ex.Message}")
                        End Try
                        Exit For
                    End If
                Next
            Next
        Next

        Return coloredCount
    End Function

    ''' <summary>
    ''' Switches between two-color and three-color gradients by the item's text. Hiding Mid is what
    ''' makes UpdateGradientPreview and Apply2_Click use only Low and High. Text containing neither
    ''' phrase leaves the visibility unchanged.
    ''' </summary>
    Private Sub cmbTranslate_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim selectedItem = TryCast(cmbTranslate.SelectedItem, ComboBoxItem)
        If selectedItem Is Nothing Then Return
        Dim selectedText = selectedItem.Content.ToString()
        ' This can fire during XAML loading, before Mid and MidLabel are assigned.
        If Mid Is Nothing OrElse MidLabel Is Nothing Then Return

        ' Show/hide mid button based on selection
        If selectedText.Contains("2-color") Then
            Mid.Visibility = Visibility.Collapsed
            MidLabel.Visibility = Visibility.Collapsed
        ElseIf selectedText.Contains("3-color") Then
            Mid.Visibility = Visibility.Visible
            MidLabel.Visibility = Visibility.Visible
        End If
        UpdateGradientPreview()
    End Sub

    ''' <summary>
    ''' Receives each color picked in the gradient picker; both the button background and the stored
    ''' color are updated, so the preview and Apply2_Click see the change. An unexpected
    ''' ActiveColorTarget value changes nothing but still refreshes the preview.
    ''' </summary>
    Private Sub OnThemeColorSelected(selectedBrush As Media.SolidColorBrush)
        Select Case ActiveColorTarget
            Case "Low"
                Low.Background = selectedBrush
                LowColor = selectedBrush.Color
            Case "Mid"
                Mid.Background = selectedBrush
                MidColor = selectedBrush.Color
            Case "High"
                High.Background = selectedBrush
                HighColor = selectedBrush.Color
        End Select
        UpdateGradientPreview()
    End Sub

    ''' <summary>
    ''' Paints the three gradient buttons with the default colors, then draws the preview and picks
    ''' the starting panel once every named element exists.
    ''' </summary>
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' Set default backgrounds
        Low.Background = New Media.SolidColorBrush(LowColor)
        Mid.Background = New Media.SolidColorBrush(MidColor)
        High.Background = New Media.SolidColorBrush(HighColor)
        UpdateGradientPreview()
        UpdateModeVisibility()
    End Sub

    Private Sub Low_Click(sender As Object, e As RoutedEventArgs)
        ActiveColorTarget = "Low"
        OpenThemeColorPicker()
    End Sub

    Private Sub Mid_Click(sender As Object, e As RoutedEventArgs)
        ActiveColorTarget = "Mid"
        OpenThemeColorPicker()
    End Sub

    Private Sub High_Click(sender As Object, e As RoutedEventArgs)
        ActiveColorTarget = "High"
        OpenThemeColorPicker()
    End Sub

    ''' <summary>
    ''' The handler is attached for the life of the dialog only: ShowDialog blocks until the picker
    ''' closes, so RemoveHandler runs afterward and this window drops its subscription once the
    ''' picker is done.
    ''' </summary>
    Private Sub OpenThemeColorPicker()
        Dim colorPicker As New Theme_Colors()
        AddHandler colorPicker.ThemeColorSelected, AddressOf OnThemeColorSelected
        colorPicker.Owner = Me
        colorPicker.ShowDialog()
        RemoveHandler colorPicker.ThemeColorSelected, AddressOf OnThemeColorSelected
    End Sub

    ''' <summary>
    ''' Draws a horizontal left-to-right gradient. With Mid visible, the stops are Low at 0, Mid at
    ''' 0.5 and High at 1, which matches the two-segment blend in Apply2_Click; otherwise Low runs
    ''' straight to High.
    ''' </summary>
    Private Sub UpdateGradientPreview()
        Dim gradientBrush As New Media.LinearGradientBrush()
        gradientBrush.StartPoint = New Point(0, 0.5)
        gradientBrush.EndPoint = New Point(1, 0.5)

        If Mid.Visibility = Visibility.Visible Then
            gradientBrush.GradientStops.Add(New Media.GradientStop(LowColor, 0))
            gradientBrush.GradientStops.Add(New Media.GradientStop(MidColor, 0.5))
            gradientBrush.GradientStops.Add(New Media.GradientStop(HighColor, 1))
        Else
            gradientBrush.GradientStops.Add(New Media.GradientStop(LowColor, 0))
            gradientBrush.GradientStops.Add(New Media.GradientStop(HighColor, 1))
        End If

        GradientPreview.Background = gradientBrush
    End Sub

    Private Sub Cancel_Click(sender As Object, e As RoutedEventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub Border_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' Checking the button first avoids the exception DragMove raises when the left button is
        ' not pressed.
        If e.LeftButton = Input.MouseButtonState.Pressed Then DragMove()
    End Sub

    ''' <summary>
    ''' Gradient-mode apply. A first pass collects every numeric cell of every selected table with
    ''' its value; the minimum and maximum across all of them set the scale, so several selected
    ''' tables share one scale. A second pass maps each cell's value to a color, fills the cell,
    ''' then reports how many cells changed.
    ''' </summary>
    Private Sub Apply2_Click(sender As Object, e As RoutedEventArgs) Handles Apply2.Click
        Dim app As PowerPoint.Application = Globals.ThisAddIn.Application
        If app Is Nothing OrElse app.ActiveWindow Is Nothing Then
            MsgBox("PowerPoint is not available or there is no active window.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim selection As PowerPoint.Selection = Nothing
        Try
            selection = app.ActiveWindow.Selection
        Catch ex As Exception
            MsgBox("Unable to get selection: " & ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try

        ' ShapeRange throws when nothing or only slides are selected, so those are checked first.
        If selection Is Nothing OrElse selection.Type = PowerPoint.PpSelectionType.ppSelectionNone OrElse selection.Type = PowerPoint.PpSelectionType.ppSelectionSlides OrElse selection.ShapeRange Is Nothing OrElse selection.ShapeRange.Count = 0 Then
            MsgBox("Please select a table first.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Try
            ' Collect numeric matches
            Dim numericValues As New List(Of Double)
            Dim numericCells As New List(Of PowerPoint.Cell)

            For Each shp As PowerPoint.Shape In selection.ShapeRange
                If shp Is Nothing Then Continue For
                If shp.HasTable = MsoTriState.msoTrue OrElse shp.HasTable Then
                    Dim tbl As PowerPoint.Table = Nothing
                    Try
                        tbl = shp.Table
                    Catch
                        Continue For
                    End Try
                    If tbl Is Nothing Then Continue For

                    ' Each cell fetch is guarded, so a cell that cannot be read is skipped rather
                    ' than aborting the whole pass.
                    Dim rowCount As Integer = tbl.Rows.Count

                    For r As Integer = 1 To rowCount
                        Dim colCount As Integer = tbl.Columns.Count
                        For c As Integer = 1 To colCount
                            Dim cell As PowerPoint.Cell = Nothing
                            Try
                                cell = tbl.Cell(r, c)
                            Catch
                                Continue For
                            End Try
                            If cell Is Nothing OrElse cell.Shape Is Nothing Then Continue For
                            If Not cell.Shape.HasTextFrame Then Continue For

                            Dim txt As String = cell.Shape.TextFrame.TextRange.Text.Trim()
                            If String.IsNullOrEmpty(txt) Then Continue For

                            Dim d As Double
                            ' A value is accepted if it parses in the current culture or, failing
                            ' that, in the invariant culture; NumberStyles.Any also allows
                            ' currency symbols, thousands separators, exponents and parentheses.
                            If Double.TryParse(txt, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, d) OrElse
                           Double.TryParse(txt, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then
                                numericValues.Add(d)
                                numericCells.Add(cell)
                            End If
                        Next
                    Next
                End If
            Next

            ' Stops before touching any fill when the selection holds no numbers.
            If numericValues.Count = 0 Then
                MsgBox("No numeric values found in table(s).", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim minVal As Double = numericValues.Min()
            Dim maxVal As Double = numericValues.Max()

            Dim modifiedCount As Integer = 0

            ' Pre-convert UI colors to System.Drawing.Color once
            Dim lowDrawing As System.Drawing.Color = MediaToDrawingColor(LowColor)
            Dim highDrawing As System.Drawing.Color = MediaToDrawingColor(HighColor)
            Dim midDrawing As System.Drawing.Color = MediaToDrawingColor(MidColor)

            ' Apply gradient fills in one pass
            For Each cell As PowerPoint.Cell In numericCells
                If cell Is Nothing OrElse cell.Shape Is Nothing Then Continue For
                If Not cell.Shape.HasTextFrame Then Continue For

                ' The text is read and parsed again from the cell, in the same culture order as
                ' the first pass, so the value matches the one used for the minimum and maximum.
                Dim txt As String = cell.Shape.TextFrame.TextRange.Text.Trim()
                Dim d As Double
                ' parse again (fast) to get numeric value for this particular cell
                If Not Double.TryParse(txt, Globalization.NumberStyles.Any, Globalization.CultureInfo.CurrentCulture, d) AndAlso
               Not Double.TryParse(txt, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then
                    Continue For
                End If

                ' Compute normalized t in [0,1]
                Dim t As Double
                ' Example: values 10, 20 and 30 give min 10 and max 30, so 15 maps to t = 0.25 and
                ' 30 to t = 1. When every value is equal, the spread is zero, so t is fixed at 0.5
                ' instead of dividing by zero, giving the middle color.
                If maxVal = minVal Then
                    t = 0.5
                Else
                    t = (d - minVal) / (maxVal - minVal)
                End If

                ' Clamp and handle possible numeric issues
                If Double.IsNaN(t) OrElse Double.IsInfinity(t) Then t = 0.5
                If t < 0.0 Then t = 0.0
                If t > 1.0 Then t = 1.0

                ' Interpolate color
                Dim baseColor As System.Drawing.Color
                ' With three colors, the scale is split in half and each half is stretched back to
                ' 0..1. Example: t = 0.25 blends Low and Mid at 0.5, t = 0.5 gives Mid exactly,
                ' and t = 0.75 blends Mid and High at 0.5. With the defaults, t = 0.25 gives red
                ' 255, green 128, blue 0, since 127.5 is rounded to the even 128.
                If Mid.Visibility = Visibility.Visible Then
                    If t < 0.5 Then
                        baseColor = LerpColor(lowDrawing, midDrawing, t * 2.0)
                    Else
                        baseColor = LerpColor(midDrawing, highDrawing, (t - 0.5) * 2.0)
                    End If
                Else
                    baseColor = LerpColor(lowDrawing, highDrawing, t)
                End If

                ' Apply to cell using ToPptRgb
                With cell.Shape.Fill
                    ' The fill is made visible and solid before the color is set, so the cell
                    ' shows one flat color.
                    .Visible = MsoTriState.msoTrue
                    .Solid()
                    .ForeColor.RGB = ToPptRgb(baseColor)
                    .Transparency = 0.0F
                End With

                modifiedCount += 1
            Next

            MsgBox($"{modifiedCount} cell(s) updated.", MsgBoxStyle.Information)

        Catch ex As Exception
            ' ex.ToString puts the full exception text, stack trace included, into the message
            ' box.
            MsgBox("Error applying conditional formatting: " & ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Copies all four channels, alpha included; LerpColor later sets alpha to 255 regardless.
    ''' </summary>
    Private Function MediaToDrawingColor(mcol As System.Windows.Media.Color) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(mcol.A, mcol.R, mcol.G, mcol.B)
    End Function

    ''' <summary>
    ''' Bounds value to min..max; min is tested first, so if min exceeds max the result is min.
    ''' </summary>
    Private Function Clamp(value As Integer, min As Integer, max As Integer) As Integer
        If value < min Then Return min
        If value > max Then Return max
        Return value
    End Function

    ''' <summary>
    ''' Linear blend of the red, green and blue channels: t = 0 gives c1, t = 1 gives c2, and a NaN
    ''' or infinite t falls back to c1. Each channel is rounded with Math.Round's default to-even
    ''' rule and kept within 0..255; the result is always opaque.
    ''' </summary>
    Private Function LerpColor(c1 As System.Drawing.Color, c2 As System.Drawing.Color, t As Double) As System.Drawing.Color
        ' clamp t to [0,1]
        If Double.IsNaN(t) OrElse Double.IsInfinity(t) Then t = 0.0
        If t < 0.0 Then t = 0.0
        If t > 1.0 Then t = 1.0

        Dim r As Double = c1.R + (CDbl(c2.R) - CDbl(c1.R)) * t
        Dim g As Double = c1.G + (CDbl(c2.G) - CDbl(c1.G)) * t
        Dim b As Double = c1.B + (CDbl(c2.B) - CDbl(c1.B)) * t

        ' Round & clamp
        Dim ri As Integer = Math.Min(255, Math.Max(0, Convert.ToInt32(Math.Round(r))))
        Dim gi As Integer = Math.Min(255, Math.Max(0, Convert.ToInt32(Math.Round(g))))
        Dim bi As Integer = Math.Min(255, Math.Max(0, Convert.ToInt32(Math.Round(b))))

        Return System.Drawing.Color.FromArgb(255, ri, gi, bi)
    End Function

    ''' <summary>
    ''' Packs the color as PowerPoint's RGB integer, with red in the low byte, green in the middle
    ''' and blue in the high byte. Example: red 255, green 128, blue 0 gives 255 + 128*256 = 33023.
    ''' The mask keeps the value within 24 bits, so alpha never reaches it.
    ''' </summary>
    Private Function ToPptRgb(col As System.Drawing.Color) As Integer
        Dim r As Long = Math.Max(0, Math.Min(255, CLng(col.R)))
        Dim g As Long = Math.Max(0, Math.Min(255, CLng(col.G)))
        Dim b As Long = Math.Max(0, Math.Min(255, CLng(col.B)))

        Dim rgbLong As Long = (r) Or (g << 8) Or (b << 16)
        Return CInt(rgbLong And &HFFFFFF)
    End Function

    ''' <summary>
    ''' Produces the same packing as ToPptRgb without the clamping or mask; each channel is a byte,
    ''' so the result stays within 24 bits.
    ''' </summary>
    Private Function ColorToRgbLong(col As System.Drawing.Color) As Integer
        ' PowerPoint/VBA expects BGR for ForeColor.RGB: &HBBGGRR
        Return (CInt(col.R)) Or (CInt(col.G) << 8) Or (CInt(col.B) << 16)
    End Function

    ''' <summary>
    ''' Closes the window from the gradient panel; nothing is written to the slides unless an apply
    ''' handler has run.
    ''' </summary>
    Private Sub Cancel2_Click(sender As Object, e As RoutedEventArgs) Handles Cancel2.Click
        Me.Close()
    End Sub
End Class
