' A window covering the whole virtual screen lets the user drag out a rectangle with the left
' mouse button, then confirm or cancel. Mouse down records the start point and resets the drawn
' rectangle, mouse move stretches the rectangle, and mouse up shows the button panel beside it.
' Capture converts the stored start and end points to screen pixels, stores them in SelectedRegion
' and closes with DialogResult True, while Cancel closes with False.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media

Public Class ScreenCaptureOverlay
    Private startPoint As Point
    Private endPoint As Point

    ''' <summary>
    ''' Set only by the capture button, in device pixels, because PointToScreen applies the display
    ''' scaling.
    ''' </summary>
    Public Property SelectedRegion As System.Drawing.Rectangle

    Public Sub New()
        InitializeComponent()

        ' Adjust to cover the whole screen
        Dim vScreenLeft As Double = SystemParameters.VirtualScreenLeft
        ' The virtual screen spans all monitors, so its left or top can be negative when a monitor
        ' sits left of or above the primary one.
        Dim vScreenTop As Double = SystemParameters.VirtualScreenTop
        Dim vScreenWidth As Double = SystemParameters.VirtualScreenWidth
        Dim vScreenHeight As Double = SystemParameters.VirtualScreenHeight

        Me.Left = vScreenLeft
        Me.Top = vScreenTop
        Me.Width = vScreenWidth
        Me.Height = vScreenHeight
    End Sub


    Private Sub Window_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseDown
        If e.LeftButton = MouseButtonState.Pressed Then
            startPoint = e.GetPosition(Me)
            Canvas.SetLeft(SelectionRectangle, startPoint.X)
            Canvas.SetTop(SelectionRectangle, startPoint.Y)
            SelectionRectangle.Width = 0
            SelectionRectangle.Height = 0
            SelectionRectangle.Visibility = Visibility.Visible
            ButtonPanel.Visibility = Visibility.Collapsed
        End If
    End Sub

    Private Sub Window_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If e.LeftButton = MouseButtonState.Pressed Then
            endPoint = e.GetPosition(Me)
            ' Taking the smaller corner and absolute sizes lets the drag go in any direction:
            ' start (100,50) and pointer (40,80) give x=40, y=50, width 60, height 30.
            Dim x As Double = Math.Min(startPoint.X, endPoint.X)
            Dim y As Double = Math.Min(startPoint.Y, endPoint.Y)
            Dim width As Double = Math.Abs(startPoint.X - endPoint.X)
            Dim height As Double = Math.Abs(startPoint.Y - endPoint.Y)
            Canvas.SetLeft(SelectionRectangle, x)
            Canvas.SetTop(SelectionRectangle, y)
            SelectionRectangle.Width = width
            SelectionRectangle.Height = height
        End If
    End Sub

    Private Sub Window_MouseUp(sender As Object, e As MouseButtonEventArgs) Handles Me.MouseUp
        If e.LeftButton = MouseButtonState.Released Then
            ' The end point is read again on release, so capture uses where the button was let go.
            endPoint = e.GetPosition(Me)

            ' Adjust the positioning of the ButtonPanel to appear to the right bottom of the selection rectangle
            Dim x As Double = Canvas.GetLeft(SelectionRectangle)
            Dim y As Double = Canvas.GetTop(SelectionRectangle)
            Dim width As Double = SelectionRectangle.Width
            Dim height As Double = SelectionRectangle.Height

            ' With the rectangle at (40,50) and sized 60x30, the panel's corner lands at (105,85).
            Canvas.SetLeft(ButtonPanel, x + width + 5) ' Add 5 for spacing to avoid overlap
            Canvas.SetTop(ButtonPanel, y + height + 5) ' Add 5 for spacing to avoid overlap

            ButtonPanel.Visibility = Visibility.Visible
        End If
    End Sub

    Private Sub BtnCapture_Click(sender As Object, e As RoutedEventArgs) Handles BtnCapture.Click
        ' Convert WPF points to screen coordinates
        Dim startScreenPoint As Point = Me.PointToScreen(startPoint)
        Dim endScreenPoint As Point = Me.PointToScreen(endPoint)

        ' Calculate rectangle for capture
        Dim x As Double = Math.Min(startScreenPoint.X, endScreenPoint.X)
        Dim y As Double = Math.Min(startScreenPoint.Y, endScreenPoint.Y)
        Dim width As Double = Math.Abs(startScreenPoint.X - endScreenPoint.X)
        Dim height As Double = Math.Abs(startScreenPoint.Y - endScreenPoint.Y)

        ' CInt rounds each scaled coordinate to a whole pixel, using banker's rounding on exact
        ' halves.
        Me.SelectedRegion = New System.Drawing.Rectangle(CInt(x), CInt(y), CInt(width), CInt(height))
        DialogResult = True
        Close()
    End Sub

    Private Sub BtnCancel_Click(sender As Object, e As RoutedEventArgs) Handles BtnCancel.Click
        DialogResult = False
        Close()
    End Sub
End Class
