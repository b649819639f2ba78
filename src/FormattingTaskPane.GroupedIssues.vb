' Builds the WPF blocks of the task pane that show grouped formatting results: a white rounded
' border holding a bold title, the group's items and a Fix button whose click passes that border
' to FixAllGroupColorCheckboxIssues. AddGroupedIssue turns a map of issue titles to fix actions
' into one checkbox per issue. For each action it recovers a PowerPoint shape from the lambda's
' captured variables with TryGetFirstShapeFromAction, then groups the shapes by slide into a
' collapsible list of clickable slide entries. Each checkbox is paired with an action that runs
' all of its issue's fixes and is stored in the shared AllCheckboxActionsByGeneral. Finished
' groups are appended to ResultPanel and recorded in AllGroupBordersByGeneral.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Input
Imports System.Windows.Media
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Partial Public Class FormattingTaskPane
    Inherits UserControl

#Region "Global Variables"

    ' Group Holder for All Generals

#End Region

#Region "UI Component Creation"

    ''' <summary>
    ''' Builds a Fix button whose look comes entirely from a style and control template made in
    ''' code, and wires its click to the given group container; if construction throws, a message
    ''' box is shown and Nothing is returned, so callers must check the result.
    ''' </summary>
    Public Function CreateFixButtonForColorGroup(groupContainer As Border, outerStack As StackPanel) As Button
        Try
            Dim fixButton As New Button() With {
                .Content = "Fix",
                .Margin = New Thickness(0, 10, 0, 0),
                .Width = 100,
                .Height = 30,
                .HorizontalAlignment = HorizontalAlignment.Left,
                .FontFamily = New System.Windows.Media.FontFamily("Visby CF"),
                .FontSize = 12,
                .FontWeight = FontWeights.Bold
            }

            ' The initializer above sets Margin, FontSize and FontFamily as local values, which
            ' outrank style setters in WPF, so the button keeps its top margin of 10 even though
            ' the style sets Margin to 0.
            Dim fixButtonStyle As New Style(GetType(Button))
            fixButtonStyle.Setters.Add(New Setter(Button.BorderBrushProperty, Brushes.Transparent))
            fixButtonStyle.Setters.Add(New Setter(Button.BorderThicknessProperty, New Thickness(0)))
            fixButtonStyle.Setters.Add(New Setter(Button.BackgroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("#D9D9D9"), Color))))
            fixButtonStyle.Setters.Add(New Setter(Button.ForegroundProperty, Brushes.Black))
            fixButtonStyle.Setters.Add(New Setter(Button.MarginProperty, New Thickness(0)))
            fixButtonStyle.Setters.Add(New Setter(Button.FontSizeProperty, 12.0))
            fixButtonStyle.Setters.Add(New Setter(Button.FontFamilyProperty, New FontFamily("Visby CF")))

            ' The template replaces the default button chrome with a Border named "border" so the
            ' triggers below can target it by name; its background, brush and thickness are bound
            ' to the button's own properties, so the style's #D9D9D9 background is what shows at
            ' rest.
            Dim buttonTemplate As New FrameworkElementFactory(GetType(Border))
            buttonTemplate.Name = "border"
            buttonTemplate.SetValue(Border.CornerRadiusProperty, New CornerRadius(2.5))
            buttonTemplate.SetBinding(Border.BackgroundProperty, New Binding("Background") With {.RelativeSource = New RelativeSource(RelativeSourceMode.TemplatedParent)})
            buttonTemplate.SetBinding(Border.BorderBrushProperty, New Binding("BorderBrush") With {.RelativeSource = New RelativeSource(RelativeSourceMode.TemplatedParent)})
            buttonTemplate.SetBinding(Border.BorderThicknessProperty, New Binding("BorderThickness") With {.RelativeSource = New RelativeSource(RelativeSourceMode.TemplatedParent)})

            Dim presenter As New FrameworkElementFactory(GetType(ContentPresenter))
            presenter.SetValue(ContentPresenter.HorizontalAlignmentProperty, HorizontalAlignment.Center)
            presenter.SetValue(ContentPresenter.VerticalAlignmentProperty, VerticalAlignment.Center)
            presenter.SetValue(ContentPresenter.RecognizesAccessKeyProperty, True)
            ' The button's Padding becomes the margin around the centred content.
            presenter.SetBinding(ContentPresenter.MarginProperty, New Binding("Padding") With {.RelativeSource = New RelativeSource(RelativeSourceMode.TemplatedParent)})
            buttonTemplate.AppendChild(presenter)

            Dim template As New ControlTemplate(GetType(Button)) With {
        .VisualTree = buttonTemplate
    }

            ' These setters name "border", so they recolour the template's border rather than the
            ' button's Background, which stays #D9D9D9 underneath.
            Dim hoverTrigger As New Trigger() With {.Property = UIElement.IsMouseOverProperty, .Value = True}
            hoverTrigger.Setters.Add(New Setter(Border.BackgroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("#BEBEBE"), Color)), "border"))
            hoverTrigger.Setters.Add(New Setter(Button.ForegroundProperty, Brushes.Black))
            template.Triggers.Add(hoverTrigger)

            ' The pressed trigger is added after the hover trigger, and later triggers win when
            ' both apply, so a pressed button under the mouse shows #333333 with white text rather
            ' than the hover grey.
            Dim pressedTrigger As New Trigger() With {.Property = ButtonBase.IsPressedProperty, .Value = True}
            pressedTrigger.Setters.Add(New Setter(Border.BackgroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("#333333"), Color)), "border"))
            pressedTrigger.Setters.Add(New Setter(Button.ForegroundProperty, Brushes.White))
            pressedTrigger.Setters.Add(New Setter(Button.FontWeightProperty, FontWeights.Bold))
            template.Triggers.Add(pressedTrigger)

            ' Disabled state: the border turns #AAAAAA and the text #575757.
            Dim disabledTrigger As New Trigger() With {.Property = UIElement.IsEnabledProperty, .Value = False}
            disabledTrigger.Setters.Add(New Setter(Border.BackgroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("#AAAAAA"), Color)), "border"))
            disabledTrigger.Setters.Add(New Setter(Button.ForegroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("#575757"), Color))))
            template.Triggers.Add(disabledTrigger)

            fixButtonStyle.Setters.Add(New Setter(Button.TemplateProperty, template))

            fixButton.Style = fixButtonStyle
            ' The lambda captures groupContainer, so each button fixes only the group it was
            ' created for.
            AddHandler fixButton.Click, Sub() FixAllGroupColorCheckboxIssues(groupContainer)
            Return fixButton
        Catch ex As Exception
            MessageBox.Show("Error creating styled button: " & ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns a rounded white border whose only content is a StackPanel holding the bold title;
    ''' that stack is reachable only through the border's Child.
    ''' </summary>
    Public Function CreateGroupedContainer(title As String) As Border
        Dim groupBorder As New Border() With {
            .CornerRadius = New CornerRadius(5),
            .Background = Brushes.White,
            .Margin = New Thickness(0, 0, 10, 15),
            .Padding = New Thickness(10)
        }

        ' Stack that holds the group's components
        Dim groupStack As New StackPanel()

        ' Header title
        Dim titleBlock As New TextBlock() With {
            .Text = title,
            .FontWeight = FontWeights.Bold,
            .FontSize = 12
        }
        groupStack.Children.Add(titleBlock)

        ' Finally, assign the stack to the container
        groupBorder.Child = groupStack

        Return groupBorder
    End Function
    ''' <summary>
    ''' Builds the "Colors" group from element factories, each invoked once and in list order, with
    ''' their results stacked under the header and above the Fix button. If any factory throws, the
    ''' Catch runs before the border is added to ResultPanel, so nothing from this call appears.
    ''' </summary>
    Private Sub AddGroupedColorIssue(containers As List(Of Func(Of UIElement)))
        Try
            Dim outerBorder As New Border() With {
                .CornerRadius = New CornerRadius(5),
                .Background = Brushes.White,
                .Margin = New Thickness(0, 0, 10, 10),
                .Padding = New Thickness(10)
            }
            Dim groupStack As New StackPanel()

            ' Group header
            groupStack.Children.Add(New TextBlock() With {
            .Text = "Colors",
            .FontWeight = FontWeights.Bold,
            .FontSize = 12
        })

            For Each containerFunc In containers
                groupStack.Children.Add(containerFunc.Invoke())
            Next

            ' Fix button below the content
            Dim fixButton As New Button() With {
            .Content = "Fix",
            .Margin = New Thickness(0, 5, 0, 0),
            .Width = 100,
            .Height = 30,
            .HorizontalAlignment = HorizontalAlignment.Left
        }
            StyleModernFixButton(fixButton)
            ' The click hands the whole outer border to FixAllGroupColorCheckboxIssues, which
            ' receives the group's container rather than a list of actions.
            AddHandler fixButton.Click, Sub() FixAllGroupColorCheckboxIssues(outerBorder)
            groupStack.Children.Add(fixButton)

            outerBorder.Child = groupStack
            ResultPanel.Children.Add(outerBorder)
            ' Records the border in the same shared list that AddGroupedIssue appends to.
            AllGroupBordersByGeneral.Add(outerBorder)

        Catch ex As Exception
            MessageBox.Show("Error Adding Group Color Issue!")
        End Try
    End Sub
    ''' <summary>
    ''' Finds a shape through the lambda behind an action: variables a lambda captures live as
    ''' fields of its Target object, so the fields are scanned and the first non-null value of a
    ''' Shape-compatible field type is returned. The result is Nothing when Target is Nothing, when
    ''' no such field holds a value, or when reflection throws, because the empty Catch swallows the
    ''' error.
    ''' </summary>
    Private Function TryGetFirstShapeFromAction(act As Action) As Microsoft.Office.Interop.PowerPoint.Shape
        Try
            Dim target = act.Target
            If target IsNot Nothing Then
                Dim fields = target.GetType().GetFields(System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Public)
                For Each field In fields
                    ' Only fields declared as Shape or a subtype match; a shape held in a field
                    ' typed Object is not found.
                    If GetType(Microsoft.Office.Interop.PowerPoint.Shape).IsAssignableFrom(field.FieldType) Then
                        Dim value = CType(field.GetValue(target), Microsoft.Office.Interop.PowerPoint.Shape)
                        If value IsNot Nothing Then Return value
                    End If
                Next
            End If
        Catch
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds one group border titled groupTitle with one row per fixMap entry (checkbox, expand
    ''' toggle and per-slide list), followed by a shared Fix button.
    ''' </summary>
    Private Sub AddGroupedIssue(groupTitle As String, fixMap As Dictionary(Of String, List(Of Action)))
        Try
            Dim pres = Globals.ThisAddIn.Application.ActivePresentation
            ' Outer container for the group
            Dim groupBorder As New Border() With {
            .CornerRadius = New CornerRadius(5),
            .Background = Brushes.White,
            .Margin = New Thickness(0, 0, 10, 10),
            .Padding = New Thickness(10)
        }
            Dim groupStack As New StackPanel()

            ' Header
            groupStack.Children.Add(New TextBlock() With {
            .Text = groupTitle,
            .FontWeight = FontWeights.Bold,
            .FontSize = 12
        })
            Dim groupCheckboxActions As New Dictionary(Of CheckBox, Action)()
            Dim customCheckbox As CheckBox

            ' One container per issue (e.g., Vanity Color)
            For Each entry In fixMap
                Dim issueTitle As String = entry.Key
                Dim fixActions = entry.Value
                ' Shapes for this issue are bucketed by slide number; for example, three actions
                ' whose shapes sit on slides 2, 2 and 5 give {2: two shapes, 5: one shape}, shown
                ' as "Slide 2 (2)" and "Slide 5 (1)". Actions with no recoverable shape still
                ' count toward the checkbox total but get no slide entry.
                Dim shapesBySlide As New Dictionary(Of Integer, List(Of Microsoft.Office.Interop.PowerPoint.Shape))

                ' Use TryGetFirstShapeFromAction to get associated shape for each action
                For Each fixAction In fixActions
                    Dim shape = TryGetFirstShapeFromAction(fixAction)
                    If shape IsNot Nothing Then
                        ' SlideIndex is read late-bound through Parent; if the parent object has
                        ' no such member the call throws and the outer Catch abandons the whole
                        ' group.
                        Dim slideIndex As Object = shape.Parent.SlideIndex
                        If Not shapesBySlide.ContainsKey(CInt(slideIndex)) Then
                            shapesBySlide(CInt(slideIndex)) = New List(Of Microsoft.Office.Interop.PowerPoint.Shape)
                        End If
                        shapesBySlide(CInt(slideIndex)).Add(shape)
                    End If
                Next

                Dim shapeStack As New StackPanel() With {.Margin = New Thickness(0, 5, 0, 5)}
                Dim toggleOpenClosedShapeButtonBlockHolder As New ToggleButton() With {
            .Content = "▾",
            .FontSize = 12,
            .Margin = New Thickness(6, 0, 0, 0),
            .VerticalAlignment = VerticalAlignment.Center,
            .HorizontalAlignment = HorizontalAlignment.Center,
            .Width = 16,
            .Height = 16,
            .Background = Brushes.Transparent,
            .BorderThickness = New Thickness(0),
            .Foreground = Brushes.Black,
            .Cursor = Cursors.Hand
        }

                Dim toggleStyle As New Style(GetType(ToggleButton))
                toggleStyle.Setters.Add(New Setter(ToggleButton.BackgroundProperty, Brushes.Transparent))

                Dim checkedTrigger As New Trigger() With {.Property = ToggleButton.IsCheckedProperty, .Value = True}
                checkedTrigger.Setters.Add(New Setter(ToggleButton.BackgroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("#C7C7C7"), Color))))
                toggleStyle.Triggers.Add(checkedTrigger)

                toggleOpenClosedShapeButtonBlockHolder.Style = toggleStyle

                ' The slide list starts collapsed and is shown or hidden by the toggle's Checked
                ' and Unchecked handlers below.
                Dim shapeListPanel As New StackPanel() With {
            .Margin = New Thickness(23, 2, 0, 0),
            .Visibility = Visibility.Collapsed
        }

                ' Create a border to loop through each Slide Holding a Shape Holding the Issue Ect. for the Toggles to work
                For Each kvp In shapesBySlide.OrderBy(Function(s) s.Key)
                    ' slideNumber and shapes are declared inside the loop, so each entry's click
                    ' lambda keeps its own slide's values.
                    Dim slideNumber As Integer = kvp.Key
                    Dim shapes As List(Of PowerPoint.Shape) = kvp.Value

                    ' Clickable shape block
                    Dim slideTextBlock As New TextBlock() With {
                .Text = $"Slide {slideNumber} ({shapes.Count})",
                .FontSize = 10,
                .Foreground = New SolidColorBrush(Color.FromRgb(154, 154, 154)),
                .FontStyle = FontStyles.Italic,
                .Padding = New Thickness(3),
                .VerticalAlignment = VerticalAlignment.Center,
                .HorizontalAlignment = HorizontalAlignment.Left,
                .Margin = New Thickness(0, 0, 10, 0)
            }
                    Dim shapeBorder As New Border()
                    shapeBorder.CornerRadius = New CornerRadius(4)
                    shapeBorder.Background = New SolidColorBrush(Color.FromRgb(243, 243, 243))
                    shapeBorder.Child = slideTextBlock
                    shapeBorder.Margin = New Thickness(3)
                    shapeBorder.Height = 25
                    shapeBorder.Width = 200
                    shapeBorder.HorizontalAlignment = HorizontalAlignment.Left
                    shapeBorder.Cursor = Cursors.Hand
                    ' Releasing the left mouse button on an entry calls SelectSlide with that
                    ' slide's number and shapes.
                    AddHandler shapeBorder.MouseLeftButtonUp, Sub() SelectSlide(slideNumber, shapes)
                    shapeListPanel.Children.Add(shapeBorder)
                Next

                ' HideShapeButtonsOnCursorLeave is attached to each issue's slide list separately.
                AddHandler shapeListPanel.MouseLeave, AddressOf HideShapeButtonsOnCursorLeave

                ' Stack to hold checkbox and toggle button
                Dim checkboxContainer As New StackPanel() With {
            .Orientation = Orientation.Horizontal
        }

                ' Checkbox
                ' This is a custom Check Box for Color Checking Functions
                customCheckbox = New CheckBox() With {
                    .Content = issueTitle & $" ({fixActions.Count})",
                    .FontSize = 10,
                    .VerticalContentAlignment = VerticalAlignment.Center,
                    .HorizontalContentAlignment = HorizontalAlignment.Left
                }
                ' customCheckbox is declared outside the loop and reassigned each pass, so this
                ' per-iteration copy is what the dictionaries hold, keeping each entry tied to its
                ' own checkbox.
                Dim captureCheckbox As CheckBox = customCheckbox

                ' Apply style using helper
                ApplyCustomCheckboxTemplate(captureCheckbox)

                checkboxContainer.Children.Add(captureCheckbox)
                checkboxContainer.Children.Add(toggleOpenClosedShapeButtonBlockHolder)

                ' Add to one stack
                shapeStack.Children.Add(checkboxContainer)
                shapeStack.Children.Add(shapeListPanel)

                ' This toggles the shape blocks open and closed
                AddHandler toggleOpenClosedShapeButtonBlockHolder.Checked, Sub() shapeListPanel.Visibility = Visibility.Visible
                AddHandler toggleOpenClosedShapeButtonBlockHolder.Unchecked, Sub() shapeListPanel.Visibility = Visibility.Collapsed

                ' Collects the checkbox with its fix actions
                Dim capturedFixAction As Action = Sub()
                                                      For Each fixAction In fixActions
                                                          fixAction.Invoke()
                                                      Next
                                                  End Sub
                ' The combined action runs every fix action of this issue in list order. It is
                ' keyed by its checkbox both in the per-call dictionary and in the shared
                ' AllCheckboxActionsByGeneral, which is created on first use. Assigning by index
                ' replaces any existing entry for the same checkbox instead of throwing.
                groupCheckboxActions(captureCheckbox) = capturedFixAction
                If AllCheckboxActionsByGeneral Is Nothing Then
                    AllCheckboxActionsByGeneral = New Dictionary(Of CheckBox, Action)()
                End If
                AllCheckboxActionsByGeneral(captureCheckbox) = capturedFixAction
                groupStack.Children.Add(shapeStack)
            Next

            ' Shared fix button
            Dim fixButton As New Button() With {
            .Content = "Fix",
            .Margin = New Thickness(0, 5, 0, 0),
            .Width = 100,
            .Height = 30,
            .HorizontalAlignment = HorizontalAlignment.Left
        }
            StyleModernFixButton(fixButton)
            ' As in the color group, the Fix button passes the group border itself, so the fix
            ' handler works from that container.
            AddHandler fixButton.Click, Sub() FixAllGroupColorCheckboxIssues(groupBorder)
            groupStack.Children.Add(fixButton)

            groupBorder.Child = groupStack
            ' The border reaches ResultPanel only after every issue row is built, so a failure
            ' midway shows nothing on the pane. Actions already stored in
            ' AllCheckboxActionsByGeneral before the failure remain there.
            ResultPanel.Children.Add(groupBorder)
            If AllGroupBordersByGeneral Is Nothing Then
                AllGroupBordersByGeneral = New List(Of Border)()
            End If
            AllGroupBordersByGeneral.Add(groupBorder)

        Catch ex As Exception
            ' The exception details are dropped; only a fixed message is shown.
            MessageBox.Show("Error Adding Group with Slide Toggles.")
        End Try
    End Sub

#End Region

End Class
