' Keeps the view object that a navigation host is showing and swaps it when a command runs. Each
' command wraps a private method that builds a new view instance and assigns it to CurrentView.
' The CurrentView setter raises PropertyChanged so that a bound content host shows the new object.
' The constructor wires the commands first and then picks the starting view from
' GlobalData.groupClient, so a view is present before any command can run.
Imports System
Imports System.ComponentModel
Imports System.Windows.Input

Public Class NavigationVM
    Implements INotifyPropertyChanged

#Region "Command Methods"
    Private _currentView As Object
    ''' <summary>
    ''' The setter raises the notification every time, even when the same object is assigned again.
    ''' </summary>
    Public Property CurrentView As Object
        Get
            Return _currentView
        End Get
        Set(ByVal value As Object)
            _currentView = value
            OnPropertyChanged("CurrentView")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        ' Me is passed as the sender. If no handler is attached, RaiseEvent does nothing.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Each Show method creates a new instance, so going back to a section yields a new object
    ''' rather than the one shown earlier.
    ''' </summary>
    Private Sub ShowIconsView()
        CurrentView = New Icons()
    End Sub
    Private Sub ShowFlagsView()
        CurrentView = New Flags()
    End Sub

    Private Sub ShowWorldMapView()
        CurrentView = New WorldMap()
    End Sub


    Private Sub ShowRepositoryView()
        CurrentView = New Repository()
    End Sub
    Private Sub ShowFreepikView()
        CurrentView = New Freepik()
    End Sub
    Private Sub ShowUnsplashView()
        CurrentView = New Unsplash()
    End Sub

    Private Sub ShowTemplateView()
        CurrentView = New Templates()
    End Sub

    Private Sub ShowCustomIconView()
        Dim userEmail As String = GlobalData.emailAddress
        CurrentView = New CustomIcon()
    End Sub
    Private Sub ShowCustomFlagsView()
        CurrentView = New CustomFlags()
    End Sub
    Private Sub ShowCustomWorldMapView()
        CurrentView = New CustomWorldMap()
    End Sub

    ''' <summary>
    ''' The commands are assigned before CurrentView, so a UI bound during construction finds them
    ''' already in place.
    ''' </summary>
    Public Sub New()
        IconsCommand = New RelayCommand(AddressOf ShowIconsView)
        FlagsCommand = New RelayCommand(AddressOf ShowFlagsView)
        WorldMapCommand = New RelayCommand(AddressOf ShowWorldMapView)

        RepositoryCommand = New RelayCommand(AddressOf ShowRepositoryView)
        FreepikCommand = New RelayCommand(AddressOf ShowFreepikView)
        TemplateCommand = New RelayCommand(AddressOf ShowTemplateView)
        UnsplashCommand = New RelayCommand(AddressOf ShowUnsplashView)

        CustomIconCommand = New RelayCommand(AddressOf ShowCustomIconView)
        CustomFlagsCommand = New RelayCommand(AddressOf ShowCustomFlagsView)
        CustomWorldMapCommand = New RelayCommand(AddressOf ShowCustomWorldMapView)

        ' Only the value "CustomClient" starts on CustomIcon. The four listed groups start on
        ' Icons, and so does any other value, including Nothing, through Case Else.
        Select Case GlobalData.groupClient

            Case "Free", "Premium", "Wellelin", "Admin"
                CurrentView = New Icons()
            Case "CustomClient"
                CurrentView = New CustomIcon()
            Case Else
                CurrentView = New Icons()
        End Select

    End Sub


    ''' <summary>
    ''' These are auto-properties with public setters, so a button bound here runs whatever command
    ''' is stored in the property when it is clicked.
    ''' </summary>
    Public Property IconsCommand() As ICommand
    Public Property FlagsCommand() As ICommand
    Public Property WorldMapCommand() As ICommand
    Public Property LogoCommand() As ICommand
    Public Property TemplateCommand() As ICommand
    Public Property RepositoryCommand() As ICommand
    Public Property FreepikCommand() As ICommand
    Public Property FlaticonCommand() As ICommand
    Public Property UnsplashCommand() As ICommand

    Public Property CustomIconCommand() As ICommand
    Public Property CustomFlagsCommand() As ICommand
    Public Property CustomWorldMapCommand() As ICommand
#End Region

End Class
