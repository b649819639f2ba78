Imports System.Windows
Public Class UpdateNotification
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)

        ' The work area excludes the taskbar, so the window sits 10 units inside its bottom-right
        ' corner. For example, a 1920×1040 work area and a 300×150 window give Left 1610 and Top
        ' 880.
        Dim desktopWorkingArea As Rect = SystemParameters.WorkArea
        Me.Left = desktopWorkingArea.Right - Me.Width - 10
        Me.Top = desktopWorkingArea.Bottom - Me.Height - 10
    End Sub

    '----- Dismiss and Close current Window
    Private Sub Dismiss_Click(sender As Object, e As RoutedEventArgs) Handles Dismiss.Click
        Me.Close()
    End Sub

    Private Sub DetailsBtn_Click(sender As Object, e As RoutedEventArgs) Handles DetailsBtn.Click
        ' Only "CustomClient" opens the separate CustomClient_UpdateDownload window, and every
        ' other listed group opens UpdateDownload. A value not listed here opens nothing and
        ' leaves this notification open.
        Select Case GlobalData.groupClient
            Case "Free"
                '--- OPEN Download
                Dim moreDetails As New UpdateDownload
                ' ShowDialog blocks until the download window closes, so the notification closes
                ' only after the user is done with it.
                moreDetails.ShowDialog()
                Me.Close()
            Case "Premium"
                Dim moreDetails As New UpdateDownload
                moreDetails.ShowDialog()
                Me.Close()
            Case "Wellelin"
                Dim moreDetails As New UpdateDownload
                moreDetails.ShowDialog()
                Me.Close()
            Case "Admin"
                Dim moreDetails As New UpdateDownload
                moreDetails.ShowDialog()
                Me.Close()
            Case "CustomClient"
                Dim moreDetails As New CustomClient_UpdateDownload
                moreDetails.ShowDialog()
                Me.Close()
            Case ""
                Dim moreDetails As New UpdateDownload
                moreDetails.ShowDialog()
                Me.Close()
        End Select
    End Sub
End Class
