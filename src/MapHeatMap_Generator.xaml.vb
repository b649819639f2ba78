' Lets the user pick a map and a two- or three-color scale, inserts that map as a grouped shape
' from S3-compatible storage onto the active PowerPoint slide, and colors its parts from a
' selected two-column table. Window_Loaded fills the map list from storage and draws the scale
' preview. The color buttons open a picker modally and store the chosen color in LowColor,
' MidColor or HighColor. The visibility of the Mid button is shared state: it decides both the
' preview and whether coloring uses two or three stops. Apply_Click awaits the download and paste
' first, then calls ApplyHeatMapToMap, which matches table keys to the group's child shapes and
' fills each one by where its value falls between the table's minimum and maximum.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Net.Http
Imports System.IO
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Globalization
Imports Amazon.S3
Imports Amazon.S3.Model

Public Class MapHeatMap_Generator

    ''' <summary>
    ''' Holds "Low", "Mid" or "High" and is set by the matching button just before the picker opens,
    ''' so OnThemeColorSelected knows which stop to change. Any other value makes that callback only
    ''' refresh the preview.
    ''' </summary>
    Private ActiveColorTarget As String = "Low"

    ''' <summary>
    ''' These three colors feed both the on-screen gradient preview and the fill colors written to
    ''' PowerPoint shapes, so changing a default changes both.
    ''' </summary>
    Dim LowColor As System.Windows.Media.Color = Colors.Red
    Dim MidColor As System.Windows.Media.Color = Colors.Yellow
    'High color default = green
    Dim HighColor As System.Windows.Media.Color = Colors.Green

    ''' <summary>
    ''' Set from the map list; Apply_Click refuses to run while it is Nothing or empty.
    ''' </summary>
    Private selectedMap As String = Nothing
    ''' <summary>
    ''' Storage key prefix used both to list the maps and to rebuild a map's key as prefix, name and
    ''' ".pptx", so the listed names must round-trip to keys under this prefix.
    ''' </summary>
    Private Const MapFolder As String = "Wellelin_Spaces/Wellelin_Resources/Wellelin_Resources_Heatmap/"

    Private Sub Border_MouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Try
            ' DragMove throws InvalidOperationException when the left button is no longer pressed,
            ' which is the one case swallowed here.
            Me.DragMove()
        Catch ex As InvalidOperationException
            ' Ignore
        End Try
    End Sub

    Private Sub AddRange_Click(sender As Object, e As RoutedEventArgs)

    End Sub


    Private Sub CloseBtn_Click(sender As Object, e As RoutedEventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As RoutedEventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ' This method runs when the selected item in the cmbMaps ComboBox changes.
    Private Sub cmbMaps_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim item As ComboBoxItem = TryCast(cmbMaps.SelectedItem, ComboBoxItem)
        If item IsNot Nothing Then
            ' The trimmed item text is the bare map name, later used as the storage file name and
            ' as the search text for the grouped shape.
            selectedMap = item.Content.ToString().Trim()
            Debug.WriteLine("Selected Map: " & selectedMap)
        Else
            selectedMap = Nothing
        End If
    End Sub

    Private Sub cmbTranslate_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim selectedItem As ComboBoxItem = TryCast(cmbTranslate.SelectedItem, ComboBoxItem)
        If selectedItem Is Nothing Then Exit Sub

        Dim selectedColor As String = selectedItem.Content.ToString()

        ' Returns early while either named element is still unset, so nothing is toggled or
        ' redrawn then.
        If Mid Is Nothing OrElse MidLabel Is Nothing Then Exit Sub

        ' Matching is by substring of the item text, so any text containing neither marker leaves
        ' visibility unchanged but still redraws.
        If selectedColor.Contains("2-color") Then
            Mid.Visibility = Visibility.Collapsed
            MidLabel.Visibility = Visibility.Collapsed
        ElseIf selectedColor.Contains("3-color") Then
            Mid.Visibility = Visibility.Visible
            MidLabel.Visibility = Visibility.Visible
        End If

        ' Always update the gradient after visibility is updated
        UpdateGradientPreview()
    End Sub

    ''' <summary>
    ''' Called by the picker's ThemeColorSelected event. It updates both the button's brush and the
    ''' stored color, since coloring reads only the stored fields.
    ''' </summary>
    Private Sub OnThemeColorSelected(selectedBrush As SolidColorBrush)
        Select Case ActiveColorTarget
            Case "Low"
                Low.Background = selectedBrush
                LowColor = selectedBrush.Color
            Case "Mid"
                Mid.Background = selectedBrush
                MidColor = selectedBrush.Color
            Case "High"
                High.Background = selectedBrush
                HighColor = selectedBrush.Color
        End Select

        UpdateGradientPreview()
    End Sub


    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        ' Set default button colors
        Low.Background = New SolidColorBrush(LowColor)
        Mid.Background = New SolidColorBrush(MidColor)
        High.Background = New SolidColorBrush(HighColor)

        UpdateGradientPreview()
        ' An Async Sub is started without waiting, so the window shows before the map list has
        ' filled.
        LoadMapList()
    End Sub

    ''' <summary>
    ''' Lists each map file in storage as an item named after the file, e.g. "Europe" for Europe.pptx.
    ''' </summary>
    Private Async Sub LoadMapList()
        ' Any failure is only written to the debug output, leaving the combo box empty or partly
        ' filled.
        Try
            Dim s3Config As New AmazonS3Config() With {.ServiceURL = GlobalData.endpointUrl, .ForcePathStyle = True}
            Using s3Client As New AmazonS3Client(GlobalData.accessKey, GlobalData.secretKey, s3Config)
                Dim response = Await s3Client.ListObjectsV2Async(New ListObjectsV2Request() With {.BucketName = GlobalData.spaceName, .Prefix = MapFolder})
                For Each obj As S3Object In response.S3Objects
                    ' Only keys ending in .pptx, in any case, become entries. The folder part and
                    ' the extension are stripped from the item text.
                    If obj.Key.EndsWith(".pptx", StringComparison.OrdinalIgnoreCase) Then
                        cmbMaps.Items.Add(New ComboBoxItem() With {.Content = Path.GetFileNameWithoutExtension(obj.Key)})
                    End If
                Next
            End Using
        Catch ex As Exception
            Debug.WriteLine("Error listing maps: " & ex.Message)
        End Try
    End Sub

    Private Sub Low_Click(sender As Object, e As RoutedEventArgs)
        ActiveColorTarget = "Low"
        OpenThemeColorPicker()
    End Sub

    Private Sub Mid_Click(sender As Object, e As RoutedEventArgs)
        ActiveColorTarget = "Mid"
        OpenThemeColorPicker()
    End Sub

    Private Sub High_Click(sender As Object, e As RoutedEventArgs)
        ActiveColorTarget = "High"
        OpenThemeColorPicker()
    End Sub
    Private Sub OpenThemeColorPicker()
        ' ShowDialog blocks until the picker closes, so the handler is attached only while the
        ' dialog is open. ActiveColorTarget must already be set when a color is chosen.
        Dim picker As New Theme_Colors()
        AddHandler picker.ThemeColorSelected, AddressOf OnThemeColorSelected
        picker.Owner = Me
        picker.ShowDialog()
        RemoveHandler picker.ThemeColorSelected, AddressOf OnThemeColorSelected
    End Sub

    Private Sub UpdateGradientPreview()
        Dim gradientBrush As New LinearGradientBrush()
        ' Start and end points at half height make a left-to-right horizontal gradient: Low on the
        ' left, High on the right.
        gradientBrush.StartPoint = New Windows.Point(0, 0.5)
        gradientBrush.EndPoint = New Windows.Point(1, 0.5)

        ' The same visibility test decides the coloring mode in ApplyHeatMapToMap, so the preview
        ' shows exactly the scale that will be applied.
        If Mid.Visibility = Visibility.Visible Then
            gradientBrush.GradientStops.Add(New GradientStop(LowColor, 0))
            gradientBrush.GradientStops.Add(New GradientStop(MidColor, 0.5))
            gradientBrush.GradientStops.Add(New GradientStop(HighColor, 1))
        Else
            gradientBrush.GradientStops.Add(New GradientStop(LowColor, 0))
            gradientBrush.GradientStops.Add(New GradientStop(HighColor, 1))
        End If

        GradientPreview.Background = gradientBrush
    End Sub


    ''' <summary>
    ''' The parameter shadows the selectedMap field. It is the text used to find the map group on
    ''' the active slide, which InsertMapShapeFromDigitalOceanAsync names after the map.
    ''' </summary>
    Public Sub ApplyHeatMapToMap(selectedMap As String)
        Try
            Dim app = Globals.ThisAddIn.Application
            Dim sel As Microsoft.Office.Interop.PowerPoint.Selection = app.ActiveWindow.Selection

            ' ShapeRange throws when nothing or only slides are selected, so those are checked first.
            If sel Is Nothing OrElse sel.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionNone OrElse sel.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionSlides OrElse sel.ShapeRange Is Nothing OrElse sel.ShapeRange.Count = 0 Then
                MsgBox("Please select a table with 2 columns first.", vbExclamation)
                Return
            End If

            ' ----- Find selected table shape -----
            Dim tblShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
            ' The first shape in the selection that holds a table is used, so a selection of
            ' several shapes still works as long as one is a table.
            For Each sh As Microsoft.Office.Interop.PowerPoint.Shape In sel.ShapeRange
                If sh.HasTable = True Then
                    tblShape = sh
                    Exit For
                End If
            Next
            If tblShape Is Nothing Then
                MsgBox("Please select a table shape first.", vbExclamation)
                Return
            End If

            Dim tbl = tblShape.Table
            ' A table without exactly two columns ends the method here with no message.
            If tbl.Columns.Count <> 2 Then Return

            ' ----- Check header -----
            Dim firstDataRow As Integer = 1
            ' If the first row's second cell does not parse as a number, that row is treated as a
            ' header. For example, "Sales" starts the data at row 2, while "1,200" counts as data
            ' because commas are removed before parsing.
            Dim col2Header As String = tbl.Cell(1, 2).Shape.TextFrame.TextRange.Text.Trim()
            Dim dummyNum As Double
            If Not Double.TryParse(col2Header.Replace(",", ""), NumberStyles.Any, CultureInfo.InvariantCulture, dummyNum) Then
                firstDataRow = 2
            End If

            ' ----- Build key→double dictionary (case-insensitive keys) -----
            Dim map As New Dictionary(Of String, Double)(StringComparer.InvariantCultureIgnoreCase)
            For i As Integer = firstDataRow To tbl.Rows.Count
                Try
                    Dim rawKey As String = tbl.Cell(i, 1).Shape.TextFrame.TextRange.Text.Trim()
                    Dim rawVal As String = tbl.Cell(i, 2).Shape.TextFrame.TextRange.Text.Trim().Replace(",", "")
                    Dim num As Double
                    If Double.TryParse(rawVal, NumberStyles.Any, CultureInfo.InvariantCulture, num) Then
                        ' Rows with an unparsable value or a blank key are left out, so they never
                        ' color a shape.
                        If Not String.IsNullOrWhiteSpace(rawKey) Then
                            map(rawKey.Trim()) = num
                        End If
                    End If
                Catch
                    ' skip bad rows
                End Try
            Next

            ' Safety: bail out if there is nothing to color
            If map.Count = 0 Then
                MsgBox("No valid numeric values found in the table.", vbExclamation)
                Return
            End If

            ' ----- Find target shape on the active slide -----
            Dim slide As Microsoft.Office.Interop.PowerPoint.Slide = app.ActiveWindow.View.Slide
            Dim targetShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing

            ' The first group whose name or alternative text contains the map name in any case is
            ' chosen. This is a substring match, so a longer name that contains it also qualifies.
            For Each shapeObj As Microsoft.Office.Interop.PowerPoint.Shape In slide.Shapes
                Try
                    If shapeObj.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                        Dim nameMatch As Boolean = shapeObj.Name.IndexOf(selectedMap, StringComparison.InvariantCultureIgnoreCase) >= 0
                        Dim altMatch As Boolean = shapeObj.AlternativeText.IndexOf(selectedMap, StringComparison.InvariantCultureIgnoreCase) >= 0

                        If nameMatch OrElse altMatch Then
                            targetShape = shapeObj
                            Exit For
                        End If
                    End If
                Catch
                    ' Some shapes might throw on Type/Name access — ignore and continue
                End Try
            Next

            If targetShape Is Nothing Then
                MsgBox("Could not find a grouped shape named '" & selectedMap & "' on this slide.", vbExclamation)
                Return
            End If

            ' ----- Compute min/max for gradient scaling -----
            Dim minValue As Double = map.Values.Min()
            Dim maxValue As Double = map.Values.Max()
            Dim useThreeColor As Boolean = (Mid.Visibility = Visibility.Visible)

            ' ----- Iterate child shapes: one loop only -----
            For gi = 1 To targetShape.GroupItems.Count
                Dim groupItem As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
                Try
                    groupItem = targetShape.GroupItems(CObj(gi))
                Catch
                    Continue For
                End Try

                ' Compose a candidate key: prefer AlternativeText but accept Name
                Dim rawCandidate As String = If(String.IsNullOrWhiteSpace(groupItem.AlternativeText), groupItem.Name, groupItem.AlternativeText).Trim()
                If String.IsNullOrWhiteSpace(rawCandidate) Then Continue For

                ' Split multiple keys (commas) and trim
                Dim candidateKeys As String() = rawCandidate.Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
                For k As Integer = 0 To candidateKeys.Length - 1
                    candidateKeys(k) = candidateKeys(k).Trim()
                Next

                Dim matchedValue As Double = Double.NaN
                Dim matched As Boolean = False

                ' Only try exact dictionary lookups (no ContainsKey / no string.Contains)
                For Each ck In candidateKeys
                    ' The first candidate key found in the table decides the value. Later
                    ' candidates are not checked.
                    If map.TryGetValue(ck, matchedValue) Then
                        matched = True
                        Exit For
                    End If
                Next

                If Not matched Then Continue For

                ' normalized 0..1 (guard divide-by-zero)
                Dim normalized As Double = If(maxValue > minValue, (matchedValue - minValue) / (maxValue - minValue), 0.5)

                ' Interpolate using the LerpColor / MediaToDrawingColor pipeline
                Dim fillDrawColor As System.Drawing.Color
                ' In three-color mode each half of the range is stretched to the full 0 to 1. For
                ' example, 0.25 becomes t = 0.5 between Low and Mid; with red and yellow that is
                ' (255, 128, 0), since Math.Round sends 127.5 to the even 128.
                If useThreeColor Then
                    If normalized <= 0.5 Then
                        fillDrawColor = LerpColor(MediaToDrawingColor(LowColor), MediaToDrawingColor(MidColor), normalized * 2)
                    Else
                        fillDrawColor = LerpColor(MediaToDrawingColor(MidColor), MediaToDrawingColor(HighColor), (normalized - 0.5) * 2)
                    End If
                Else
                    fillDrawColor = LerpColor(MediaToDrawingColor(LowColor), MediaToDrawingColor(HighColor), normalized)
                End If

                ' Apply to PowerPoint shape: ensure Fill is visible and solid
                Try
                    ' Make sure the Fill is visible/solid before setting color
                    groupItem.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    ' Solid is set and transparency is cleared before the color, so the new color
                    ' shows fully even on a shape that had no fill or a gradient fill.
                    groupItem.Fill.Solid()
                    groupItem.Fill.Transparency = 0
                    groupItem.Fill.ForeColor.RGB = ToPptRgb(fillDrawColor)
                Catch
                    ' Some odd shape types may not support Fill — ignore
                End Try
            Next

        Catch ex As Exception
            ' If supplies an empty string when the message is Nothing, so the box still opens.
            MsgBox(If(ex.Message, ""), vbCritical)
        End Try
    End Sub


    Private Function MediaToDrawingColor(mcol As System.Windows.Media.Color) As System.Drawing.Color
        ' All four channels are copied as they are. Alpha is later dropped, because LerpColor
        ' always returns an opaque color.
        Return System.Drawing.Color.FromArgb(CInt(mcol.A), CInt(mcol.R), CInt(mcol.G), CInt(mcol.B))
    End Function


    ''' <summary>
    ''' A value below min gives min, a value above max gives max, and anything else is returned
    ''' unchanged.
    ''' </summary>
    Private Function Clamp(value As Integer, min As Integer, max As Integer) As Integer
        If value < min Then Return min
        If value > max Then Return max
        Return value
    End Function


    Private Function LerpColor(c1 As System.Drawing.Color, c2 As System.Drawing.Color, t As Double) As System.Drawing.Color
        ' Clamp t to [0..1] and guard NaN/Inf
        If Double.IsNaN(t) OrElse Double.IsInfinity(t) Then t = 0
        If t < 0 Then t = 0
        If t > 1 Then t = 1

        ' Each channel moves linearly from c1 toward c2. For example, red 255 to 0 at t = 0.25
        ' gives 191.25, which rounds to 191.
        Dim rD As Double = c1.R + (CDbl(c2.R) - CDbl(c1.R)) * t
        Dim gD As Double = c1.G + (CDbl(c2.G) - CDbl(c1.G)) * t
        Dim bD As Double = c1.B + (CDbl(c2.B) - CDbl(c1.B)) * t

        ' Math.Round with no mode rounds halves to even, and the result is held within the byte
        ' range 0 to 255.
        Dim r As Integer = Math.Min(255, Math.Max(0, Convert.ToInt32(Math.Round(rD))))
        Dim g As Integer = Math.Min(255, Math.Max(0, Convert.ToInt32(Math.Round(gD))))
        Dim b As Integer = Math.Min(255, Math.Max(0, Convert.ToInt32(Math.Round(bD))))

        Return System.Drawing.Color.FromArgb(255, r, g, b)
    End Function

    Private Function ToPptRgb(col As System.Drawing.Color) As Integer
        ' Ensure all values are within byte range
        Dim r As Long = CLng(Math.Max(0, Math.Min(255, CInt(col.R))))
        Dim g As Long = CLng(Math.Max(0, Math.Min(255, CInt(col.G))))
        Dim b As Long = CLng(Math.Max(0, Math.Min(255, CInt(col.B))))

        ' Compute PowerPoint's RGB-packed value (0xBBGGRR format)
        Dim pptRgb As Long = r Or (g << 8) Or (b << 16)

        ' Return as Integer safely (mask only if needed)
        Return CInt(pptRgb And &HFFFFFFL)
    End Function


    Private Function ColorToRgbLong(col As System.Drawing.Color) As Integer
        ' Packs the channels the same way as ToPptRgb but without the range step, since Color
        ' channels are already bytes.
        Return CInt(col.R) Or (CInt(col.G) << 8) Or (CInt(col.B) << 16)
    End Function


    Private Async Sub Apply_Click(sender As Object, e As RoutedEventArgs) Handles Apply.Click
        ' The loading window is shown first, so every return path below must close it.
        Dim loadingForm As New CCloading1() With {.LoadingMessage = "Inserting Map"}
        loadingForm.Show()

        If String.IsNullOrEmpty(selectedMap) Then
            MsgBox("Please select a map before applying.", vbExclamation)
            loadingForm.Close()
            Return
        End If

        Try
            Dim app = Globals.ThisAddIn.Application
            Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = app.ActivePresentation
            Dim baseMapPath As String = MapFolder

            ' The returned Boolean is not checked, so coloring runs even when insertion was
            ' skipped because the map is already on the slide. This lets Apply recolor an existing
            ' map.
            Await InsertMapShapeFromDigitalOceanAsync(selectedMap, baseMapPath, pres)

            ' Brings PowerPoint forward before coloring, which reads the selection and slide from
            ' app.ActiveWindow.
            app.Activate()
            ApplyHeatMapToMap(selectedMap)
            loadingForm.Close()
        Catch ex As Exception
            MsgBox("Error inserting map: " & ex.Message, vbCritical)
            loadingForm.Close()
            ' Only a failure closes this window as well. A successful apply leaves it open for
            ' another run.
            Me.Close()
        End Try
    End Sub


    Private Async Function InsertMapShapeFromDigitalOceanAsync(mapName As String, baseMapPath As String, presentation As Microsoft.Office.Interop.PowerPoint.Presentation) As Task(Of Boolean)
        Dim app = Globals.ThisAddIn.Application
        ' The temp file is named after the map and overwritten by FileMode.Create. The outer
        ' Finally removes it on every exit, including early returns.
        Dim tempFile As String = Path.Combine(Path.GetTempPath(), mapName & ".pptx")
        Dim fileExists As Boolean = False

        Try
            ' ----- Make sure a 2-column table is selected -----
            Dim sel As Microsoft.Office.Interop.PowerPoint.Selection = app.ActiveWindow.Selection
            If sel Is Nothing OrElse sel.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionNone OrElse sel.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionSlides OrElse sel.ShapeRange Is Nothing OrElse sel.ShapeRange.Count = 0 Then
                MsgBox("Please select a table first before inserting a map.", vbExclamation)
                Return False
            End If

            ' Unlike ApplyHeatMapToMap, this check looks only at the first selected shape and
            ' requires it to be a table shape.
            Dim selShape As Microsoft.Office.Interop.PowerPoint.Shape = sel.ShapeRange(1)
            If selShape.Type <> Microsoft.Office.Core.MsoShapeType.msoTable Then
                MsgBox("Please select a table (not text box or other shape).", vbExclamation)
                Return False
            End If

            Dim tbl As Microsoft.Office.Interop.PowerPoint.Table = selShape.Table
            If tbl.Columns.Count <> 2 Then
                MsgBox("Selected table must have exactly 2 columns to apply a map.", vbExclamation)
                Return False
            End If

            ' ----- Download the map file from storage -----
            Dim s3Config As New AmazonS3Config() With {
                .ServiceURL = GlobalData.endpointUrl,
                .ForcePathStyle = True
            }

            Using s3Client As New AmazonS3Client(GlobalData.accessKey, GlobalData.secretKey, s3Config)
                Dim mapKey As String = baseMapPath & mapName & ".pptx"
                Debug.WriteLine(String.Format("Checking for map file: {0}", mapKey))

                Try
                    Dim metaRequest As New GetObjectMetadataRequest() With {
                        .BucketName = GlobalData.spaceName,
                        .Key = mapKey
                    }
                    ' A 404 returns False with only a Debug line. Any other S3 error is rethrown
                    ' into the outer Catch, which shows it and returns False.
                    Await s3Client.GetObjectMetadataAsync(metaRequest)
                    fileExists = True
                Catch s3Ex As AmazonS3Exception
                    ' A missing object ends the method quietly. Any other S3 error reaches the
                    ' outer Catch, which shows it.
                    If s3Ex.StatusCode = System.Net.HttpStatusCode.NotFound Then
                        Debug.WriteLine(String.Format("Map not found: {0}", mapKey))
                        Return False
                    End If
                    Throw
                End Try

                If fileExists Then
                    Dim getRequest As New GetObjectRequest() With {
                        .BucketName = GlobalData.spaceName,
                        .Key = mapKey
                    }
                    Using response As GetObjectResponse = Await s3Client.GetObjectAsync(getRequest)
                        Using responseStream As Stream = response.ResponseStream
                            Using fileStream As New FileStream(tempFile, FileMode.Create, FileAccess.Write)
                                Await responseStream.CopyToAsync(fileStream)
                            End Using
                        End Using
                    End Using
                End If
            End Using

            ' ----- Skip if the map is already on the active slide -----
            Dim activeSlide As Microsoft.Office.Interop.PowerPoint.Slide = app.ActiveWindow.View.Slide
            ' A shape whose name equals the map name, or whose alternative text contains it,
            ' counts as already inserted. In that case the method returns False after the download
            ' and before opening the file.
            For Each existingShape As Microsoft.Office.Interop.PowerPoint.Shape In activeSlide.Shapes
                If String.Equals(existingShape.Name, mapName, StringComparison.InvariantCultureIgnoreCase) OrElse
                   (Not String.IsNullOrEmpty(existingShape.AlternativeText) AndAlso existingShape.AlternativeText.IndexOf(mapName, StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                    Return False
                End If
            Next

            ' ----- Open the downloaded file and copy the grouped map shape -----
            Dim sourcePres As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing
            Try
                ' The arguments are ReadOnly, Untitled and WithWindow in that order, so the source
                ' opens without a window and the user never sees it.
                sourcePres = app.Presentations.Open(tempFile, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse, Microsoft.Office.Core.MsoTriState.msoFalse)

                Dim mapShape As Microsoft.Office.Interop.PowerPoint.Shape = Nothing
                Dim mapSlide As Microsoft.Office.Interop.PowerPoint.Slide = Nothing

                For Each sourceSlide As Microsoft.Office.Interop.PowerPoint.Slide In sourcePres.Slides
                    For Each sourceShape As Microsoft.Office.Interop.PowerPoint.Shape In sourceSlide.Shapes
                        Try
                            If sourceShape.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                                Dim nameMatch As Boolean = sourceShape.Name.IndexOf(mapName, StringComparison.InvariantCultureIgnoreCase) >= 0
                                Dim altMatch As Boolean = sourceShape.AlternativeText.IndexOf(mapName, StringComparison.InvariantCultureIgnoreCase) >= 0

                                If nameMatch OrElse altMatch Then
                                    mapShape = sourceShape
                                    mapSlide = sourceSlide
                                    Exit For
                                End If
                            End If
                        Catch
                            ' Some shapes might throw on Type/Name access — ignore and continue
                        End Try
                    Next
                    ' Leaves the outer loop once the inner loop has found a match, because Exit
                    ' For only exits the inner loop.
                    If mapShape IsNot Nothing Then Exit For
                Next

                If mapShape Is Nothing Then
                    MsgBox(String.Format("No grouped shape found for '{0}' in {1}.", mapName, Path.GetFileName(tempFile)), vbExclamation)
                    Return False
                End If

                mapShape.Copy()
                ' Pasting with ppPasteShape keeps the group as native shapes, so its child items
                ' can still be filled one by one.
                Dim pasted As Microsoft.Office.Interop.PowerPoint.ShapeRange = activeSlide.Shapes.PasteSpecial(Microsoft.Office.Interop.PowerPoint.PpPasteDataType.ppPasteShape, Microsoft.Office.Core.MsoTriState.msoFalse, "", 0, "", Microsoft.Office.Core.MsoTriState.msoFalse)
                Dim newShape As Microsoft.Office.Interop.PowerPoint.Shape = pasted(1)
                ' The new group gets the map name as both its name and its alternative text, which
                ' is how the duplicate check above and the group search in ApplyHeatMapToMap find
                ' it.
                newShape.Name = mapName
                newShape.AlternativeText = mapName

                Return True
            Catch ex As Exception
                MsgBox(String.Format("Error inserting map '{0}': {1}", mapName, ex.Message), vbCritical)
                Return False
            Finally
                ' The source presentation is closed in this inner Finally, which runs before the
                ' outer Finally deletes the file it has open.
                If sourcePres IsNot Nothing Then sourcePres.Close()
            End Try

        Catch ex As Exception
            MsgBox("Error downloading or inserting map: " & ex.Message, vbCritical)
            Return False
        Finally
            ' Runs after the inner Finally has closed the source presentation, so the temp file is
            ' no longer held open when it is deleted.
            If File.Exists(tempFile) Then File.Delete(tempFile)
        End Try
    End Function

End Class
