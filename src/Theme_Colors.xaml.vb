' Builds a WPF color picker window for a PowerPoint add-in. When it loads, it reads the active
' presentation's slide-master theme scheme and paints each matching named swatch button with its
' theme color and a readable label color. Theme swatch clicks, the fixed red, yellow and green
' buttons, and a Windows Forms color dialog each turn the chosen color into a SolidColorBrush that
' goes to ThemeColorSelected listeners, after which the window closes. Theme swatch clicks read
' the color again from the presentation rather than from the painted button. The ColorFill helper
' made in the constructor is released through CleanupResources.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Description:
''' This class provides a user interface to select and apply colors
''' Colors can either come from the active theme currently set in PowerPoint
''' or a custom ColorDialog.
''' </summary>
''' <summary>
''' Each button click reports one opaque brush through ThemeColorSelected and then closes the
''' window.
''' </summary>
Public Class Theme_Colors
    ''' <summary>
    ''' Created once in the constructor with the host application; CleanupResources hands its
    ''' release to this object.
    ''' </summary>
    Private ReadOnly colorFill As ColorFill

    Public Event ThemeColorSelected(selectedBrush As SolidColorBrush)

    Private ReadOnly Property PptApp As PowerPoint.Application
        Get
            Return Globals.ThisAddIn.Application
        End Get
    End Property

    ''' <summary>
    ''' Painting waits for Loaded so the swatch buttons defined in XAML already exist when
    ''' PaintThemeButtons looks them up by name.
    ''' </summary>
    Private Sub Theme_Colors_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        PaintThemeButtons(Me)
    End Sub

    ''' <summary>
    ''' Also paints Color_Palette, whose swatch buttons carry the same names.
    ''' </summary>
    Friend Shared Sub PaintThemeButtons(root As FrameworkElement)
        Try
            ' 1. Get the theme colors directly from the slide master
            Dim app = Globals.ThisAddIn.Application
            ' Any exception from this COM chain or from painting falls to the catch below, which
            ' only prints it, so affected buttons keep their XAML appearance and no error reaches
            ' the user.
            Dim theme = app.ActivePresentation.SlideMaster.Theme.ThemeColorScheme

            ' 2. Use the helper to get a dictionary of standard theme colors
            Dim themeColors = LoadThemeColors(theme)

            ' 3. Loop through the dictionary and apply to buttons
            For Each item In themeColors


                ' FindName searches the name scope of root, so a palette that lacks some of the
                ' twelve swatches simply skips them.
                Dim btn = TryCast(root.FindName(item.Key), Button) ' Button name matches theme color name
                If btn Is Nothing Then Continue For

                ' 4. Convert RGB to a Brush
                Dim btnBrush = RgbToBrush(item.Value)
                btn.Background = btnBrush

                ' 5. Add a border for visibility
                btn.BorderBrush = New SolidColorBrush(Colors.Gray)
                btn.BorderThickness = New Thickness(0.5)

                ' 6. Dynamically set the foreground color for readability
                Dim color = btnBrush.Color
                ' Perceived brightness uses weights 0.299/0.587/0.114, giving 0 to 255; pure
                ' yellow (255,255,0) scores about 226 and gets black text, while pure blue
                ' (0,0,255) scores about 29 and gets white text.
                Dim luminance = (color.R * 0.299 + color.G * 0.587 + color.B * 0.114)
                If luminance > 180 Then
                    btn.Foreground = New SolidColorBrush(Colors.Black)
                Else
                    btn.Foreground = New SolidColorBrush(Colors.White)
                End If
            Next
        Catch ex As Exception
            Debug.Print("Error loading theme colors: " & ex.Message)
        End Try
    End Sub

    Public Sub New()
        InitializeComponent()

        ' The add-in's Application object is passed so the helper works on the same PowerPoint
        ' instance this window reads themes from.
        colorFill = New ColorFill(Globals.ThisAddIn.Application)
    End Sub

    ''' <summary>
    ''' Failures while releasing the helper are only printed, so closing code that calls this never
    ''' sees an exception from it.
    ''' </summary>
    Public Sub CleanupResources()
        Debug.Print("Color_Palette -> CleanupResources started")
        Try
            If colorFill IsNot Nothing Then colorFill.CleanupResources()

        Catch ex As Exception
            Debug.Print("Color_Palette cleanup error: " & ex.Message)
        End Try

        Debug.Print("Color_Palette -> CleanupResources finished")
    End Sub

    ''' <summary>
    ''' Keys must equal the x:Name of the swatch buttons that PaintThemeButtons looks up. Each value
    ''' is Office's packed RGB integer, with red in the low byte and blue in the third byte.
    ''' </summary>
    Private Shared Function LoadThemeColors(theme As ThemeColorScheme) As Dictionary(Of String, Integer)
        Return New Dictionary(Of String, Integer) From {
            {"Dark1", theme.Colors(MsoThemeColorSchemeIndex.msoThemeDark1).RGB},
            {"Light1", theme.Colors(MsoThemeColorSchemeIndex.msoThemeLight1).RGB},
            {"Dark2", theme.Colors(MsoThemeColorSchemeIndex.msoThemeDark2).RGB},
            {"Light2", theme.Colors(MsoThemeColorSchemeIndex.msoThemeLight2).RGB},
            {"Accent1", theme.Colors(MsoThemeColorSchemeIndex.msoThemeAccent1).RGB},
            {"Accent2", theme.Colors(MsoThemeColorSchemeIndex.msoThemeAccent2).RGB},
            {"Accent3", theme.Colors(MsoThemeColorSchemeIndex.msoThemeAccent3).RGB},
            {"Accent4", theme.Colors(MsoThemeColorSchemeIndex.msoThemeAccent4).RGB},
            {"Accent5", theme.Colors(MsoThemeColorSchemeIndex.msoThemeAccent5).RGB},
            {"Accent6", theme.Colors(MsoThemeColorSchemeIndex.msoThemeAccent6).RGB},
            {"Hyperlink", theme.Colors(MsoThemeColorSchemeIndex.msoThemeHyperlink).RGB},
            {"FollowedHyperlink", theme.Colors(MsoThemeColorSchemeIndex.msoThemeFollowedHyperlink).RGB}
        }
    End Function

    ''' <summary>
    ''' The button's Tag, not its name, carries the color name; it is mapped to a theme index and
    ''' the color is read from the current theme at click time.
    ''' </summary>
    Private Sub ThemeFillButton_Click(sender As Object, e As RoutedEventArgs)
        Try
            Dim clickedButton = TryCast(sender, Button)
            If clickedButton Is Nothing OrElse clickedButton.Tag Is Nothing Then
                MsgBox("This button has no tag assigned.", MsgBoxStyle.Exclamation)
                Return
            End If

            Dim colorName As String = clickedButton.Tag.ToString()
            Dim themeIndex As MsoThemeColorIndex = GetThemeColorIndexFromName(colorName)

            ' Get color from active presentation theme
            Dim app = Globals.ThisAddIn.Application
            Dim theme = app.ActivePresentation.SlideMaster.Theme.ThemeColorScheme
            Dim rgb As Integer = theme.Colors(themeIndex).RGB
            ' Unpacks Office's integer the same way as RgbToBrush: 255 (&HFF) becomes red
            ' (255,0,0), while 16711680 (&HFF0000) becomes blue (0,0,255).
            Dim thisColor As Color = Color.FromRgb(CByte(rgb And 255), CByte((rgb >> 8) And 255), CByte((rgb >> 16) And 255))

            ' Convert RGB to SolidColorBrush and raise event
            Dim selectedBrush As New SolidColorBrush(thisColor)
            ' Listeners run synchronously here, before Close, so they receive the brush while the
            ' window is still open.
            RaiseEvent ThemeColorSelected(selectedBrush)

            Me.Close()
        Catch ex As Exception
            MsgBox($"Error applying theme color: {ex.Message}", MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Shared and Friend so other code can translate swatch names into Office theme indexes. Any
    ''' name not listed yields msoNotThemeColor.
    ''' </summary>
    Friend Shared Function GetThemeColorIndexFromName(colorName As String) As MsoThemeColorIndex
        Select Case colorName
            Case "Dark1" : Return MsoThemeColorIndex.msoThemeColorDark1
            Case "Light1" : Return MsoThemeColorIndex.msoThemeColorLight1
            Case "Dark2" : Return MsoThemeColorIndex.msoThemeColorDark2
            Case "Light2" : Return MsoThemeColorIndex.msoThemeColorLight2
            Case "Accent1" : Return MsoThemeColorIndex.msoThemeColorAccent1
            Case "Accent2" : Return MsoThemeColorIndex.msoThemeColorAccent2
            Case "Accent3" : Return MsoThemeColorIndex.msoThemeColorAccent3
            Case "Accent4" : Return MsoThemeColorIndex.msoThemeColorAccent4
            Case "Accent5" : Return MsoThemeColorIndex.msoThemeColorAccent5
            Case "Accent6" : Return MsoThemeColorIndex.msoThemeColorAccent6
            Case "Hyperlink" : Return MsoThemeColorIndex.msoThemeColorHyperlink
            Case "FollowedHyperlink" : Return MsoThemeColorIndex.msoThemeColorFollowedHyperlink
            Case Else : Return MsoThemeColorIndex.msoNotThemeColor
        End Select
    End Function

    ''' <summary>
    ''' Color.FromRgb yields an opaque color with alpha 255, so every painted swatch is fully
    ''' opaque.
    ''' </summary>
    Private Shared Function RgbToBrush(rgb As Integer) As SolidColorBrush
        Dim r As Byte = rgb And &HFF
        Dim g As Byte = (rgb >> 8) And &HFF
        Dim b As Byte = (rgb >> 16) And &HFF
        Return New SolidColorBrush(Color.FromRgb(r, g, b))
    End Function

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub Btn_Fill_Red_Click(sender As Object, e As RoutedEventArgs) Handles Btn_Fill_Red.Click
        ApplyManualColor("#CC0000") ' Red
    End Sub

    Private Sub Btn_Fill_Yellow_Click(sender As Object, e As RoutedEventArgs) Handles Btn_Fill_Yellow.Click
        ApplyManualColor("#FFCC00") ' Yellow
    End Sub

    Private Sub Btn_Fill_Green_Click(sender As Object, e As RoutedEventArgs) Handles Btn_Fill_Green.Click
        ApplyManualColor("#009933") ' Green
    End Sub

    ''' <summary>
    ''' ColorConverter accepts strings such as "#CC0000" and gives an opaque color; a string it
    ''' cannot parse throws, which shows a message box and leaves the window open.
    ''' </summary>
    Private Sub ApplyManualColor(hexColor As String)
        Try
            Dim thisColor = CType(ColorConverter.ConvertFromString(hexColor), Color)
            Dim selectedBrush As New SolidColorBrush(thisColor)
            RaiseEvent ThemeColorSelected(selectedBrush) ' Raise the event with the manual color

            Me.Close()
        Catch ex As Exception
            MsgBox("Error applying manual color: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' FullOpen shows the custom-color section right away. Cancelling the dialog raises nothing and
    ''' keeps this window open.
    ''' </summary>
    Private Sub Btn_MoreColors_Click_1(sender As Object, e As RoutedEventArgs) Handles Btn_MoreColors.Click
        Try
            Dim colorDialog As New System.Windows.Forms.ColorDialog()
            colorDialog.FullOpen = True

            If colorDialog.ShowDialog() = Forms.DialogResult.OK Then
                ' Only R, G and B are copied from the System.Drawing color, so the brush is always
                ' opaque whatever alpha the dialog reports.
                Dim thisColor As Color = Color.FromRgb(colorDialog.Color.R, colorDialog.Color.G, colorDialog.Color.B)

                Dim selectedBrush As New SolidColorBrush(thisColor)
                RaiseEvent ThemeColorSelected(selectedBrush)
                Me.Close()
            End If
        Catch ex As Exception
            MsgBox("Error opening color dialog: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
