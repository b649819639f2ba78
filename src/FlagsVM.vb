' Models flag entries with two classes, CustomFlagsVM and FlagsVM, whose members are identical:
' name, preview bitmap, file path, slide index, object name, category and a checked flag. Each
' six-argument constructor copies its arguments straight into the properties and leaves IsChecked
' False. Auto-implemented properties raise no PropertyChanged on assignment, so listeners see a
' change only through OnPropertyChanged.
Imports System.ComponentModel
Imports System.Windows.Media.Imaging

Public Class CustomFlagsVM
    Implements INotifyPropertyChanged

    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Property Name As String
    Property ImageUri As BitmapImage
    Property FilePath As String
    Property SlideIndex As Integer
    Property ObjectName As String
    Property IsChecked As Boolean
    Property Category As String

    Sub New(name As String, imageUri As BitmapImage, filePath As String, slideIndex As Integer, objectName As String, category As String)
        Me.Name = name
        Me.ImageUri = imageUri
        Me.FilePath = filePath
        Me.SlideIndex = slideIndex
        Me.ObjectName = objectName
        Me.Category = category
    End Sub

    ''' <summary>
    ''' Leaves every property at Nothing, 0 or False so callers can fill them in afterwards, for
    ''' example with an object initializer.
    ''' </summary>
    Sub New()

    End Sub

End Class
Public Class FlagsVM
    Implements INotifyPropertyChanged

    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Property Name As String
    Property ImageUri As BitmapImage
    Property FilePath As String
    Property SlideIndex As Integer
    Property ObjectName As String
    Property IsChecked As Boolean
    Property Category As String

    ''' <summary>
    ''' Takes its arguments in the same order as the CustomFlagsVM constructor.
    ''' </summary>
    Sub New(name As String, imageUri As BitmapImage, filePath As String, slideIndex As Integer, objectName As String, category As String)
        Me.Name = name
        Me.ImageUri = imageUri
        Me.FilePath = filePath
        Me.SlideIndex = slideIndex
        Me.ObjectName = objectName
        Me.Category = category
    End Sub

    Sub New()

    End Sub

End Class
