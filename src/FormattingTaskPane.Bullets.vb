' Checks and fixes bullet formatting for a PowerPoint task pane by reading the "BulletStyles"
' array from StyleLibraryStore.GlobalStyleLibrary. Paragraphs are given levels from their left
' indents, compared against the entry for a level, and rewritten to that entry's visibility,
' character, font and indents. Results appear in ResultPanel as cards with a title, one checkbox
' per issue and a Fix button. A dictionary pairs each checkbox with an Action, and a click runs
' only the ticked actions before disabling the button. The shape probes wrap COM reads in Try so
' that a shape which throws reads as False, and the refresh button spins and reruns whichever scan
' currentSelectedButton points at.
Imports System.Net.Http
Imports System.Windows.Markup
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media.Animation
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core
Imports Microsoft.VisualBasic.Logging

Partial Public Class FormattingTaskPane
    Inherits System.Windows.Controls.UserControl

    ''' <summary>
    ''' Replaces the whole checkbox template in code: a horizontal StackPanel holding an 18x18
    ''' rounded box with a tick Path inside, followed by a ContentPresenter for the label. The
    ''' trigger setters reach the box and the tick by TargetName, so "CheckBoxBorder" and
    ''' "CheckPath" must stay in step with the names given to the factories.
    ''' </summary>
    Private Sub ApplyCustomCheckboxTemplate(cb As CheckBox)
        Try
            Dim panelFactory As New FrameworkElementFactory(GetType(StackPanel))
            panelFactory.SetValue(StackPanel.OrientationProperty, Orientation.Horizontal)
            ' Outer border (box appearance)
            Dim borderFactory As New FrameworkElementFactory(GetType(Border))
            borderFactory.Name = "CheckBoxBorder"
            borderFactory.SetValue(FrameworkElement.WidthProperty, 18.0)
            borderFactory.SetValue(FrameworkElement.HeightProperty, 18.0)
            borderFactory.SetValue(Border.CornerRadiusProperty, New CornerRadius(3))
            borderFactory.SetValue(Border.BackgroundProperty, Brushes.White)
            borderFactory.SetValue(Border.BorderBrushProperty, Brushes.Black)
            borderFactory.SetValue(Border.BorderThicknessProperty, New Thickness(1))
            borderFactory.SetValue(FrameworkElement.MarginProperty, New Thickness(0, 0, 8, 0))
            borderFactory.SetValue(FrameworkElement.VerticalAlignmentProperty, VerticalAlignment.Center)

            ' Path for checkmark (initially hidden)
            Dim checkPathFactory As New FrameworkElementFactory(GetType(System.Windows.Shapes.Path))
            checkPathFactory.Name = "CheckPath"
            ' Two strokes inside the 18-unit box, down-right from (4,8) to (7,11) and then up to
            ' (14,4), drawn with round caps.
            checkPathFactory.SetValue(System.Windows.Shapes.Path.DataProperty, Geometry.Parse("M 4 8 L 7 11 L 14 4")) ' Check geometry
            checkPathFactory.SetValue(System.Windows.Shapes.Shape.StrokeProperty, Brushes.Black)
            checkPathFactory.SetValue(System.Windows.Shapes.Shape.StrokeThicknessProperty, 2.0)
            checkPathFactory.SetValue(System.Windows.Shapes.Shape.StrokeStartLineCapProperty, PenLineCap.Round)
            checkPathFactory.SetValue(System.Windows.Shapes.Shape.StrokeEndLineCapProperty, PenLineCap.Round)
            checkPathFactory.SetValue(FrameworkElement.MarginProperty, New Thickness(0, 0, 2, 2))
            ' The tick starts collapsed, and only the checked trigger shows it, so unchecked and
            ' indeterminate states both draw an empty box.
            checkPathFactory.SetValue(UIElement.VisibilityProperty, Visibility.Collapsed)
            checkPathFactory.SetValue(System.Windows.Shapes.Shape.StrokeProperty, New SolidColorBrush(Color.FromRgb(0, 0, 0)))
            borderFactory.AppendChild(checkPathFactory)

            ' Content target (after border)
            Dim contentFactory As New FrameworkElementFactory(GetType(ContentPresenter))
            contentFactory.SetValue(FrameworkElement.VerticalAlignmentProperty, VerticalAlignment.Center)
            panelFactory.AppendChild(borderFactory)
            panelFactory.AppendChild(contentFactory)

            ' TargetType CheckBox lets the triggers watch IsChecked and IsMouseOver on the
            ' templated control itself.
            Dim template As New ControlTemplate(GetType(CheckBox)) With {.VisualTree = panelFactory}

            ' Triggers
            Dim checkedTrigger As New Trigger With {.Property = ToggleButton.IsCheckedProperty, .Value = True}
            ' Checked state keeps the white fill, thickens the border from 1 to 1.5 and reveals
            ' the tick.
            checkedTrigger.Setters.Add(New Setter(Border.BackgroundProperty, Brushes.White, "CheckBoxBorder"))
            checkedTrigger.Setters.Add(New Setter(Border.BorderBrushProperty, New SolidColorBrush(Color.FromRgb(0, 0, 0)), "CheckBoxBorder"))
            checkedTrigger.Setters.Add(New Setter(Border.BorderThicknessProperty, New Thickness(1.5), "CheckBoxBorder"))
            checkedTrigger.Setters.Add(New Setter(UIElement.VisibilityProperty, Visibility.Visible, "CheckPath"))

            ' Hover applies the same border values as the checked state, so a checked box under
            ' the mouse looks the same whichever trigger wins.
            Dim hoverTrigger As New Trigger With {.Property = UIElement.IsMouseOverProperty, .Value = True}
            hoverTrigger.Setters.Add(New Setter(Border.BorderBrushProperty, New SolidColorBrush(Color.FromRgb(0, 0, 0)), "CheckBoxBorder"))
            hoverTrigger.Setters.Add(New Setter(Border.BorderThicknessProperty, New Thickness(1.5), "CheckBoxBorder"))

            template.Triggers.Add(checkedTrigger)
            template.Triggers.Add(hoverTrigger)

            cb.Template = template
        Catch ex As Exception
            ' On failure the checkbox keeps whatever template it had before.
            MessageBox.Show("Error Applying Custome Design!")
        End Try
    End Sub

    ''' <summary>
    ''' Descriptions and actions are paired by index, so actions needs at least descriptions.Count
    ''' entries; extra actions are ignored. If actions is too short, actions(i) throws and the Catch
    ''' runs before the card reaches ResultPanel, so nothing is shown.
    ''' </summary>
    Private Sub AddGroupedBulletIssue(title As String, descriptions As List(Of String), actions As List(Of Action))
        Try
            Dim outerBorder As New Border() With {
              .CornerRadius = New CornerRadius(5),
              .Background = Brushes.White,
              .Margin = New Thickness(0, 0, 10, 10),
              .Padding = New Thickness(10)
            }
            Dim container As New StackPanel()
            Dim titleBlock As New TextBlock() With {.Text = title, .FontWeight = FontWeights.Bold, .FontSize = 12}
            container.Children.Add(titleBlock)
            ' Keys are the checkbox instances themselves; the click handler reads IsChecked at
            ' click time, so ticks can change freely until Fix is pressed.
            Dim checkboxActions As New Dictionary(Of CheckBox, Action)
            For i As Integer = 0 To descriptions.Count - 1
                Dim checkbox As New CheckBox() With {
                  .Content = $"Bullet mismatch: {descriptions(i)}",
                  .FontSize = 10,
                  .Margin = New Thickness(0, 5, 0, 5)
                }
                ApplyCustomCheckboxTemplate(checkbox)
                checkboxActions(checkbox) = actions(i)
                container.Children.Add(checkbox)
            Next
            Dim btnFix As New Button() With {.Content = "Fix", .Margin = New Thickness(0, 5, 0, 0), .Width = 100, .Height = 30, .HorizontalAlignment = HorizontalAlignment.Left}
            StyleModernFixButton(btnFix)

            ' Runs the action of every ticked box, then disables and relabels the button even if
            ' nothing was ticked, so each card can be fixed only once. The handler runs later on
            ' click, outside the surrounding Try, so an exception from an action is not caught
            ' here.
            AddHandler btnFix.Click, Sub()
                                         For Each checkbox As CheckBox In checkboxActions.Keys
                                             If checkbox.IsChecked = True Then
                                                 checkboxActions(checkbox).Invoke()
                                             End If
                                         Next
                                         btnFix.IsEnabled = False
                                         btnFix.Content = "Fixed"
                                         btnFix.Background = Brushes.Gray
                                     End Sub
            container.Children.Add(btnFix)
            outerBorder.Child = container
            ResultPanel.Children.Add(outerBorder)
        Catch ex As Exception
            MessageBox.Show("Error Adding Bullet Issue!")
        End Try
    End Sub

    ''' <summary>
    ''' Adds one checkbox per action, and each one has the same label, "itemLabel (count)"; count is
    ''' only shown and never checked against actions.Count. For example, itemLabel "Font", count 3
    ''' and two actions give two boxes both reading "Font (3)". Unlike the bullet card, there is no
    ''' outer Border.
    ''' </summary>
    Private Sub AddGroupedSimple(title As String, itemLabel As String, count As Integer, actions As List(Of Action))
        Try
            Dim container As New StackPanel() With {.Margin = New Thickness(0, 0, 10, 10)}
            Dim titleBlock As New TextBlock With {.Text = title, .FontWeight = FontWeights.Bold, .FontSize = 12}
            container.Children.Add(titleBlock)
            Dim checkboxActions As New Dictionary(Of CheckBox, Action)
            For Each a In actions
                AddCheckbox(container, $"{itemLabel} ({count})", checkboxActions, a, Nothing, Nothing, False)
            Next

            Dim btnFix As New Button() With {.Content = "Fix", .Margin = New Thickness(0, 5, 0, 0), .Width = 100, .Height = 30, .HorizontalAlignment = HorizontalAlignment.Left}
            StyleModernFixButton(btnFix)
            AddHandler btnFix.Click, Sub()
                                         For Each checkbox As CheckBox In checkboxActions.Keys
                                             If checkbox.IsChecked = True Then
                                                 checkboxActions(checkbox).Invoke()
                                             End If
                                         Next
                                         btnFix.IsEnabled = False
                                         btnFix.Content = "Fixed"
                                         btnFix.Background = Brushes.Gray
                                     End Sub
            container.Children.Add(btnFix)
            ResultPanel.Children.Add(container)
        Catch ex As Exception
            MessageBox.Show("Error Adding Group Simple")
        End Try
    End Sub

    ''' <summary>
    ''' Returns issue texts for one paragraph against the style entry whose Level equals the given
    ''' level. The loop scores entries whose name starts with "bulletlevel", ignoring case, by
    ''' |LeftIndent − Hanging| + |FirstLineIndent − Indent|. For example, indents 36 and −18 against
    ''' Hanging 36 and Indent −18 score 0. Each improving score sets matchedLevel to the passed
    ''' level, so the result is that level once any such entry scores below Single.MaxValue, and −1
    ''' (an empty list) when there is none.
    ''' </summary>
    Public Function DetectBulletMismatch(paragraph As TextRange2, level As Integer) As List(Of String)
        Try
            Dim mismatches As New List(Of String)
            Dim bulletStyle As Dictionary(Of String, Object) = Nothing
            If StyleLibraryStore.GlobalStyleLibrary Is Nothing Then Return mismatches
            ' A missing "BulletStyles" key or a non-array value throws here and ends in the Catch.
            Dim bullets = CType(StyleLibraryStore.GlobalStyleLibrary("BulletStyles"), JArray).Select(Function(j) j.ToObject(Of Dictionary(Of String, Object))()).ToList()
            Dim actualLeftIndent As Single = paragraph.ParagraphFormat.LeftIndent
            Dim actualFirstLineIndent As Single = paragraph.ParagraphFormat.FirstLineIndent
            Dim matchedLevel As Integer = -1
            Dim smallestDifference As Single = Single.MaxValue
            For Each bullet In bullets
                Dim bulletName As String = bullet("Name").ToString().ToLower()
                If Not bulletName.StartsWith("bulletlevel") Then Continue For
                Dim expectedHanging As Single = CType(bullet("Hanging"), Single)
                Dim expectedIndent As Single = CType(bullet("Indent"), Single)
                Dim difference As Single = Math.Abs(actualLeftIndent - expectedHanging) + Math.Abs(actualFirstLineIndent - expectedIndent)
                If difference < smallestDifference Then
                    smallestDifference = difference
                    matchedLevel = level
                End If
            Next
            If matchedLevel = -1 Then Return mismatches
            ' First throws when no entry has that Level, and the Catch then reports it.
            bulletStyle = bullets.First(Function(b) CInt(b("Level")) = matchedLevel)

            ' Compare bullet visibility
            Dim shouldBulletBeVisible As Boolean = If(bulletStyle.ContainsKey("BulletVisible"), CBool(bulletStyle("BulletVisible")), True)
            If paragraph.ParagraphFormat.Bullet.Visible <> shouldBulletBeVisible Then
                mismatches.Add("Bullet visibility mismatch")
            End If

            ' Only check bullet character & font if the bullet is supposed to be visible
            If shouldBulletBeVisible Then
                ' Compare bullet character if available
                If bulletStyle.ContainsKey("BulletCharacter") Then
                    ' The style stores the bullet character as an integer code and compares it
                    ' with Bullet.Character.
                    Dim expectedChar As Integer = CType(bulletStyle("BulletCharacter"), Integer)
                    If paragraph.ParagraphFormat.Bullet.Character <> expectedChar Then
                        mismatches.Add("Bullet character mismatch")
                    End If
                End If
                ' Compare bullet font if available
                If bulletStyle.ContainsKey("BulletFont") Then
                    Dim expectedFont As String = bulletStyle("BulletFont").ToString()
                    ' When the bullet has no Font object, the font check is skipped and no
                    ' mismatch is recorded.
                    If paragraph.ParagraphFormat.Bullet.Font IsNot Nothing Then
                        Dim actualFont As String = paragraph.ParagraphFormat.Bullet.Font.Name
                        If actualFont <> expectedFont Then
                            mismatches.Add("Bullet font mismatch")
                        End If
                    End If
                End If
            End If

            ' Indents are compared exactly, with no tolerance, so 35.9 against 36 is reported.
            ' Indent pairs with FirstLineIndent and Hanging with LeftIndent, the same pairing
            ' ApplyBulletStyleToParagraph writes.
            If paragraph.ParagraphFormat.FirstLineIndent <> CSng(bulletStyle("Indent")) Then
                mismatches.Add("First line indent mismatch")
            End If
            If paragraph.ParagraphFormat.LeftIndent <> CSng(bulletStyle("Hanging")) Then
                mismatches.Add("Left indent mismatch")
            End If

            Return mismatches
        Catch ex As Exception
            ' After this message the function ends without a Return, so callers receive Nothing
            ' instead of a list.
            MessageBox.Show("Error! No bullet Detected!")
        End Try
    End Function

    ''' <summary>
    ''' Maps each 1-based paragraph index to a level using a stack of distinct left indents,
    ''' treating indents within 1 point as equal. For example, indents 0, 36, 36.5, 72 and 0 give
    ''' levels 1, 2, 2, 3 and 1. An empty range returns an empty dictionary, and on an exception the
    ''' function returns Nothing.
    ''' </summary>
    Public Function DetectBulletLevelsFromTextbox(textRange As TextRange2) As Dictionary(Of Integer, Integer)
        Try
            Dim paragraphLevels As New Dictionary(Of Integer, Integer)
            Dim previousIndent As Single = -1.0F

            Dim levelStack As New Stack(Of Single)
            Dim currentLevel As Integer = 1

            For i As Integer = 1 To textRange.Paragraphs().Count
                Dim para As TextRange2 = textRange.Paragraphs(i)
                Dim indent As Single = para.ParagraphFormat.LeftIndent

                ' The first paragraph sets the base indent and is always level 1, whatever its
                ' indent.
                If i = 1 Then
                    levelStack.Push(indent)
                    paragraphLevels(i) = 1
                    Continue For
                End If

                ' Only an indent more than 1 point deeper than the top of the stack opens a new
                ' level; the level equals the stack depth.
                If indent > levelStack.Peek() + 1 Then
                    levelStack.Push(indent)
                    currentLevel = levelStack.Count
                ElseIf indent < levelStack.Peek() - 1 Then
                    ' The first indent is never popped, so the level never drops below 1. An
                    ' indent between two stacked values is pushed after popping, so 0, 36, 72, 50
                    ' gives 50 level 3, as for a later 50.
                    While levelStack.Count > 1 AndAlso indent < levelStack.Peek() - 1
                        levelStack.Pop()
                    End While
                    If indent > levelStack.Peek() + 1 Then levelStack.Push(indent)
                    currentLevel = levelStack.Count
                End If

                ' An indent within ±1 point of the top keeps the previous paragraph's level.
                paragraphLevels(i) = currentLevel
            Next

            Return paragraphLevels
        Catch ex As Exception
            MessageBox.Show("Error! Bullet level does not found!")
        End Try
    End Function

    ''' <summary>
    ''' Shared, so Fix actions can call it without a pane instance. It takes the first entry with a
    ''' matching Level, with no name filter, and does nothing for a null paragraph, a missing
    ''' library or an unknown level. Visibility is written first, and character and font only when
    ''' the bullet is visible.
    ''' </summary>
    Public Shared Sub ApplyBulletStyleToParagraph(level As Integer, para As TextRange2)
        Try
            If para Is Nothing Then Exit Sub
            If StyleLibraryStore.GlobalStyleLibrary Is Nothing Then Exit Sub
            Dim bulletStyles = CType(StyleLibraryStore.GlobalStyleLibrary("BulletStyles"), JArray).Select(Function(j) j.ToObject(Of Dictionary(Of String, Object))()).ToList()
            Dim selectedBullet = bulletStyles.FirstOrDefault(Function(b) CInt(b("Level")) = level)
            If selectedBullet Is Nothing Then Exit Sub

            Dim shouldBeVisible As Boolean = If(selectedBullet.ContainsKey("BulletVisible"), CBool(selectedBullet("BulletVisible")), True)
            ' Writes msoTrue or msoFalse explicitly, which clears any mixed state across the
            ' range.
            para.ParagraphFormat.Bullet.Visible = If(shouldBeVisible, MsoTriState.msoTrue, MsoTriState.msoFalse)
            If shouldBeVisible Then
                ' Apply bullet character and font if available
                If selectedBullet.ContainsKey("BulletCharacter") Then
                    para.ParagraphFormat.Bullet.Character = CInt(selectedBullet("BulletCharacter"))
                End If
                ' The font is set only when the bullet already exposes a Font object.
                If selectedBullet.ContainsKey("BulletFont") AndAlso para.ParagraphFormat.Bullet.Font IsNot Nothing Then
                    para.ParagraphFormat.Bullet.Font.Name = selectedBullet("BulletFont").ToString()
                End If
            End If
            ' Apply indentation settings always
            If selectedBullet.ContainsKey("Indent") Then
                ' Indents are written even for hidden bullets, matching DetectBulletMismatch,
                ' which checks them unconditionally.
                para.ParagraphFormat.FirstLineIndent = CSng(selectedBullet("Indent"))
            End If
            If selectedBullet.ContainsKey("Hanging") Then
                para.ParagraphFormat.LeftIndent = CSng(selectedBullet("Hanging"))
            End If
        Catch ex As Exception
            MessageBox.Show("Error Applying bullet")
        End Try
    End Sub

    ''' <summary>
    ''' Returns a short label from the first line of the shape's trimmed text. A first line longer
    ''' than 40 characters is cut to 20 characters plus "...", so a 45-character line becomes 23
    ''' characters, while exactly 40 is kept whole. Shapes without text give "", and on an exception
    ''' the function returns Nothing.
    ''' </summary>
    Private Function GetSampleText(shape As PowerPoint.Shape) As String
        Try
            If shape.HasTextFrame <> MsoTriState.msoTrue OrElse shape.TextFrame2.HasText <> MsoTriState.msoTrue Then
                Return ""
            End If
            Dim text As String = shape.TextFrame2.TextRange.Text.Trim()
            If String.IsNullOrEmpty(text) Then
                Return ""
            End If
            ' The text is split on CR or LF alone, so either line ending ends the first line.
            Dim firstLine As String = text.Split(New String() {vbCr, vbLf}, StringSplitOptions.None)(0)
            If firstLine.Length > 40 Then
                Return firstLine.Substring(0, 20) & "..."
            Else
                Return firstLine
            End If
        Catch ex As Exception
            MessageBox.Show("Error getting sample text!")
        End Try
    End Function

    Private Function SafeHasTextFrame(shape As PowerPoint.Shape) As Boolean
        Try
            ' Tests against msoFalse rather than for msoTrue, so a mixed state passes. Any
            ' exception from the COM shape gives False.
            Return shape.HasTextFrame <> MsoTriState.msoFalse AndAlso shape.TextFrame2 IsNot Nothing AndAlso shape.TextFrame2.HasText <> MsoTriState.msoFalse
        Catch
            Return False
        End Try
    End Function

    Private Function SafeHasTable(shape As PowerPoint.Shape) As Boolean
        Try
            ' Same pattern as the text probe: not-false plus a non-null Table, with False on any
            ' exception.
            Return shape.HasTable <> MsoTriState.msoFalse AndAlso shape.Table IsNot Nothing
        Catch
            Return False
        End Try
    End Function

    Private Function SafeHasChart(shape As PowerPoint.Shape) As Boolean
        Try
            ' Same pattern for charts.
            Return shape.HasChart <> MsoTriState.msoFalse AndAlso shape.Chart IsNot Nothing
        Catch
            Return False
        End Try
    End Function

    ' Function to check if the fill color is accessible
    Private Function SafeFillCheck(shape As PowerPoint.Shape) As Boolean
        Try
            ' True only for a visible solid fill; gradient, pattern, picture and hidden fills give
            ' False, as does any exception.
            Return shape.Fill.Visible = MsoTriState.msoTrue AndAlso shape.Fill.Type = MsoFillType.msoFillSolid
        Catch
            Return False
        End Try
    End Function

    Private Sub BtnRefresh_Click(sender As Object, e As RoutedEventArgs) Handles BtnRefresh.Click
        Dim rotateAnimation As New DoubleAnimation With {
            .From = 0,
            .To = 360,
            .Duration = New Duration(TimeSpan.FromMilliseconds(500)),
            .EasingFunction = New CircleEase With {.EasingMode = EasingMode.EaseInOut}
        }
        ' The cast requires RenderTransform to be a RotateTransform; otherwise it throws, and with
        ' no Try here the rescan below does not run.
        Dim rotateTransform As RotateTransform = CType(BtnRefresh.RenderTransform, RotateTransform)
        rotateTransform.BeginAnimation(RotateTransform.AngleProperty, rotateAnimation)
        ' Reruns the scan matching the highlighted button; when neither button is selected, the
        ' click only spins.
        If currentSelectedButton Is StartScan Then
            StartScan_Click(StartScan, Nothing)
        ElseIf currentSelectedButton Is BtnByGeneral Then
            BtnByGeneral_Click(BtnByGeneral, Nothing)
        End If
    End Sub
End Class
