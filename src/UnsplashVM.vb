' Holds one image entry for data binding: a name, an image source and an object name set by the
' constructor, plus a checked flag that starts False. OnPropertyChanged raises PropertyChanged for
' a named property.
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Public Class UnsplashVM
    Implements INotifyPropertyChanged
    Public Event PropertyChanged(ByVal obj As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Private _searchQuery As String
    Private _images As ObservableCollection(Of UnsplashVM)
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' These are auto-implemented, so assigning them raises no PropertyChanged by itself.
    ''' </summary>
    Public Property Name As String
    Public Property ImageUri As Windows.Media.ImageSource
    Public Property ObjectName As String
    Public Property IsChecked As Boolean

    Public Sub New(ByVal name As String, ByVal imageUri As Windows.Media.ImageSource, ByVal objectName As String)
        Me.Name = name
        Me.ImageUri = imageUri
        Me.ObjectName = objectName
    End Sub

End Class
