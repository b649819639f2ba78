Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Microsoft.Office.Interop.PowerPoint
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Dialog that sets the inner text margins of the selected shapes or table cells. Values are
''' entered in centimetres, one for all sides or one per side, and converted to points when OK is
''' clicked.
''' </summary>
Public Class SetMargin
    ''' <summary>
    ''' This closes the dialog without touching any shapes.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        ' Code to close the window
        Me.Close()
    End Sub

    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As MouseButtonEventArgs)
        ' The window has no title bar (WindowStyle None), so pressing the left button on the grid
        ' is the only way to move it. DragMove throws for any other button.
        If e.LeftButton = MouseButtonState.Pressed Then Me.DragMove() ' Allows window to be dragged by clicking on it
    End Sub

    Private Sub AllIncrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        ' Text that does not parse leaves the box unchanged. The result is rounded to one decimal,
        ' so 0.04 becomes 0.14 and shows as "0.1". Parsing and "0.0" formatting both use the
        ' current culture, so the decimal separator round-trips.
        If Double.TryParse(TxtBox_AllMargin.Text, currentValue) Then
            TxtBox_AllMargin.Text = (currentValue + 0.1).ToString("0.0") ' Increase by 0.1 and format
        Else
            Return
        End If
    End Sub

    Private Sub AllDecrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        If Double.TryParse(TxtBox_AllMargin.Text, currentValue) Then
            ' There is no lower bound here, so stepping down from "0.0" gives "-0.1".
            TxtBox_AllMargin.Text = (currentValue - 0.1).ToString("0.0") ' Decrease by 0.1 and format
        Else
            Return
        End If
    End Sub

    Private Sub LeftIncrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        If Double.TryParse(TxtBox_Left.Text, currentValue) Then
            TxtBox_Left.Text = (currentValue + 0.1).ToString("0.0") ' Increase by 0.1 and format
        Else
            Return
        End If
    End Sub

    Private Sub LeftDecrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        If Double.TryParse(TxtBox_Left.Text, currentValue) Then
            TxtBox_Left.Text = (currentValue - 0.1).ToString("0.0") ' Decrease by 0.1 and format
        Else
            Return
        End If
    End Sub

    Private Sub RightIncrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        If Double.TryParse(TxtBox_Right.Text, currentValue) Then
            TxtBox_Right.Text = (currentValue + 0.1).ToString("0.0") ' Increase by 0.1 and format
        Else
            Return
        End If
    End Sub

    Private Sub RightDecrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        If Double.TryParse(TxtBox_Right.Text, currentValue) Then
            TxtBox_Right.Text = (currentValue - 0.1).ToString("0.0") ' Decrease by 0.1 and format
        Else
            Return
        End If
    End Sub

    Private Sub TopIncrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        If Double.TryParse(TxtBox_Top.Text, currentValue) Then
            TxtBox_Top.Text = (currentValue + 0.1).ToString("0.0") ' Increase by 0.1 and format
        Else
            Return
        End If
    End Sub

    Private Sub TopDecrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        If Double.TryParse(TxtBox_Top.Text, currentValue) Then
            TxtBox_Top.Text = (currentValue - 0.1).ToString("0.0") ' Decrease by 0.1 and format
        Else
            Return
        End If
    End Sub

    Private Sub BottomIncrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        If Double.TryParse(TxtBox_Bottom.Text, currentValue) Then
            TxtBox_Bottom.Text = (currentValue + 0.1).ToString("0.0") ' Increase by 0.1 and format
        Else
            Return
        End If
    End Sub

    Private Sub BottomDecrease_Click(sender As Object, e As RoutedEventArgs)
        ' Try to parse the current value as double
        Dim currentValue As Double
        If Double.TryParse(TxtBox_Bottom.Text, currentValue) Then
            TxtBox_Bottom.Text = (currentValue - 0.1).ToString("0.0") ' Decrease by 0.1 and format
        Else
            Return
        End If
    End Sub


    Private Sub OKButton_Click(sender As Object, e As RoutedEventArgs) Handles OKButton.Click
        ' Code to handle the OK button click
        Dim allMargins As Single = 0
        ' These defaults matter only if neither radio button is checked. In that case all four
        ' margins stay 0 and every margin of the selection is set to zero.
        Dim leftMargins As Single = 0
        Dim topMargins As Single = 0
        Dim bottomMargins As Single = 0
        Dim rightMargins As Single = 0

        ' Determine which margins should be set
        If RbAllMargins.IsChecked = True Then
            If Not Single.TryParse(TxtBox_AllMargin.Text, allMargins) Then
                MessageBox.Show("Please enter a valid number for all margins in cm.", "Invalid Input", MessageBoxButton.OK, MessageBoxImage.Warning)
                ' An invalid entry returns here and keeps the dialog open so the user can correct
                ' it. Every other path falls through to the Close at the end, including the
                ' no-selection and no-slide errors.
                Return
            End If
            ' Set all specific margins to the value of allMargins
            leftMargins = allMargins
            topMargins = allMargins
            bottomMargins = allMargins
            rightMargins = allMargins
        ElseIf RbIndividualMargins.IsChecked = True Then
            ' OrElse stops at the first field that fails to parse. Return then throws away any
            ' values already parsed, so nothing is applied unless all four fields are valid.
            If Not Single.TryParse(TxtBox_Left.Text, leftMargins) OrElse Not Single.TryParse(TxtBox_Top.Text, topMargins) OrElse Not Single.TryParse(TxtBox_Bottom.Text, bottomMargins) OrElse Not Single.TryParse(TxtBox_Right.Text, rightMargins) Then
                MessageBox.Show("Please enter valid numbers for all text margins in cm.", "Invalid Input", MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            End If
        End If

        ' Convert cm to points (1 cm = 28.3465 points)
        Dim leftMarginConvert As Single = leftMargins * 28.3465
        ' Margins are in points, so each value is multiplied by 72 / 2.54, about 28.3465. For
        ' example, 0.5 cm becomes about 14.17 pt and 1 cm becomes 28.35 pt.
        Dim topMarginConvert As Single = topMargins * 28.3465
        Dim bottomMarginConvert As Single = bottomMargins * 28.3465
        Dim rightMarginConvert As Single = rightMargins * 28.3465

        ' Get the Application and determine the view type
        Dim Application = Globals.ThisAddIn.Application
        Dim viewType = Application.ActiveWindow.ViewType
        Dim shapesChangedCount As Integer = 0

        ' Set text margins in Slide Master view
        If viewType = PpViewType.ppViewSlideMaster Then
            Dim slideMaster As Master = Application.ActivePresentation.SlideMaster
            ' ShapeRange throws when nothing or only slides are selected, so that case gives Nothing.
            Dim selectedShapesInMaster = If(Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionNone OrElse Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides, Nothing, Application.ActiveWindow.Selection.ShapeRange)
            If selectedShapesInMaster IsNot Nothing AndAlso selectedShapesInMaster.Count > 0 Then
                For Each shp As Shape In selectedShapesInMaster
                    ' Check if the shape is a table
                    If shp.HasTable = Microsoft.Office.Core.MsoTriState.msoTrue Then
                        Dim tbl As PowerPoint.Table = shp.Table
                        ' Cell indices start at 1. Only the cells whose Selected flag is set get
                        ' new margins, and each such cell adds one to the count.
                        For row As Integer = 1 To tbl.Rows.Count
                            For col As Integer = 1 To tbl.Columns.Count
                                Dim tableCell As PowerPoint.Cell = tbl.Cell(row, col)
                                If tableCell.Selected Then
                                    ' Set the text margins for the selected cell
                                    With tableCell.Shape.TextFrame
                                        .MarginLeft = leftMarginConvert
                                        .MarginTop = topMarginConvert
                                        .MarginBottom = bottomMarginConvert
                                        .MarginRight = rightMarginConvert
                                    End With
                                    shapesChangedCount += 1
                                End If
                            Next
                        Next
                    ElseIf shp.HasTextFrame = Microsoft.Office.Core.MsoTriState.msoTrue Then
                        ' Set margins for regular shapes
                        With shp.TextFrame
                            .MarginLeft = leftMarginConvert
                            .MarginTop = topMarginConvert
                            .MarginBottom = bottomMarginConvert
                            .MarginRight = rightMarginConvert
                        End With
                        shapesChangedCount += 1
                    End If
                Next
            Else
                MessageBox.Show("No shape is selected in the Slide Master. Please select at least one shape or table cell.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If
        Else
            ' Set text margins in any other view
            Dim slide = Application.ActiveWindow.View.Slide

            ' Normal view needs an active slide. Slide-master view skips this check and works only
            ' from the selection.
            If slide IsNot Nothing Then
                ' Use ShapeRange to get selected shapes; it throws when nothing or only slides are
                ' selected, so that case gives Nothing.
                Dim selectedShapes = If(Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionNone OrElse Application.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides, Nothing, Application.ActiveWindow.Selection.ShapeRange)

                If selectedShapes IsNot Nothing AndAlso selectedShapes.Count > 0 Then
                    ' Loop through each selected shape
                    For Each shp As Shape In selectedShapes
                        ' Check if the shape is a table
                        If shp.HasTable = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            Dim tbl As PowerPoint.Table = shp.Table
                            For row As Integer = 1 To tbl.Rows.Count
                                For col As Integer = 1 To tbl.Columns.Count
                                    Dim tableCell As PowerPoint.Cell = tbl.Cell(row, col)
                                    If tableCell.Selected Then
                                        ' Set the text margins for the selected cell
                                        With tableCell.Shape.TextFrame
                                            .MarginLeft = leftMarginConvert
                                            .MarginTop = topMarginConvert
                                            .MarginBottom = bottomMarginConvert
                                            .MarginRight = rightMarginConvert
                                        End With
                                        shapesChangedCount += 1
                                    End If
                                Next
                            Next
                        ElseIf shp.HasTextFrame = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            ' Set margins for regular shapes
                            With shp.TextFrame
                                .MarginLeft = leftMarginConvert
                                .MarginTop = topMarginConvert
                                .MarginBottom = bottomMarginConvert
                                .MarginRight = rightMarginConvert
                            End With
                            shapesChangedCount += 1
                        End If
                    Next
                Else
                    MessageBox.Show("No shape is selected. Please select at least one shape or table cell to update the text margins.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
                End If
            Else
                MessageBox.Show("No active slide found.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End If

        End If

        ' Close the window after handling the click
        Me.Close()
    End Sub

    ' Event handler for when the TextBox receives focus
    Private Sub TextBox_GotFocus(sender As Object, e As RoutedEventArgs)
        Dim txtBox As TextBox = TryCast(sender, TextBox)
        ' Only the exact text "0" is cleared, so typing replaces the default. A value such as
        ' "0.0" from the step buttons is left as it is.
        If txtBox IsNot Nothing AndAlso txtBox.Text = "0" Then
            txtBox.Text = String.Empty ' Clear the text box if it currently contains "0"
        End If
    End Sub

    ' Event handler for when the TextBox loses focus
    Private Sub TextBox_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim txtBox As TextBox = TryCast(sender, TextBox)
        ' Putting back "0" keeps an emptied or whitespace-only box parseable. Without it, the step
        ' buttons would do nothing and OK would reject the entry.
        If txtBox IsNot Nothing AndAlso String.IsNullOrWhiteSpace(txtBox.Text) Then
            txtBox.Text = "0" ' Reset the text box to "0" if empty
        End If
    End Sub

    ''' <summary>
    ''' Focusing this box on load also runs TextBox_GotFocus, so the initial "0" is cleared and the
    ''' user can type straight away.
    ''' </summary>
    Private Sub TxtBox_AllMargin_Loaded(sender As Object, e As RoutedEventArgs)
        ' Set focus to the text box
        TxtBox_AllMargin.Focus()
    End Sub

End Class
