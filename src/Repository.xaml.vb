' Code-behind for a WPF picker that shows slide thumbnails from a local resources folder, lets the
' user filter them by category and check some, then copies the checked slides into the
' presentation open in a running PowerPoint. LoadSlides builds allItems from the PNG files, taking
' each category from GetGroupName and the slide number from ExtractSlideIndex. The group combo box
' only swaps the items control's source, while allItems stays the full set that the insert button
' reads. Insertion opens each source deck through PowerPoint, pastes the chosen slide after an
' anchor slide, closes the deck, and finally closes the hosting window.
Imports System.IO
Imports System.Net.Http
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions
Imports Microsoft
Imports Microsoft.Office.Core
Imports Microsoft.Office.Tools.Ribbon
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports MySql.Data.MySqlClient


Public Class Repository
#Region "variables"

    ''' <summary>
    ''' The full item set, rebuilt by each LoadSlides call; filtered views hold these same objects,
    ''' so a box checked while filtered is still seen here at insert time.
    ''' </summary>
    Private allItems As New ObservableCollection(Of RepositoryVM)()
    Private _data As ObservableCollection(Of RepositoryVM)
    Private _collectionViewSource As System.Windows.Data.CollectionViewSource
    Private _pptApp As Microsoft.Office.Interop.PowerPoint.Application
    Dim appData As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
    ''' <summary>
    ''' Folder holding the source .pptx decks named after the thumbnails; Slidefolder is the root
    ''' under which the Graphics\Slides thumbnails are read.
    ''' </summary>
    Dim defaultFolder As String = appData + "\Wellelin Inc\WellelinSetup\Resources\Repository"
    Dim Slidefolder As String = appData + "\Wellelin Inc\WellelinSetup\Resources"
    Dim connectionString As String = GlobalData.connectionString
    Dim pptPresentation As Microsoft.Office.Interop.PowerPoint.Presentation
    Private selectedSlideItem As SlideItem

#End Region

#Region "initialization"
    Public Sub New()
        InitializeComponent()
        LoadSlides()
    End Sub

    ''' <summary>
    ''' The outer Try/Finally hides the loading screen on every exit, including the early Return
    ''' when the folder is missing and any error caught by the inner Catch.
    ''' </summary>
    Public Sub LoadSlides()
        Try
            Try
                ' Show the loading screen
                LoadingScreen.Visibility = Visibility.Visible

                Dim imageFolder As String = Path.Combine(Slidefolder, "Graphics\Slides\")
                If Not Directory.Exists(imageFolder) Then
                    MessageBox.Show("Slide images folder not found: " & imageFolder)
                    Return
                End If

                ' No sort is applied, so items appear in the order the file system returns them.
                Dim imageFiles As String() = Directory.GetFiles(imageFolder, "*.png")
                allItems = New ObservableCollection(Of RepositoryVM)()
                Dim groupNames As List(Of String)
                For Each filePath As String In imageFiles
                    Dim groupName As String = GetGroupName(filePath)
                    ' Only clients whose group is "Free" are filtered here; since GetGroupName
                    ' yields "Free" only for such clients, they see just the free thumbnails and
                    ' everyone else sees all files.
                    If GlobalData.groupClient = "Free" AndAlso groupName <> "Free" Then
                        Continue For
                    End If

                    Dim bitmap As New System.Windows.Media.Imaging.BitmapImage()
                    bitmap.BeginInit()
                    bitmap.UriSource = New Uri(filePath, UriKind.Absolute)
                    ' OnLoad reads the whole image during EndInit so the file is not held open,
                    ' and Freeze makes the bitmap immutable and usable from any thread.
                    bitmap.CacheOption = System.Windows.Media.Imaging.BitmapCacheOption.OnLoad
                    bitmap.EndInit()
                    bitmap.Freeze()

                    ' "Maps_3.png" gives 3; a name with no trailing digits gives 0, which
                    ' InsertSelectedSlides later rejects as an invalid index.
                    Dim slideIndex As Integer = ExtractSlideIndex(filePath)
                    ' slideName is the whole file name, so "Maps_3.png" becomes "Maps_3". It fills
                    ' Name and ObjectName; Category, which the selector lists, is groupName.
                    Dim slideName As String = Path.GetFileNameWithoutExtension(filePath)

                    allItems.Add(New RepositoryVM(slideName, bitmap, filePath, slideIndex, slideName, groupName))
                Next

                ' Populate group filters
                groupNames = allItems.Select(Function(si) si.Category).Distinct().OrderBy(Function(name) name).ToList()

                ' Added after sorting so "All" is always first; the filter handler treats it as no
                ' filter.
                groupNames.Insert(0, "All")
                GroupSelectorComboBox.ItemsSource = groupNames
                GroupSelectorComboBox.SelectedIndex = 0
                RepositoryslidesItemsControl.ItemsSource = allItems

            Catch ex As Exception
                MessageBox.Show("Error loading slides: " & ex.Message)
            End Try
        Finally
            ' Hide the loading screen
            Me.Dispatcher.Invoke(Sub() LoadingScreen.Visibility = Visibility.Collapsed)
        End Try
    End Sub


    ''' <summary>
    ''' The lower-cased name is tested in a fixed order and the first match wins, so "Free Maps_2"
    ''' becomes "Free" for a Free client and "Other" otherwise, never "Maps"; likewise "org charts"
    ''' is tested before "charts and tables".
    ''' </summary>
    Private Function GetGroupName(filePath As String) As String
        Dim fileName As String = Path.GetFileNameWithoutExtension(filePath).ToLower()

        If fileName.Contains("free") Then
            Return If(GlobalData.groupClient = "Free", "Free", "Other")
        ElseIf fileName.Contains("diagram") Then
            Return "Diagram"
        ElseIf fileName.Contains("profiles") Then
            Return "Profiles"
        ElseIf fileName.Contains("timelines") Then
            Return "Timelines"
        ElseIf fileName.Contains("columns and rows") Then
            Return "Columns and Rows"
        ElseIf fileName.Contains("org charts") Then
            Return "Org Charts"
        ElseIf fileName.Contains("process") Then
            Return "Process"
        ElseIf fileName.Contains("matrix") Then
            Return "Matrix"
        ElseIf fileName.Contains("maps") Then
            Return "Maps"
        ElseIf fileName.Contains("charts and tables") Then
            Return "Charts and Tables"
        Else
            Return "Other"
        End If
    End Function
    Private Function ExtractSlideIndex(filePath As String) As Integer
        Dim fileName As String = Path.GetFileNameWithoutExtension(filePath)
        Dim match As Match = Regex.Match(fileName, "\d+$") ' Match digits at the end of the file name
        Return If(match.Success, Convert.ToInt32(match.Value), 0)
    End Function
    ''' <summary>
    ''' The greedy group drops only the final underscore and digits: "Maps, Europe_12" gives "Maps,
    ''' Europe", and a name without that suffix is returned whole.
    ''' </summary>
    Private Function GetPptFileName(filePath As String) As String
        Dim fileName As String = Path.GetFileNameWithoutExtension(filePath)
        Dim match As Match = Regex.Match(fileName, "^(.*)_\d+$")
        ' Return the part before the last underscore
        Return If(match.Success, match.Groups(1).Value, fileName)
    End Function

#End Region
    ''' <summary>
    ''' Each change rebinds the items control to a new list; an empty or null selection is treated
    ''' like "All".
    ''' </summary>
    Public Sub continentSelction_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Try
            Dim selectedGroup As String = TryCast(GroupSelectorComboBox.SelectedItem, String)

            ' Reset filter if no group selected
            If String.IsNullOrWhiteSpace(selectedGroup) OrElse selectedGroup = "All" Then
                RepositoryslidesItemsControl.ItemsSource = allItems
                Return
            End If

            ' Apply filter based on selected group
            Dim filteredItems = allItems.Where(Function(si) si.Category = selectedGroup).ToList()
            RepositoryslidesItemsControl.ItemsSource = filteredItems

        Catch ex As Exception
            MessageBox.Show("Error filtering items: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' GetActiveObject attaches to an already running PowerPoint and throws if none is running;
    ''' insertButton_Click catches that.
    ''' </summary>
    Private Sub InsertSelectedSlides(repositoryItems As List(Of RepositoryVM))
        Dim pptApp As Microsoft.Office.Interop.PowerPoint.Application = CType(Marshal.GetActiveObject("PowerPoint.Application"),
            Microsoft.Office.Interop.PowerPoint.Application)
        Dim pptPresentation As Microsoft.Office.Interop.PowerPoint.Presentation = pptApp.ActivePresentation
        Dim anchorSlide As Microsoft.Office.Interop.PowerPoint.Slide = Nothing

        ' Get current active slide
        If pptApp.ActiveWindow IsNot Nothing AndAlso pptApp.ActiveWindow.Selection IsNot Nothing Then
            ' A slide selection gives its first slide as the anchor; any other selection, or none,
            ' falls through to the last slide.
            If pptApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides Then
                anchorSlide = pptApp.ActiveWindow.Selection.SlideRange(1)
            End If
        End If

        ' Fallback: use last slide if no selection
        If anchorSlide Is Nothing Then
            If pptPresentation.Slides.Count > 0 Then
                anchorSlide = pptPresentation.Slides(pptPresentation.Slides.Count)
            Else
                MessageBox.Show("No slides in the current presentation.")
                Return
            End If
        End If
        ' The list is filtered by IsChecked again, so callers may pass unfiltered items.
        For Each si In repositoryItems.Where(Function(i) i.IsChecked)

            ' Clean file name by removing unwanted characters and extra spaces
            Dim deckName As String = GetPptFileName(si.FilePath).Replace(",", "").Replace("  ", " ").Trim()
            Dim pptFile As String = deckName + ".pptx"
            Dim defaultPptPath As String = Path.Combine(defaultFolder, pptFile)

            If Not File.Exists(defaultPptPath) Then
                MessageBox.Show("Slide file not found: " & defaultPptPath, "Missing File", MessageBoxButton.OK, MessageBoxImage.Warning)
                Continue For
            End If

            Dim slidesPresentation As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing

            Try
                ' The three flags open the deck read-write, under its own name and without a
                ' window.
                slidesPresentation = pptApp.Presentations.Open(defaultPptPath, MsoTriState.msoFalse, MsoTriState.msoFalse, MsoTriState.msoFalse)
                If si.SlideIndex < 1 OrElse si.SlideIndex > slidesPresentation.Slides.Count Then
                    MessageBox.Show("Invalid slide index: " & si.SlideIndex & " in file: " & defaultPptPath)
                    ' Continue For inside the Try still runs the Finally, so the deck is closed
                    ' before the next item.
                    Continue For
                End If


                Dim sourceSlide As Microsoft.Office.Interop.PowerPoint.Slide = slidesPresentation.Slides(si.SlideIndex)
                ' The copy goes through the clipboard, replacing whatever it held.
                sourceSlide.Copy()

                ' Paste the copied slide
                Dim pastedSlide As Microsoft.Office.Interop.PowerPoint.Slide = pptPresentation.Slides.Paste(-1)(1)

                ' Insert directly after the current slide
                Dim newPosition As Integer = anchorSlide.SlideIndex + 1
                If newPosition > pptPresentation.Slides.Count Then newPosition = pptPresentation.Slides.Count
                ' With anchorSlide moved forward after each insert, checked slides keep their list
                ' order right after the starting slide.
                pastedSlide.MoveTo(newPosition)

                ' Update anchorSlide to the newly inserted one for subsequent insertions
                anchorSlide = pastedSlide

            Catch ex As Exception
                MessageBox.Show("Error inserting slide from: " & defaultPptPath & vbCrLf & ex.Message, "Insert Error", MessageBoxButton.OK, MessageBoxImage.Error)
            Finally
                ' Closing in Finally releases each source deck whether the paste worked or failed.
                If slidesPresentation IsNot Nothing Then slidesPresentation.Close()
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Checked items are taken from allItems, not the filtered view, so checked slides hidden by
    ''' the current filter are inserted too.
    ''' </summary>
    Private Sub insertButton_Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles insertButton.Click
        Try
            If allItems Is Nothing OrElse allItems.Count = 0 Then
                MessageBox.Show("There are no slides loaded.")
                Return
            End If

            Dim selectedItems = allItems.Where(Function(i) i.IsChecked).ToList()
            If selectedItems Is Nothing OrElse selectedItems.Count = 0 Then
                MessageBox.Show("No slides selected to insert.")
                Return
            End If

            ' Failures for single slides are reported inside InsertSelectedSlides and do not stop
            ' the window from closing afterwards.
            InsertSelectedSlides(selectedItems)

            ' Close the hosting window
            Dim parentWindow = System.Windows.Window.GetWindow(Me)
            If parentWindow IsNot Nothing Then parentWindow.Close()

            _pptApp = CType(Marshal.GetActiveObject("PowerPoint.Application"), Microsoft.Office.Interop.PowerPoint.Application)

        Catch ex As Exception
            MessageBox.Show("Error inserting slides: " & ex.Message, "Insert Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Marking the event handled stops it from bubbling further; the clicked card's bound
    ''' RepositoryVM is turned into a SlideItem kept in selectedSlideItem.
    ''' </summary>
    Private Sub Slide_RightClick(sender As Object, e As MouseButtonEventArgs)
        Try
            e.Handled = True

            Dim border = TryCast(sender, Border)
            If border Is Nothing Then Return

            Dim item = TryCast(border.DataContext, RepositoryVM)
            If item Is Nothing Then Return

            ' Unlike InsertSelectedSlides, the deck name here keeps its commas and double spaces.
            selectedSlideItem = New SlideItem With {
            .ImageSource = item.ImageUri,
            .PptFileName = GetPptFileName(item.FilePath) & ".pptx",
            .SlideIndex = item.SlideIndex
        }

        Catch ex As Exception
            MessageBox.Show("Right-click error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Plain data holder pairing a slide's deck name and index with a temporary image path.
    ''' </summary>
    Public Class SlideItemMetadata
        Public Property TempImagePath As String
        Public Property SlideIndex As Integer
        Public Property PptFileName As String
    End Class
    ''' <summary>
    ''' Data captured for the right-clicked slide: its thumbnail, deck file name and slide index
    ''' within that deck.
    ''' </summary>
    Public Class SlideItem
        Public Property ImageSource As System.Windows.Media.Imaging.BitmapImage
        Public Property SlideIndex As Integer
        Public Property TempImagePath As String
        Public Property PptFileName As String

    End Class

End Class
