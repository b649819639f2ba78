' Holds one selectable image entry for binding: a name, an image typed as any ImageSource rather
' than only a BitmapImage, an object name and a checked flag.
Imports System.ComponentModel
Imports System.Windows.Media


Public Class FreepikVM
    Implements INotifyPropertyChanged

    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Property Name As String
    Property ImageUri As ImageSource
    Property ObjectName As String

    Property IsChecked As Boolean


    ''' <summary>
    ''' With no parameterless constructor, every instance needs all three values, and IsChecked
    ''' starts False.
    ''' </summary>
    Sub New(name As String, imageUri As ImageSource, objectName As String)
        Me.Name = name
        Me.ImageUri = imageUri
        Me.ObjectName = objectName

    End Sub


End Class
