' Holds one of two view objects in CurrentView and switches between them through two commands.
' CleanupEntirePresentation is the view shown at construction. Each switch builds a new view
' instance and raises PropertyChanged, so a bound content host picks up the change.
Imports System
Imports System.ComponentModel
Imports System.Windows.Input

Public Class SelectionVM
    Implements INotifyPropertyChanged

#Region "Command Methods"
    Private _currentView As Object
    ''' <summary>
    ''' The setter notifies on every assignment, even when the same object is assigned again.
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
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' A new instance is made on each call, so toggling back and forth never reuses an earlier view
    ''' object.
    ''' </summary>
    Private Sub ShowSlideView()
        CurrentView = New CleanupSelectedSlide
    End Sub
    Private Sub ShowEntireView()
        CurrentView = New CleanupEntirePresentation
    End Sub

    ''' <summary>
    ''' The commands are wired before the initial view is assigned, so both are ready once
    ''' construction ends.
    ''' </summary>
    Public Sub New()
        SlideCommand = New RelayCommand(AddressOf ShowSlideView)
        EntirePresentationCommand = New RelayCommand(AddressOf ShowEntireView)

        CurrentView = New CleanupEntirePresentation()

    End Sub


    Public Property SlideCommand() As ICommand
    Public Property EntirePresentationCommand() As ICommand
#End Region

End Class
