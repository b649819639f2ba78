' A WPF dialog in a PowerPoint add-in that turns the first selected shape into a grid of rows and
' columns. On OK it reads the counts and the vertical and horizontal gaps, which are typed in cm
' and converted to points. It then either places copies at fixed steps from the original or splits
' the original's area into equal tiles and hides it. Arrow buttons step the gap boxes by 0.1 cm,
' focus handlers swap between an empty box and "0", and the dialog closes after OK whether or not
' the action succeeded.
Imports System.Windows
Imports System.Windows.Controls

Imports Newtonsoft.Json.Bson

Imports MySql.Data.MySqlClient
Imports Microsoft.Office.Interop.PowerPoint
Public Class Multiply

    ''' <summary>
    ''' Closes the dialog without changing the slide.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    Private Sub Grid_MouseDown(sender As Object, e As Input.MouseButtonEventArgs)
        ' DragMove throws unless the left button is down.
        If e.LeftButton = Input.MouseButtonState.Pressed Then Me.DragMove()
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As RoutedEventArgs) Handles BtnOK.Click
        Try
            ' Ensure a shape is selected
            Dim PPTApp As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
            ' Only a shape selection goes on; if several shapes are selected, ShapeRange(1) keeps
            ' just the first.
            If PPTApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
                Dim selectedShape As Shape = PPTApp.ActiveWindow.Selection.ShapeRange(1)

                ' Retrieve rows, columns, vertical, and horizontal values
                Dim rows As Integer = Integer.Parse(RowsTextbox.Text)
                Dim columns As Integer = Integer.Parse(ColumnsTextbox.Text)

                ' Retrieve and process vertical and horizontal text
                Dim verticalText As String = VerticalTextbox.Text.Replace(" cm", "").Trim()
                Dim horizontalText As String = HorizontalTextbox.Text.Replace(" cm", "").Trim()
                ' Uses 28.35 points per cm, so "0.5 cm" becomes 0.5 * 28.35 = 14.175 points. Only
                ' " cm" with a leading space is stripped, so "0.5cm" fails to parse.
                Dim vertical As Single = Single.Parse(verticalText) * 28.35  ' Convert to points
                Dim horizontal As Single = Single.Parse(horizontalText) * 28.35  ' Convert to points

                ' Determine view type
                Dim viewType As PpViewType = PPTApp.ActiveWindow.ViewType

                ' Get the starting position of the shape
                Dim startLeft As Single = selectedShape.Left
                Dim startTop As Single = selectedShape.Top

                ' Handle radio button actions: Multiply Shape or Divide Shape
                If MultiplyShape.IsChecked Then
                    ' Multiply Shape: Duplication logic
                    For row As Integer = 0 To rows - 1
                        For col As Integer = 0 To columns - 1
                            ' The original fills cell (0,0), so a 2 x 3 grid makes 5 copies. A
                            ' count of zero or less makes none.
                            If row = 0 AndAlso col = 0 Then Continue For ' Skip the original shape

                            ' Each step is the shape size plus the gap: with a width of 100 and a
                            ' gap of 14.175, column 2 sits at startLeft + 228.35.
                            Dim newLeft As Single = startLeft + col * (selectedShape.Width + horizontal)
                            Dim newTop As Single = startTop + row * (selectedShape.Height + vertical)

                            ' Duplicate the shape and position it
                            Dim newShape As Shape = selectedShape.Duplicate()(1)
                            newShape.Left = newLeft
                            newShape.Top = newTop
                        Next
                    Next
                ElseIf DivideShape.IsChecked AndAlso (rows < 1 OrElse columns < 1) Then
                    ' Dividing by zero rows or columns would make no copies yet hide the original.
                    MsgBox("Please enter at least 1 row and 1 column to divide the shape.", MsgBoxStyle.Information, "Information")
                ElseIf DivideShape.IsChecked Then
                    ' Divide Shape: Resize the original shape
                    Dim originalWidth As Single = selectedShape.Width
                    Dim originalHeight As Single = selectedShape.Height

                    ' Adjust the original shape size
                    Dim newWidth As Single = (originalWidth - (columns - 1) * horizontal) / columns
                    Dim newHeight As Single = (originalHeight - (rows - 1) * vertical) / rows

                    ' Loop through rows and columns for duplication and resize
                    For row As Integer = 0 To rows - 1
                        For col As Integer = 0 To columns - 1
                            ' Calculate the position for each duplicate
                            Dim newLeft As Single = startLeft + col * (newWidth + horizontal)
                            Dim newTop As Single = startTop + row * (newHeight + vertical)

                            ' Duplicate the selected shape
                            Dim newShape = selectedShape.Duplicate()(1)

                            ' Resize and reposition the duplicated shape
                            newShape.Width = newWidth
                            newShape.Height = newHeight
                            newShape.Left = newLeft
                            newShape.Top = newTop
                        Next
                    Next

                    ' Hide the original shape after division
                    selectedShape.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                Else
                    ' Reached when neither radio button is checked.
                    MsgBox("Please select an action (Multiply Shape or Divide Shape).", MsgBoxStyle.Information, "Information")
                End If
            Else
                MsgBox("Please select a shape to apply the action.", MsgBoxStyle.Critical, "Error")
            End If

        Catch ex As Exception
            ' Covers parse failures and errors from PowerPoint calls alike, then falls through to
            ' Close.
            MsgBox($"An error occurred: {ex.Message}", MsgBoxStyle.Critical, "Error")
        End Try

        ' Close the form after processing
        Me.Close()
    End Sub



    ''' <summary>
    ''' Unparseable text is left as it is, so the click does nothing. Otherwise the value is
    ''' rewritten with one decimal and " cm", so "1 cm" becomes "1.1 cm".
    ''' </summary>
    Private Sub VIncrease_Click(sender As Object, e As RoutedEventArgs) Handles VIncrease.Click
        Dim verticalText As String = VerticalTextbox.Text.Replace(" cm", "").Trim()
        Dim verticalValue As Double
        If Double.TryParse(verticalText, verticalValue) Then
            verticalValue += 0.1 ' Increment value
            VerticalTextbox.Text = verticalValue.ToString("0.0") & " cm"
        End If
    End Sub

    ''' <summary>
    ''' Has no lower bound: "0.0 cm" becomes "-0.1 cm", and a negative gap makes the tiles overlap.
    ''' </summary>
    Private Sub Vdecrease_Click(sender As Object, e As RoutedEventArgs) Handles Vdecrease.Click
        Dim verticalText As String = VerticalTextbox.Text.Replace(" cm", "").Trim()
        Dim verticalValue As Double
        If Double.TryParse(verticalText, verticalValue) Then
            verticalValue -= 0.1 ' Decrement value
            VerticalTextbox.Text = verticalValue.ToString("0.0") & " cm"
        End If
    End Sub

    Private Sub HIncrease_Click(sender As Object, e As RoutedEventArgs) Handles HIncrease.Click
        Dim horizontalText As String = HorizontalTextbox.Text.Replace(" cm", "").Trim()
        Dim horizontalValue As Double
        If Double.TryParse(horizontalText, horizontalValue) Then
            horizontalValue += 0.1 ' Increment value
            HorizontalTextbox.Text = horizontalValue.ToString("0.0") & " cm"
        End If
    End Sub

    Private Sub Hdecrease_Click(sender As Object, e As RoutedEventArgs) Handles Hdecrease.Click
        Dim horizontalText As String = HorizontalTextbox.Text.Replace(" cm", "").Trim()
        Dim horizontalValue As Double
        If Double.TryParse(horizontalText, horizontalValue) Then
            horizontalValue -= 0.1 ' Decrement value
            HorizontalTextbox.Text = horizontalValue.ToString("0.0") & " cm"
        End If
    End Sub

    ''' <summary>
    ''' Clears a box only when it holds exactly "0", so typing replaces it; a box holding "0.0 cm"
    ''' is not cleared.
    ''' </summary>
    Private Sub TextBox_GotFocus(sender As Object, e As RoutedEventArgs)
        Dim textBox As TextBox = TryCast(sender, TextBox)
        If textBox IsNot Nothing AndAlso textBox.Text = "0" Then
            textBox.Text = String.Empty
        End If
    End Sub

    ''' <summary>
    ''' Puts back "0" when a box is left blank, so the parsing on OK sees a number rather than empty
    ''' text.
    ''' </summary>
    Private Sub TextBox_LostFocus(sender As Object, e As RoutedEventArgs)
        Dim textBox As TextBox = TryCast(sender, TextBox)
        If textBox IsNot Nothing AndAlso String.IsNullOrWhiteSpace(textBox.Text) Then
            textBox.Text = "0"
        End If
    End Sub
End Class
