Imports System.ComponentModel
Imports System.Windows.Media

''' <summary>
''' Holds one list item, made of a key, a WPF image source and a description, and exposes
''' INotifyPropertyChanged for bindings.
''' </summary>
Public Class SkeyListVM
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given property name.
    ''' </summary>
    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Property Key As String
    Public Property ImageUri As ImageSource
    Public Property Description As String

    ' Optional: Parameterized constructor for easier creation
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets all three properties at once; the parameterless constructor leaves them Nothing.
    ''' </summary>
    Public Sub New(ByVal key As String, ByVal imageUri As ImageSource, ByVal description As String)
        Me.Key = key
        Me.ImageUri = imageUri
        Me.Description = description
    End Sub

End Class
