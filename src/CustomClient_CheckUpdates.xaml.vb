' A draggable window that, on a click, plays a border glow for five seconds and then compares the
' configured client version with the published one. Two separate five-second delays run side by
' side: a background sleep that stops the glow, and a DispatcherTimer that runs the lookups. If
' the versions differ, the window closes and the download window opens modally. Otherwise it shows
' an up-to-date message and swaps the check button for an OK button. The checking flag holds from
' the click until the lookups end.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation

Public Class CustomClient_CheckUpdates

    ' Set while a check runs, so a second click starts no second check.
    Private checking As Boolean

    Private Sub Grid_MouseDown(sender As Object, e As MouseButtonEventArgs)
        ' WPF's DragMove throws unless the left button is down, hence the check.
        If e.LeftButton = MouseButtonState.Pressed Then DragMove()
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
    Private Sub CheckForUpdates_Click(sender As Object, e As RoutedEventArgs)
        If checking Then Return
        checking = True
        Dim storyboard = CType(Me.Resources("BorderGlowLoop"), Storyboard)
        storyboard.Begin()

        ' The sleep runs off the UI thread, so the window stays responsive; the storyboard and
        ' border may only be touched on the UI thread, hence Dispatcher.Invoke.
        Task.Run(Sub()
                     Thread.Sleep(5000)
                     Dispatcher.Invoke(Sub()
                                           storyboard.Stop()
                                           ' Optionally set border brush to a default color
                                           AnimatedBorder.BorderBrush = New SolidColorBrush(Colors.LightGray)
                                       End Sub)
                 End Sub)

        Dim timer As New System.Windows.Threading.DispatcherTimer()
        timer.Interval = TimeSpan.FromSeconds(5)
        AddHandler timer.Tick, Async Sub(s, args)
                                   ' Stopped first so the check runs once per click;
                                   ' DispatcherTimer ticks on the UI thread, so the queries are
                                   ' sent off it.
                                   timer.Stop()

                                   Dim customClientVersion, currentVersion As String
                                   Try
                                       customClientVersion = Await Task.Run(Function() CustomClient_AddChecker.GetCustomClientVersionFromConfig())
                                       currentVersion = Await Task.Run(Function() CustomClient_AddChecker.GetVersionFromCustomClient())
                                   Catch ex As Exception
                                       MsgBox("Could not check for updates: " & ex.Message)
                                       Return
                                   Finally
                                       ' Finally also runs on the Return in Catch, so a failed
                                       ' lookup still clears the flag and a later click can retry.
                                       checking = False
                                   End Try

                                   ' An example: "1.2" against "1.3" opens the updater. If neither
                                   ' row exists, both values are empty and compare equal, which
                                   ' counts as up to date.
                                   If customClientVersion <> currentVersion Then
                                       ' ShowDialog blocks this handler until the download window
                                       ' is dismissed.
                                       Me.Close()

                                       Dim UpdaterWindow As New CustomClient_UpdateDownload()
                                       UpdaterWindow.ShowDialog()
                                   Else

                                       blacktext.Text = "You're Up to Date"
                                       TextUpdate.Text = "Everything is up to date — you’re on the latest version with improvements and fixes."
                                       btnCheckupdate.Visibility = Visibility.Collapsed
                                       okbtn.Visibility = Visibility.Visible
                                   End If

                               End Sub
        timer.Start()


        ' Simulate a delay (like checking for updates)
    End Sub
End Class
