' Holds one map slide entry for data binding: a name, a bitmap image, a slide index, an object
' name, a category and a checked flag that no constructor sets. OnPropertyChanged raises
' PropertyChanged for a named property.
Imports System.ComponentModel
Imports System.Windows.Media.Imaging

Public Class WorldMapVM
    Implements INotifyPropertyChanged
    Public Event PropertyChanged(ByVal obj As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    Public Property Name As String
    Public Property ImageUri As BitmapImage
    Public Property SlideIndex As Integer
    Public Property ObjectName As String
    Public Property IsChecked As Boolean
    Public Property Category As String
    Public Sub New(ByVal name As String, ByVal imageUri As BitmapImage, ByVal slideIndex As Integer, ByVal ObjectName As String, ByVal category As String)
        Me.Name = name
        Me.ImageUri = imageUri
        Me.SlideIndex = slideIndex
        ' Me selects the property; without it, the parameter, which shares its name, would be
        ' assigned to itself.
        Me.ObjectName = ObjectName
        Me.Category = category
    End Sub
    Public Sub New()
    End Sub
End Class
