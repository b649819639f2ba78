Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports System.Threading.Tasks
Imports System.Threading
Imports System.Windows.Threading

''' <summary>
''' Update check window. It shows an up-to-date message or hands over to the download window.
''' </summary>
Public Class Check_Updates

    ' Set while a check runs, so a second click starts no second check.
    Private checking As Boolean

    Private Sub CheckForUpdates_Click(sender As Object, e As RoutedEventArgs)
        If checking Then Return
        checking = True
        ' BorderGlowLoop repeats forever, so it runs until stopped.
        Dim ColorChangeAnimation As Storyboard = CType(Resources("BorderGlowLoop"), Storyboard)
        ColorChangeAnimation.Begin()

        ' Run the long-running task in the background
        Task.Run(Sub()
                     ' The glow lasts a fixed five seconds, however long the version check takes.
                     Thread.Sleep(5000)
                     ' Update the UI after the task completes
                     Dispatcher.Invoke(Sub()
                                           ' Stop the Story board and reset the border color when done
                                           ColorChangeAnimation.Stop()
                                           ' UI elements may only be changed on their own thread,
                                           ' hence Dispatcher.Invoke. A new brush replaces the
                                           ' animated one.
                                           AnimatedBorder.BorderBrush = New SolidColorBrush(Colors.LightGray)

                                       End Sub)
                 End Sub)

        'Initializing a timer and setting its interval
        Dim timer As New DispatcherTimer With {.Interval = TimeSpan.FromSeconds(2)}
        'Event handler that runs when the interval time passes
        AddHandler timer.Tick, Async Sub(s, args)
                                   ' Stopped first so the check runs only once per click. The
                                   ' lookup runs off the UI thread, so the window keeps responding.
                                   timer.Stop()
                                   Dim latestVersion = Await Task.Run(Function() AddInChecker.CheckForUpdates())
                                   checking = False


                                   ' Only an exact match with GlobalData.VersionNow counts as up
                                   ' to date; any other value opens the download window.
                                   If latestVersion = GlobalData.VersionNow Then

                                       Me.blacktext.Text = "You're Up to Date"
                                       Me.TextUpdate.Text = "You’re all set! " & "The PowerPoint Add-in is already up to date with the latest features and improvements."
                                       btnCheckupdate.Visibility = Visibility.Collapsed
                                       okbtn.Visibility = Visibility.Visible

                                   Else
                                       ' A new update is available
                                       Me.Close()
                                       Dim download As New UpdateDownload()
                                       download.ShowDialog()
                                   End If
                               End Sub
        'Starts the timer
        timer.Start()
    End Sub

    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub AnimatedBorder_MouseDown(sender As Object, e As MouseButtonEventArgs) Handles AnimatedBorder.MouseDown
        ' This function is needed to enable the window to be draggable to a new location
        If e.LeftButton = MouseButtonState.Pressed Then Me.DragMove()
    End Sub

End Class
