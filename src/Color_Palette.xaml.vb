Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

''' <summary>
''' The "Color Palette" pane: theme swatches, fixed colours and "More Colors..." fill the selected
''' shapes or table cells through ColorFill; the outline row colours their outlines through
''' ColorOutline.
''' </summary>
Public Class Color_Palette
    Private ReadOnly colorFill As ColorFill
    Private ReadOnly colorOutline As New ColorOutline()

    Public Sub New()
        InitializeComponent()
        colorFill = New ColorFill(Globals.ThisAddIn.Application)
    End Sub

    Private Sub Color_Palette_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Theme_Colors.PaintThemeButtons(Me)
    End Sub

    Private Sub ApplyFill(r As Integer, g As Integer, b As Integer)
        colorFill.SetRGBColor = {r, g, b}
        colorFill.FillColor()
    End Sub

    Private Sub ThemeFillButton_Click(sender As Object, e As RoutedEventArgs)
        Try
            ' The theme is read on each click, so a theme changed after loading is still honoured.
            Dim theme = Globals.ThisAddIn.Application.ActivePresentation.SlideMaster.Theme.ThemeColorScheme
            Dim rgb As Integer = theme.Colors(Theme_Colors.GetThemeColorIndexFromName(CType(sender, Button).Tag.ToString())).RGB
            ApplyFill(rgb And 255, (rgb >> 8) And 255, (rgb >> 16) And 255)
        Catch ex As Exception
            MsgBox($"Error applying theme color: {ex.Message}", MsgBoxStyle.Critical)
        End Try
    End Sub

    ' Red, yellow and green fill with the colour their button shows.
    Private Sub FixedFillButton_Click(sender As Object, e As RoutedEventArgs)
        Dim thisColor = CType(CType(sender, Button).Background, SolidColorBrush).Color
        ApplyFill(thisColor.R, thisColor.G, thisColor.B)
    End Sub

    Private Sub Btn_MoreColors_Click(sender As Object, e As RoutedEventArgs) Handles Btn_MoreColors.Click
        Dim colorDialog As New System.Windows.Forms.ColorDialog()
        colorDialog.FullOpen = True
        If colorDialog.ShowDialog() = Forms.DialogResult.OK Then
            ApplyFill(colorDialog.Color.R, colorDialog.Color.G, colorDialog.Color.B)
        End If
    End Sub

    Private Sub Btn_NoFill_Click(sender As Object, e As RoutedEventArgs) Handles Btn_NoFill.Click
        colorFill.NoFill()
    End Sub

    Private Sub Btn_GradientBlue_Click(sender As Object, e As RoutedEventArgs) Handles Btn_GradientBlue.Click
        colorFill.Fill_GradientBlue()
    End Sub

    Private Sub Btn_NoOutline_Click(sender As Object, e As RoutedEventArgs) Handles Btn_NoOutline.Click
        colorFill.No_Outline()
    End Sub

    ' Each outline button's Tag names the ColorOutline method that sets its colour.
    Private Sub OutlineButton_Click(sender As Object, e As RoutedEventArgs)
        CallByName(colorOutline, CType(sender, Button).Tag.ToString(), CallType.Method)
    End Sub
End Class
