' Shows a window whose options depend on GlobalData.groupClient, applied once when the window
' loads. The "Free" group sees the Wellelin options, with the Freepik and Unsplash buttons
' disabled and greyed. "Premium", "Wellelin" and "Admin" see the Wellelin options with both
' buttons enabled. "CustomClient" sees only the Custom options. Any other value leaves every
' control as the markup defines it. SetLibraryLogo can be called separately to show a local image
' file.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.IO
Imports System.Windows.Media.Imaging

Public Class New_GraphicElements
    Inherits Window
    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' A missing file does nothing and keeps the current logo; a relative path makes the Uri
    ''' constructor throw.
    ''' </summary>
    Public Sub SetLibraryLogo(localImagePath As String)
        If File.Exists(localImagePath) Then
            Dim bitmap As New BitmapImage()
            bitmap.BeginInit()
            bitmap.UriSource = New Uri(localImagePath, UriKind.Absolute)
            ' OnLoad reads the whole file during EndInit, so the image does not hold the file open
            ' afterwards.
            bitmap.CacheOption = BitmapCacheOption.OnLoad
            bitmap.EndInit()
            LibraryLogo.Source = bitmap
        End If
    End Sub

    Private Sub New_GraphicElements_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        If GlobalData.groupClient = "Free" Then
            Freepikbtn.IsEnabled = False
            Freepikbtn.Opacity = 0.5
            Freepikbtn.Foreground = New SolidColorBrush(Colors.Gray)
            CustomIcon.Visibility = Visibility.Collapsed
            CustomWorldMap.Visibility = Visibility.Collapsed
            CustomFlags.Visibility = Visibility.Collapsed
            CustomSeperator.Visibility = Visibility.Collapsed
            ' The Custom choices are collapsed, so WellelinIcon is preselected as the default.
            WellelinIcon.IsChecked = True
            Unsplashbtn.IsEnabled = False
            Unsplashbtn.Opacity = 0.5
            Unsplashbtn.Foreground = New SolidColorBrush(Colors.Gray)

        ElseIf GlobalData.groupClient = "Premium" OrElse GlobalData.groupClient = "Wellelin" OrElse GlobalData.groupClient = "Admin" Then
            ' This branch keeps the Freepik and Unsplash buttons enabled and only hides the Custom
            ' choices.
            CustomIcon.Visibility = Visibility.Collapsed
            CustomWorldMap.Visibility = Visibility.Collapsed
            CustomFlags.Visibility = Visibility.Collapsed
            CustomSeperator.Visibility = Visibility.Collapsed
            WellelinIcon.IsChecked = True
        ElseIf GlobalData.groupClient = "CustomClient" Then
            ' Every Wellelin choice and both external buttons are hidden, leaving only the Custom
            ' choices.
            WellelinIcon.Visibility = Visibility.Collapsed
            WellelinFlags.Visibility = Visibility.Collapsed
            WellelinWorldMap.Visibility = Visibility.Collapsed
            WellelinRepository.Visibility = Visibility.Collapsed
            WellelinTemplate.Visibility = Visibility.Collapsed
            WellelinSeperator.Visibility = Visibility.Collapsed
            CustomSeperator.Visibility = Visibility.Collapsed
            Unsplashbtn.Visibility = Visibility.Collapsed
            Freepikbtn.Visibility = Visibility.Collapsed
            ' CustomIcon is the default here because the usual default, WellelinIcon, is hidden.
            CustomIcon.IsChecked = True
        End If
    End Sub
    ''' <summary>
    ''' DragMove throws unless the left button is pressed, which the check guards against.
    ''' </summary>
    Private Sub Border_MouseDown(sender As Object, e As MouseButtonEventArgs)
        ' Enable dragging the window
        If e.LeftButton = MouseButtonState.Pressed Then Me.DragMove()
    End Sub
    ''' <summary>
    ''' Setting Handled stops this mouse event from routing on to parent elements; it has no Handles
    ''' clause and runs only when attached from markup.
    ''' </summary>
    Private Sub Slide_RightClick(ByVal sender As System.Object, ByVal e As System.Windows.Input.MouseButtonEventArgs)
        ' Prevent the full menu from appearing when right-clicking
        e.Handled = True
    End Sub

End Class
