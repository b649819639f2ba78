Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Media.Imaging

''' <summary>
''' One graphic-elements library: the PNG images in the folder named after the view (Icons, Flags,
''' CustomIcon, ...) under Resources\Graphics, each with a tick. Insert puts the ticked ones on the
''' current slide; the custom libraries can also delete them.
''' </summary>
Public Class GraphicLibraryView
    Private ReadOnly items As New ObservableCollection(Of Object)()

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' makeItem turns the name (file name without extension), file path and image into the view's
    ''' item view-model, whose ObjectName is the file path. A missing folder leaves the list empty.
    ''' </summary>
    Protected Sub LoadItems(makeItem As Func(Of String, String, BitmapImage, Object))
        Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim folder As String = appData & "\Wellelin Inc\WellelinSetup\Resources\Graphics\" & Me.GetType().Name
        If Directory.Exists(folder) Then
            For Each filePath As String In Directory.GetFiles(folder, "*.png")
                Dim bitmap As New BitmapImage()
                bitmap.BeginInit()
                bitmap.UriSource = New Uri(filePath, UriKind.Absolute)
                bitmap.CacheOption = BitmapCacheOption.OnLoad
                bitmap.EndInit()
                bitmap.Freeze()
                items.Add(makeItem(Path.GetFileNameWithoutExtension(filePath), filePath, bitmap))
            Next
        End If
        itemsControl.ItemsSource = items
    End Sub

    ''' <summary>
    ''' By default the item's image goes on the current slide as a picture.
    ''' </summary>
    Protected Overridable Sub InsertItem(item As Object, app As PowerPoint.Application)
        app.ActiveWindow.View.Slide.Shapes.AddPicture(item.ObjectName, Office.MsoTriState.msoFalse, Office.MsoTriState.msoTrue, 0, 0)
    End Sub

    Private Sub insertButton_Click(sender As Object, e As RoutedEventArgs) Handles insertButton.Click
        Try
            Dim app As PowerPoint.Application = Globals.ThisAddIn.Application
            For Each item In items.Where(Function(i) i.IsChecked).ToList()
                InsertItem(item, app)
            Next

            ' Close the hosting window
            Dim parentWindow = Window.GetWindow(Me)
            If parentWindow IsNot Nothing Then parentWindow.Close()
        Catch ex As Exception
            MessageBox.Show("Error inserting items: " & ex.Message)
        End Try
    End Sub

    Protected Sub ShowDelete()
        deleteButton.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' After DeleteIcon is confirmed, the ticked images are deleted from the library folder.
    ''' </summary>
    Private Sub deleteButton_Click(sender As Object, e As RoutedEventArgs) Handles deleteButton.Click
        Dim confirm As New DeleteIcon() With {.Owner = Window.GetWindow(Me)}
        confirm.ShowDialog()
        If Not confirm.IsConfirmed Then Return
        For Each item In items.Where(Function(i) i.IsChecked).ToList()
            File.Delete(item.ObjectName)
            items.Remove(item)
        Next
    End Sub
End Class
