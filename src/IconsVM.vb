' Models icon entries for binding with two classes that both carry a name, preview bitmap, slide
' index, object name, category and checked flag. CustomIconVM adds a file path and a client name,
' and IconsVM adds a client flag and an S3Key. Neither class has a parameterless constructor.
' Auto-implemented properties raise no PropertyChanged when assigned, so listeners update only
' after an OnPropertyChanged call.
Imports System.ComponentModel
Imports System.Windows.Media.Imaging

Public Class CustomIconVM
    Implements INotifyPropertyChanged

    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Property Name As String
    Property ImageUri As BitmapImage
    Property FilePath As String
    Property Category As String
    Property SlideIndex As Integer
    Property ObjectName As String
    Property IsChecked As Boolean
    ''' <summary>
    ''' No constructor sets ClientName, so it stays Nothing until it is assigned.
    ''' </summary>
    Property ClientName As String

    ''' <summary>
    ''' Here category comes before slideIndex and ObjectName. Both category and ObjectName are
    ''' strings, so swapping them in a call still compiles.
    ''' </summary>
    Sub New(name As String, imageUri As BitmapImage, filePath As String, category As String, slideIndex As Integer, ObjectName As String)
        Me.Name = name
        Me.ImageUri = imageUri
        Me.FilePath = filePath
        Me.Category = category
        Me.SlideIndex = slideIndex
        Me.ObjectName = ObjectName
    End Sub

End Class
Public Class IconsVM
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
    Property IsClient As Boolean
    Property S3Key As String

    ''' <summary>
    ''' Callers that omit the last two arguments get IsClient False and an empty S3Key.
    ''' </summary>
    Sub New(name As String, imageUri As BitmapImage, slideIndex As Integer, ObjectName As String, category As String, Optional isClient As Boolean = False, Optional s3Key As String = "")
        Me.Name = name
        Me.ImageUri = imageUri
        Me.SlideIndex = slideIndex
        Me.ObjectName = ObjectName
        Me.Category = category
        Me.IsClient = isClient
        Me.S3Key = s3Key
    End Sub

End Class
