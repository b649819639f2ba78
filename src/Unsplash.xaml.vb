' Backs a WPF picture browser that searches Unsplash and inserts the chosen photos into the active
' PowerPoint slide. The constructor loads an unfiltered list of 30 photos. Keystrokes in the
' search box restart a 500 ms timer, and when it fires the search runs again and the item list is
' rebound to a fresh collection view. The insert button walks the checked view models in order,
' fetches each photo's full-size URL, downloads it to a temp file and adds it as a picture.
' `_pptApp` must be assigned before `InsertObjectFromUnsplash` runs, because it reads the active
' window's selection.
Imports System.IO
Imports System.Net.Http
Imports Microsoft.Office.Interop.PowerPoint
Imports Newtonsoft.Json.Linq
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports MySql.Data.MySqlClient
Imports SelroTro.GlobalVar
Imports System.Windows.Threading
Imports System.Runtime.CompilerServices.RuntimeHelpers
Imports System.Net
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports System.Windows.Media
Imports System.Windows.Media.Imaging


Public Class Unsplash
    Private _searchQuery As String = ""
    ''' <summary>
    ''' Each search replaces this collection with new view models, so checkboxes ticked on earlier
    ''' results are dropped.
    ''' </summary>
    Private _data As ObservableCollection(Of UnsplashVM)
    Private _collectionViewSource As CollectionViewSource
    Private _pptApp As Microsoft.Office.Interop.PowerPoint.Application
    Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    Dim defaultFolder As String = appData & "\Wellelin Inc\ObsaVia Setup\ObsaVia Library\"
    Dim connectionString As String = GlobalData.connectionString


    Private _searchTimer As DispatcherTimer
    Private Const UnsplashApiKey As String = "<unsplash-access-key>"

    ''' <summary>
    ''' `LoadDataAsync` is an Async Sub, so the constructor returns before the first results arrive
    ''' and the list fills in later.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        LoadDataAsync()
        _searchTimer = New DispatcherTimer With {.Interval = TimeSpan.FromMilliseconds(500)}
        AddHandler _searchTimer.Tick, AddressOf OnSearchTimerElapsed
    End Sub
    ''' <summary>
    ''' This sets the process-wide protocol set to TLS 1.2 alone, replacing any other enabled
    ''' protocols. It is called before every request.
    ''' </summary>
    Public Sub ConfigureTls12()
        ' For .NET Framework 4.5-4.8
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
    End Sub
    ''' <summary>
    ''' `Dispatcher.CurrentDispatcher` belongs to the calling thread, so the bitmap is built on
    ''' whichever thread runs the search. The image is frozen only when `CanFreeze` allows it;
    ''' otherwise it is returned unfrozen. Any failure, such as a malformed URL, logs a message and
    ''' yields Nothing.
    ''' </summary>
    Private Function UrlToImageSource(imageUrl As String) As ImageSource
        Try
            Dim bitmapImage As New BitmapImage()

            Dispatcher.CurrentDispatcher.Invoke(Sub()
                bitmapImage.BeginInit()
                bitmapImage.UriSource = New Uri(imageUrl, UriKind.Absolute)
                bitmapImage.CacheOption = BitmapCacheOption.OnLoad
                bitmapImage.CreateOptions = BitmapCreateOptions.IgnoreImageCache
                bitmapImage.EndInit()
            End Sub)

            If bitmapImage.CanFreeze Then
                bitmapImage.Freeze()
            End If

            Return bitmapImage
        Catch ex As Exception
            Debug.WriteLine($"Error converting URL to image: {ex.Message}")
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Returns Nothing for a null or zero-length array. `OnLoad` makes `EndInit` decode the whole
    ''' stream at once, which is needed because the `MemoryStream` is disposed when the `Using`
    ''' block ends.
    ''' </summary>
    Private Function ByteArrayToImageSource(imageData As Byte()) As ImageSource
        If imageData Is Nothing OrElse imageData.Length = 0 Then
            Return Nothing
        End If

        Try
            Using ms As New MemoryStream(imageData)
                Dim bitmapImage As New BitmapImage()
                bitmapImage.BeginInit()
                bitmapImage.StreamSource = ms
                bitmapImage.CacheOption = BitmapCacheOption.OnLoad
                bitmapImage.EndInit()
                bitmapImage.Freeze() ' Optional: Freeze to improve performance

                Return bitmapImage
            End Using
        Catch ex As Exception
            Debug.WriteLine($"Error converting byte array to image: {ex.Message}")
            Return Nothing ' Return null in case of error
        End Try
    End Function

    ''' <summary>
    ''' When `_data` is Nothing, the previous `_collectionViewSource` is kept unchanged.
    ''' </summary>
    Private Sub SetupCollectionView()
        If _data Is Nothing Then Return
        _collectionViewSource = New CollectionViewSource With {.Source = _data}
    End Sub
    ''' <summary>
    ''' This is a debounce: each change stops and restarts the timer, so the timer fires only after
    ''' 500 ms without typing. For example, typing "cat" with 200 ms gaps triggers a single search
    ''' for "cat", 500 ms after the "t".
    ''' </summary>
    Private Sub searchTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles searchTextBox.TextChanged
        _searchTimer.Stop()
        _searchTimer.Start()
    End Sub

    Private Async Sub LoadDataAsync()
        Try
            ' An empty query selects the plain photo-list endpoint rather than search.
            _data = Await SearchUnsplashImagesAsync("")

            ' Create a CollectionViewSource with the loaded data
            SetupCollectionView()

            ' Bind the itemsControl to the collection view
            itemsControl.ItemsSource = _collectionViewSource.View

        Catch ex As Exception
            Debug.WriteLine($"Error loading data: {ex.Message}{vbCrLf}{ex.StackTrace}")
        Finally
            Dispatcher.Invoke(Sub() Return)
        End Try
    End Sub


    ''' <summary>
    ''' Errors are logged and never thrown. A non-success status is thrown and then caught here, so
    ''' callers get an empty or partly filled collection instead of an exception.
    ''' </summary>
    Private Async Function SearchUnsplashImagesAsync(query As String) As Task(Of ObservableCollection(Of UnsplashVM))
        Dim results As New ObservableCollection(Of UnsplashVM)

        ConfigureTls12()

        Try
            Dim client As New HttpClient()
            Dim apiUrl As String
            ' The two endpoints return different shapes. The list endpoint returns a bare JSON
            ' array, while search wraps the array under "results", which the parsing below
            ' mirrors.
            If String.IsNullOrWhiteSpace(query) Then
                apiUrl = "https://api.unsplash.com/photos?per_page=30"
            Else
                apiUrl = $"https://api.unsplash.com/search/photos?query={Uri.EscapeDataString(query)}&per_page=30"
            End If

            client.DefaultRequestHeaders.Add("Authorization", "Client-ID " & UnsplashApiKey)

            Dim response As HttpResponseMessage = Await client.GetAsync(apiUrl)
            If response.IsSuccessStatusCode Then
                Dim responseData As String = Await response.Content.ReadAsStringAsync()
                Dim jsonArrayResponse As JArray

                If String.IsNullOrWhiteSpace(query) Then
                    ' Parse response for random images (which is an array)
                    jsonArrayResponse = Newtonsoft.Json.JsonConvert.DeserializeObject(Of JArray)(responseData)
                Else
                    ' Parse response for search results (which has "results" key)
                    Dim jsonResponse As JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(Of JObject)(responseData)
                    jsonArrayResponse = jsonResponse("results").ToObject(Of JArray)()
                End If

                For Each result As JObject In jsonArrayResponse
                    ' `alt_description` may be absent, in which case the null-conditional operator
                    ' gives Nothing. The `id` taken below is the value `insertButton_Click` later
                    ' sends back as the photo id.
                    Dim altDescription As String = result("alt_description")?.ToString()
                    Dim urlThumbnail As String = result("urls")("thumb").ToString()
                    Dim id As String = result("id").ToString()
                    Dim imageSource As ImageSource = UrlToImageSource(urlThumbnail)

                    results.Add(New UnsplashVM(altDescription, imageSource, id))
                Next
            Else
                Throw New InvalidOperationException($"Error fetching data from Unsplash API: {response.StatusCode}")
            End If
        Catch ex As Exception
            Debug.WriteLine($"Unsplash API error: {ex.Message}{vbCrLf}{ex.StackTrace}")
        End Try

        Return results
    End Function

    ''' <summary>
    ''' The timer is stopped first so it fires once per pause in typing. A whitespace-only box trims
    ''' to "" and so shows the unfiltered list again.
    ''' </summary>
    Private Async Sub OnSearchTimerElapsed(sender As Object, e As EventArgs)
        _searchTimer.Stop()
        Dim query As String = searchTextBox.Text.Trim()
        _data = Await SearchUnsplashImagesAsync(query)
        Dispatcher.Invoke(Sub()
                              SetupCollectionView()
                              itemsControl.ItemsSource = _collectionViewSource.View
                          End Sub)
    End Sub

    Private Async Sub insertButton_Click(sender As Object, e As RoutedEventArgs) Handles insertButton.Click
        Dim loadingWindow As CCloading1 = New CCloading1()
        loadingWindow.LoadingMessage = "Inserting"
        loadingWindow.Show()
        Try
            ' This assignment must come before the inserts, which read `_pptApp.ActiveWindow`. If
            ' no presentation is open, `ActivePresentation` throws and the catch below closes the
            ' loading window.
            _pptApp = Globals.ThisAddIn.Application
            Dim presentation As Presentation = _pptApp.ActivePresentation

            ' Selected items are copied into a list first, so unchecking them afterwards cannot
            ' disturb the loop.
            Dim selectedUnsplashVMs As List(Of UnsplashVM) = _data.Where(Function(item) item.IsChecked).ToList()

            For Each item As UnsplashVM In selectedUnsplashVMs
                ' Inserts run one at a time in selection order. Failures inside
                ' `InsertObjectFromUnsplash` are reported there and do not stop the loop.
                Await InsertObjectFromUnsplash(item.ObjectName, presentation)
            Next

            For Each item As UnsplashVM In _data
                item.IsChecked = False
            Next

            ' The hosting window is closed only after every insert has finished.
            Dim win As Window = Window.GetWindow(Me)

            If Not win Is Nothing Then
                win.Close()
            End If

            loadingWindow.Close()

            _pptApp.Activate()

        Catch ex As Exception
            loadingWindow.Close()
            MsgBox($"Error inserting items into PowerPoint: {ex.Message}")
        End Try
    End Sub
    ''' <summary>
    ''' Fetches the photo record, downloads its "raw" image and places it on the slide that holds
    ''' the current selection.
    ''' </summary>
    Private Async Function InsertObjectFromUnsplash(objectId As String, targetPresentation As Microsoft.Office.Interop.PowerPoint.Presentation) As Task
        ConfigureTls12()
        Dim apiUrl As String = $"https://api.unsplash.com/photos/{objectId}"

        Dim client As New HttpClient()
        client.DefaultRequestHeaders.Add("Authorization", "Client-ID " & UnsplashApiKey)
        Try
            Dim response As HttpResponseMessage = Await client.GetAsync(apiUrl)

            If response.IsSuccessStatusCode Then
                Dim responseData As String = Await response.Content.ReadAsStringAsync()
                Dim jsonObjectResponse As JObject = Newtonsoft.Json.JsonConvert.DeserializeObject(Of JObject)(responseData)
                Dim imageUrl As String = jsonObjectResponse("urls")("raw").ToString()

                Dim imageBytes As Byte() = Await client.GetByteArrayAsync(imageUrl)
                ' Every call writes to the same fixed file name, which is why inserts are awaited
                ' one after another.
                Dim tempFilePath As String = Path.Combine(Path.GetTempPath(), "UnsplashImage.jpg")
                File.WriteAllBytes(tempFilePath, imageBytes)

                ' `Image.FromFile` keeps the file locked until disposed, so the delete below runs
                ' only after this `Using` block has ended.
                Using img As System.Drawing.Image = System.Drawing.Image.FromFile(tempFilePath)
                    Dim slide As Microsoft.Office.Interop.PowerPoint.Slide = targetPresentation.Slides(_pptApp.ActiveWindow.Selection.SlideRange.SlideIndex)

                    ' Get slide dimensions
                    Dim slideWidth As Single = targetPresentation.PageSetup.SlideWidth
                    Dim slideHeight As Single = targetPresentation.PageSetup.SlideHeight

                    ' Calculate appropriate width for the image (e.g., 75% of slide width)
                    Dim targetWidth As Single = slideWidth * 0.75

                    ' Add the image to the slide
                    Dim shape As Microsoft.Office.Interop.PowerPoint.Shape = slide.Shapes.AddPicture(tempFilePath, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoCTrue, 0, 0, -1, -1)

                    ' Resize the shape while maintaining aspect ratio
                    shape.LockAspectRatio = Microsoft.Office.Core.MsoTriState.msoTrue
                    ' Sizing keeps the native aspect ratio at 75% of the slide width. For example,
                    ' on a 960×540 slide a 1200×800 picture gets ratio 0.667, width 720 and height
                    ' 480. It is then placed at left (960−720)/2 = 120 and top (540−480)/2 = 30.
                    ' Because `LockAspectRatio` is on, setting `Width` already scales `Height`,
                    ' and the next line assigns the same value.
                    Dim aspectRatio As Double = shape.Height / shape.Width
                    shape.Width = targetWidth
                    shape.Height = targetWidth * aspectRatio

                    ' Center the image on the slide
                    shape.Left = (slideWidth - shape.Width) / 2
                    shape.Top = (slideHeight - shape.Height) / 2
                End Using

                If File.Exists(tempFilePath) Then
                    File.Delete(tempFilePath)
                End If
            Else
                ' A failed status is reported to the user and the method returns normally, so the
                ' caller moves on to the next photo.
                MsgBox($"Error fetching image from Unsplash API: {response.StatusCode}")
            End If

        Catch ex As Exception
            MsgBox($"Error inserting Unsplash object: {ex.Message}")
        End Try
    End Function

End Class
