' Carries the display data for one repository item so that it can be bound in a list. The data is
' a name, a preview image, a source file path, a slide position, an object name and a category.
' The first constructor fills these in one call, and the empty constructor lets callers set the
' properties afterwards.
Imports System.ComponentModel
Imports System.Windows.Media.Imaging

Public Class RepositoryVM
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    Public Property Name As String
    ''' <summary>
    ''' Despite its name, this property holds a loaded BitmapImage and not a URI.
    ''' </summary>
    Public Property ImageUri As BitmapImage
    Public Property FilePath As String
    Public Property SlideIndex As Integer
    Public Property ObjectName As String
    Public Property IsChecked As Boolean
    Public Property Category As String


    ''' <summary>
    ''' IsChecked is not assigned here, so it starts at False.
    ''' </summary>
    Public Sub New(name As String, imageUri As BitmapImage, filePath As String, slideIndex As Integer, ObjectName As String, category As String)
        Me.Name = name
        Me.ImageUri = imageUri
        Me.FilePath = filePath
        Me.SlideIndex = slideIndex
        Me.ObjectName = ObjectName
        Me.Category = category
    End Sub

    ''' <summary>
    ''' This constructor leaves the strings and ImageUri as Nothing and SlideIndex as 0 until the
    ''' properties are assigned.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
