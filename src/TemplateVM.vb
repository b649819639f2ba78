' Holds the display data for one template entry. The constructor sets the name, preview image and
' enabled flag, and it always starts the entry unchecked. The remaining properties are left for
' the caller to assign after construction.
Imports System.ComponentModel
Imports System.Windows.Media.Imaging

Public Class TemplateVM
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub NotifyPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Public Property Name As String
    ''' <summary>
    ''' Despite its name, this property holds a loaded BitmapImage and not a path string.
    ''' </summary>
    Public Property ImagePath As BitmapImage
    Public Property FilePath As String
    Public Property Category As String
    Public Property SlideIndex As Integer
    Public Property ObjectName As String
    Public Property IsChecked As Boolean
    Public Property IsEnabled As Boolean

    ''' <summary>
    ''' FilePath, Category and ObjectName stay Nothing and SlideIndex stays 0 until they are set
    ''' after construction.
    ''' </summary>
    Public Sub New(name As String, imagePath As BitmapImage, isEnabled As Boolean)
        Me.Name = name
        Me.ImagePath = imagePath
        Me.IsChecked = False
        Me.IsEnabled = isEnabled
    End Sub
End Class
