' Holds one selectable world-map entry for binding: name, preview bitmap, slide index, object
' name, category and a checked flag. Its auto-implemented properties raise no PropertyChanged when
' set, so listeners are notified only through OnPropertyChanged.
Imports System.ComponentModel
Imports System.Windows.Media.Imaging

Public Class CustomWorldMapVM
    Implements INotifyPropertyChanged

    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Property Name As String
    Property ImageUri As BitmapImage
    Property SlideIndex As Integer
    Property ObjectName As String
    Property IsChecked As Boolean
    Property Category As String

    Sub New(name As String, imageUri As BitmapImage, slideIndex As Integer, ObjectName As String, category As String)
        ' Each Me. is required because every parameter matches its property's name
        ' case-insensitively, so the bare name means the parameter.
        Me.Name = name
        Me.ImageUri = imageUri
        Me.SlideIndex = slideIndex
        Me.ObjectName = ObjectName
        Me.Category = category
    End Sub

    Sub New()

    End Sub

End Class
