' Collects a license key in a modal dialog. Activation rejects empty input, then checks the text
' against a fixed pattern. Only a matching key is stored in LicenseKey, and the window then closes
' with DialogResult True. The caller reads LicenseKey after ShowDialog returns True.
Imports System.Net.Http
Imports Newtonsoft.Json
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Text.RegularExpressions

Public Class LicenseWindow
    Inherits Window
    Public Property LicenseKey As String = String.Empty
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub btnActivate_Click(sender As Object, e As RoutedEventArgs) Handles btnActivate.Click
        ' Validate the license key input and apply changes
        Dim licenseKeyPattern As String = "^[A-Za-z0-9]{5}-[A-Za-z0-9]{4}-[A-Za-z0-9]{4}-[A-Za-z0-9]{4}$"

        If String.IsNullOrWhiteSpace(txtActivationKey.Text) Then
            System.Windows.MessageBox.Show("License key is required to use the application.")
        ElseIf Not Regex.IsMatch(txtActivationKey.Text, licenseKeyPattern) Then
            System.Windows.MessageBox.Show("The license key format is invalid. Please ensure the key follows the format:" & Environment.NewLine &
                "XXXXX-XXXX-XXXX-XXXX." & Environment.NewLine & Environment.NewLine &
                "If you continue to have trouble, please contact support at: info@addin-support.example.", "Invalid License Key", MessageBoxButton.OK)
        Else
            ' Save the activation key
            LicenseKey = txtActivationKey.Text

            ' DialogResult can be set only on a window opened with ShowDialog, which then returns
            ' True to the caller.
            Me.DialogResult = True
            Me.Close()
        End If
    End Sub
    Private Sub txtActivationKey_GotFocus(sender As Object, e As RoutedEventArgs) Handles txtActivationKey.GotFocus
        ' Clears the sample text so the user types into an empty field shown in black.
        If txtActivationKey.Text = "XXXXX-XXXX-XXXX-XXXX" Then
            txtActivationKey.Text = ""
            txtActivationKey.Foreground = New SolidColorBrush(Colors.Black)
        End If
    End Sub
    Private Sub txtActivationKey_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtActivationKey.LostFocus
        If txtActivationKey.Text = "XXXXX-XXXX-XXXX-XXXX" Then
            txtActivationKey.Text = ""
            txtActivationKey.Foreground = New SolidColorBrush(Colors.Black)
        End If
    End Sub
    ''' <summary>
    ''' Closing here leaves LicenseKey empty and DialogResult unset, so ShowDialog returns False.
    ''' </summary>
    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' DragMove throws unless the left button is down, hence the check; it has no Handles clause
    ''' and runs only when attached from markup.
    ''' </summary>
    Private Sub Border_MouseDown(sender As Object, e As MouseButtonEventArgs)
        ' Enable dragging the window
        If e.LeftButton = MouseButtonState.Pressed Then Me.DragMove()
    End Sub
End Class
