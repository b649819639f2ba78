' Builds and runs the pane's list of formatting issues. Each issue becomes a hand-drawn CheckBox
' whose fix action is stored in AllCheckboxActions, and also in a second dictionary such as
' checkboxActions when the caller passes one. Fix All and the per-panel fix routine invoke the
' actions of ticked boxes first. Only then do they strip those boxes, and any issue container left
' without a CheckBox, out of the layout and the dictionaries. When ResultPanel ends up empty,
' BrandPassCheckedPanel is shown, and SelectAll pushes its state onto every CheckBox under
' ResultPanel.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Media

Partial Public Class FormattingTaskPane
    Inherits UserControl

    ''' <summary>
    ''' Reports whether the shape sits inside a PowerPoint table cell by testing the type of its
    ''' Parent. Any exception while reading Parent is treated as not a cell rather than passed to
    ''' the caller.
    ''' </summary>
    Private Function IsTableCell(shape As Microsoft.Office.Interop.PowerPoint.Shape) As Boolean
        Try
            Return TypeOf shape.Parent Is Microsoft.Office.Interop.PowerPoint.Cell
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a CheckBox with a hand-built template to parent and records its action under the
    ''' CheckBox as key. When onChecked is True, the box starts checked and its Checked and
    ''' Unchecked events reuse onHover and onMouseLeave, so ticking drives the same callbacks as the
    ''' mouse.
    ''' </summary>
    Private Sub AddCheckbox(parent As StackPanel, label As String, map As Dictionary(Of CheckBox, Action), action As Action, Optional onHover As Action = Nothing, Optional onMouseLeave As Action = Nothing, Optional onChecked As Boolean = False)
        Dim cb As New CheckBox With {
                .Content = label,
                .Margin = New Thickness(0, 5, 0, 5),
                .VerticalContentAlignment = VerticalAlignment.Center,
                .HorizontalContentAlignment = HorizontalAlignment.Left,
            .FontSize = 10,
            .IsChecked = onChecked
            }

        ' Create new template
        Dim template As New ControlTemplate(GetType(CheckBox))

        ' The root lays the drawn box and the label side by side. The triggers below reach the box
        ' and the tick only through the names set on their factories, so renaming either breaks
        ' the checked and hover effects.
        Dim visualTree As New FrameworkElementFactory(GetType(System.Windows.Controls.StackPanel))
        visualTree.SetValue(StackPanel.OrientationProperty, Orientation.Horizontal)

        ' Border (box)
        Dim boxBorder As New FrameworkElementFactory(GetType(System.Windows.Controls.Border))
        boxBorder.Name = "CheckBoxBorder"
        boxBorder.SetValue(Border.WidthProperty, 18.0)
        boxBorder.SetValue(Border.HeightProperty, 18.0)
        boxBorder.SetValue(Border.CornerRadiusProperty, New CornerRadius(3))
        boxBorder.SetValue(Border.BackgroundProperty, Brushes.White)
        boxBorder.SetValue(Border.BorderBrushProperty, Brushes.Black)
        boxBorder.SetValue(Border.BorderThicknessProperty, New Thickness(1))
        boxBorder.SetValue(Border.MarginProperty, New Thickness(0, 0, 8, 0))
        boxBorder.SetValue(Border.VerticalAlignmentProperty, VerticalAlignment.Center)

        ' Checkmark (inside the border)
        Dim checkmark As New FrameworkElementFactory(GetType(System.Windows.Shapes.Path))
        checkmark.Name = "CheckPath"
        ' The tick is a three-point polyline drawn inside the 18 by 18 box; it starts collapsed
        ' and only the checked trigger makes it visible.
        checkmark.SetValue(System.Windows.Shapes.Path.DataProperty, System.Windows.Media.Geometry.Parse("M 4 8 L 7 11 L 14 4"))
        checkmark.SetValue(System.Windows.Shapes.Path.StrokeProperty, Brushes.Black)
        checkmark.SetValue(System.Windows.Shapes.Path.StrokeThicknessProperty, 2.0)
        checkmark.SetValue(System.Windows.Shapes.Path.StrokeStartLineCapProperty, PenLineCap.Round)
        checkmark.SetValue(System.Windows.Shapes.Path.StrokeEndLineCapProperty, PenLineCap.Round)
        checkmark.SetValue(System.Windows.Shapes.Path.MarginProperty, New Thickness(0, 0, 2, 2))
        checkmark.SetValue(System.Windows.Shapes.Path.VisibilityProperty, Visibility.Collapsed)
        checkmark.SetValue(System.Windows.Shapes.Path.HorizontalAlignmentProperty, HorizontalAlignment.Center)
        checkmark.SetValue(System.Windows.Shapes.Path.VerticalAlignmentProperty, VerticalAlignment.Center)

        ' This brush replaces the Brushes.Black stroke set above, because a later SetValue on the
        ' same property wins.
        Dim strokeBrush As New SolidColorBrush(Color.FromRgb(0, 0, 0))
        checkmark.SetValue(System.Windows.Shapes.Path.StrokeProperty, strokeBrush)
        ' Add checkmark inside border
        boxBorder.AppendChild(checkmark)

        ' Content presenter
        Dim content As New FrameworkElementFactory(GetType(ContentPresenter))
        ' The ContentPresenter shows the CheckBox's Content, here the label text, to the right of
        ' the box.
        content.SetValue(VerticalAlignmentProperty, VerticalAlignment.Center)

        ' Add border and content to the stack panel
        visualTree.AppendChild(boxBorder)
        visualTree.AppendChild(content)

        template.VisualTree = visualTree

        ' Trigger for checked state (when checkbox is checked, change border color)
        Dim checkedTrigger As New Trigger With {
                .Property = ToggleButton.IsCheckedProperty,
                .Value = True
            }

        ' Setters for when the checkbox is checked
        checkedTrigger.Setters.Add(New Setter(Border.BackgroundProperty, New SolidColorBrush(Color.FromRgb(255, 255, 255)), "CheckBoxBorder"))
        checkedTrigger.Setters.Add(New Setter(Border.BorderBrushProperty, New SolidColorBrush(Color.FromRgb(0, 0, 0)), "CheckBoxBorder"))
        ' Checked and hover both only thicken the border from 1 to 1.5, so a ticked box looks the
        ' same with or without the mouse over it.
        checkedTrigger.Setters.Add(New Setter(Border.BorderThicknessProperty, New Thickness(1.5), "CheckBoxBorder"))

        ' Setter to make the checkmark visible when checked
        checkedTrigger.Setters.Add(New Setter(UIElement.VisibilityProperty, Visibility.Visible, "CheckPath"))

        ' Trigger for mouse enter (hover effect)
        Dim hoverTrigger As New Trigger With {
                .Property = UIElement.IsMouseOverProperty,
                .Value = True
            }

        ' Setter for hover effect
        hoverTrigger.Setters.Add(New Setter(Border.BorderBrushProperty, New SolidColorBrush(Color.FromRgb(0, 0, 0)), "CheckBoxBorder"))
        hoverTrigger.Setters.Add(New Setter(Border.BorderThicknessProperty, New Thickness(1.5), "CheckBoxBorder"))

        ' Add triggers to the template
        template.Triggers.Add(checkedTrigger)
        template.Triggers.Add(hoverTrigger)

        ' Set the custom template to the checkbox
        cb.Template = template

        ' Add other checkbox functionality (e.g., mouse enter, unchecked event)
        If onHover IsNot Nothing Then
            ' These handlers hang on the whole CheckBox rather than the drawn box, so hovering the
            ' label fires them too.
            AddHandler cb.MouseEnter, Sub(s, e) onHover()
        End If
        If onMouseLeave IsNot Nothing Then
            AddHandler cb.MouseLeave, Sub(s, e) onMouseLeave()
        End If
        If onChecked Then
            AddHandler cb.Checked, Sub(s, e) onHover()
            AddHandler cb.Unchecked, Sub(s, e) onMouseLeave()

        End If
        ' Add the checkbox to the stack panel and return the updated stack panel
        If map IsNot Nothing Then
            map(cb) = action
        End If

        ' Created on first use, so AllCheckboxActions exists once any checkbox has been added and
        ' the fix routines can read it.
        If AllCheckboxActions Is Nothing Then
            AllCheckboxActions = New Dictionary(Of CheckBox, Action)
        End If
        AllCheckboxActions(cb) = action 'Always store the checkbox's action, regardless of whether it's tied to a specific map

        parent.Children.Add(cb)
    End Sub

    ''' <summary>
    ''' Gives btn a new style whose template is a single rounded Border named border holding the
    ''' centred content. Setting Style replaces any style the button had before.
    ''' </summary>
    Private Sub StyleModernFixButton(btn As Button)
        Dim style As New Style(GetType(Button))

        ' Optional: remove border for modern look
        style.Setters.Add(New Setter(Control.BorderBrushProperty, Brushes.Transparent))
        style.Setters.Add(New Setter(Control.BorderThicknessProperty, New Thickness(0)))
        style.Setters.Add(New Setter(Control.BackgroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("#D9D9D9"), Color))))
        style.Setters.Add(New Setter(Control.ForegroundProperty, Brushes.Black))
        style.Setters.Add(New Setter(FrameworkElement.MarginProperty, New Thickness(0, 2, 0, 2)))
        style.Setters.Add(New Setter(Control.FontSizeProperty, 12.0R))
        style.Setters.Add(New Setter(FontWeightProperty, FontWeights.Bold))

        style.Setters.Add(New Setter(FontFamilyProperty, New FontFamily("Aptos")))
        ' ControlTemplate for rounded background
        Dim borderFactory As New FrameworkElementFactory(GetType(Border), "border")
        borderFactory.SetValue(Border.CornerRadiusProperty, New CornerRadius(2.5)) ' Rounded edges radius
        ' These TemplatedParent bindings carry the style's Background, BorderBrush and
        ' BorderThickness setters through to the drawn Border, which otherwise would ignore them.
        borderFactory.SetBinding(Border.BackgroundProperty, New Binding("Background") With {.RelativeSource = New RelativeSource(RelativeSourceMode.TemplatedParent)})
        borderFactory.SetBinding(Border.BorderBrushProperty, New Binding("BorderBrush") With {.RelativeSource = New RelativeSource(RelativeSourceMode.TemplatedParent)})
        borderFactory.SetBinding(Border.BorderThicknessProperty, New Binding("BorderThickness") With {.RelativeSource = New RelativeSource(RelativeSourceMode.TemplatedParent)})

        Dim presenterFactory As New FrameworkElementFactory(GetType(ContentPresenter))
        presenterFactory.SetValue(FrameworkElement.HorizontalAlignmentProperty, HorizontalAlignment.Center)
        presenterFactory.SetValue(FrameworkElement.VerticalAlignmentProperty, VerticalAlignment.Center)
        presenterFactory.SetValue(ContentPresenter.RecognizesAccessKeyProperty, True)

        ' Binding Margin to Padding keeps the button's Padding meaningful, since no other element
        ' in this template honours it.
        presenterFactory.SetBinding(FrameworkElement.MarginProperty, New Binding("Padding") With {.RelativeSource = New RelativeSource(RelativeSourceMode.TemplatedParent)})

        borderFactory.AppendChild(presenterFactory)

        Dim template As New ControlTemplate(GetType(Button)) With {
    .VisualTree = borderFactory
}

        ' Triggers for hover and press effects
        Dim hoverTrigger As New Trigger With {
    .Property = UIElement.IsMouseOverProperty,
    .Value = True
}

        ' Hover and press paint the named border black directly, which outranks the Background
        ' binding for as long as the trigger holds.
        hoverTrigger.Setters.Add(New Setter(Border.BackgroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("black"), Color)), "border"))
        hoverTrigger.Setters.Add(New Setter(Control.ForegroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("White"), Color)), "border"))

        Dim pressedTrigger As New Trigger With {
    .Property = ButtonBase.IsPressedProperty,
    .Value = True
}

        pressedTrigger.Setters.Add(New Setter(Border.BackgroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("black"), Color)), "border"))
        pressedTrigger.Setters.Add(New Setter(Control.ForegroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("White"), Color)), "border"))

        Dim disabledTrigger As New Trigger With {
    .Property = UIElement.IsEnabledProperty,
    .Value = False
}

        disabledTrigger.Setters.Add(New Setter(Border.BackgroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("#AAAAAA"), Color)), "border"))
        ' Unlike the other Foreground setters, this one has no target name, so it applies to the
        ' button itself.
        disabledTrigger.Setters.Add(New Setter(Control.ForegroundProperty, New SolidColorBrush(CType(ColorConverter.ConvertFromString("#575757"), Color))))


        template.Triggers.Add(hoverTrigger)
        template.Triggers.Add(pressedTrigger)
        ' When several triggers are true, the later one wins for the same property, so disabled
        ' grey overrides a hover or press background.
        template.Triggers.Add(disabledTrigger)

        style.Setters.Add(New Setter(Control.TemplateProperty, template))

        btn.Style = style
    End Sub
    ''' <summary>
    ''' Runs the fix for every ticked box in checkboxActions and then clears away what is done.
    ''' Actions run while the dictionary is only read, and removals come afterwards, because a
    ''' Dictionary cannot change while For Each walks it.
    ''' </summary>
    Private Sub BtnFixAll_Click(sender As Object, e As RoutedEventArgs) Handles BtnFixAll.Click
        Try
            ' Early check: Are any FIF checkboxes checked?
            Dim anyChecked As Boolean = checkboxActions.Keys.Any(Function(cb) cb.IsChecked = True)
            If Not anyChecked Then Exit Sub ' No FIF checkboxes checked, so don't do anything

            ' Work off a snapshot of ALL CheckBoxes in ALL panels
            Dim allCheckedCheckboxes As New List(Of CheckBox)
            Dim containersToRemove As New List(Of Border)

            ' 1. FIRST: Run all fix actions for checked boxes (processing each box by specific action)
            For Each pair In checkboxActions
                Dim cb = pair.Key
                If cb.IsChecked = True Then
                    ' If an action throws, the catch below ends the whole pass; actions already
                    ' invoked are not undone, and their boxes stay in the panel and the
                    ' dictionary.
                    pair.Value.Invoke()
                    allCheckedCheckboxes.Add(cb)
                End If
            Next

            ' 2. SECOND: Remove them from their parent panels
            For Each cb In allCheckedCheckboxes
                ' Its fix has run, so a later Fix All must not run it again.
                checkboxActions.Remove(cb)
                ' The box's Parent is expected to be a StackPanel; any other parent leaves the box
                ' in place, though its action has run and it has left checkboxActions.
                Dim panel = TryCast(cb.Parent, StackPanel)
                If panel IsNot Nothing Then
                    panel.Children.Remove(cb)
                    ' If the stack has no more issue CheckBoxes...
                    If Not panel.Children.OfType(Of CheckBox)().Any() Then
                        ' Remove the Fix button (if exists)
                        Dim btn = panel.Children.OfType(Of Button)().FirstOrDefault()
                        ' Once no CheckBox remains, the panel's first Button is removed, since
                        ' nothing is left for it to act on.
                        If btn IsNot Nothing Then panel.Children.Remove(btn)

                        ' Find and collect the matching Border
                        Dim issueContainer = AllIssueContainers.FirstOrDefault(Function(card) ReferenceEquals(panel.Parent, card))
                        If issueContainer IsNot Nothing Then
                            Dim parentBorder = TryCast(issueContainer.Parent, Border)
                            If parentBorder IsNot Nothing Then containersToRemove.Add(parentBorder)
                            AllIssueContainers.Remove(issueContainer)
                        End If
                    End If
                End If
            Next

            ' 3. FINALLY: Remove borders from ResultPanel
            For Each container In containersToRemove
                ResultPanel.Children.Remove(container)
            Next

            ' 4. If no fix article panels are left, show the brand pass panel
            If ResultPanel.Children.Count = 0 Then
                BrandPassCheckedPanel.Visibility = Visibility.Visible
            End If

        Catch ex As Exception
            ' Errors from any fix action or layout step end here as a message box and are not
            ' rethrown.
            MsgBox("Fix All Error: " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Fixes only the ticked boxes inside one issue panel. Once no CheckBox is left, it adds
    ''' container to containersToRemove without removing it, so the caller decides when it leaves
    ''' the layout.
    ''' </summary>
    Private Sub FixCheckedCheckboxesInPanel(issuePanel As StackPanel, containersToRemove As List(Of UIElement), container As UIElement)
        Dim checkedCheckboxes = New List(Of CheckBox)()

        ' Find all checked checkboxes in this panel only
        For Each cb As CheckBox In issuePanel.Children.OfType(Of CheckBox)()
            Dim checkedValue As Boolean? = cb.IsChecked
            ' The outer test lets an indeterminate box through, but the inner test rejects it. In
            ' effect only boxes set to True with an action in AllCheckboxActions are invoked, and
            ' the rest stay untouched.
            If checkedValue Is Nothing OrElse checkedValue = True Then
                If AllCheckboxActions.ContainsKey(cb) AndAlso checkedValue IsNot Nothing Then
                    AllCheckboxActions(cb).Invoke()
                    checkedCheckboxes.Add(cb)
                End If
            End If
        Next

        ' Remove them from the StackPanel and the dictionary
        For Each cb In checkedCheckboxes
            ' Removal waits for this second loop because changing issuePanel.Children while the
            ' first loop enumerates it would break that enumeration.
            issuePanel.Children.Remove(cb)
            ' These boxes leave checkboxActions too, so Fix All does not run them again.
            AllCheckboxActions.Remove(cb)
            checkboxActions.Remove(cb)
        Next

        ' After fixing, check if the panel is empty
        If Not issuePanel.Children.OfType(Of CheckBox)().Any() Then
            containersToRemove.Add(container)
        End If
    End Sub

    ''' <summary>
    ''' Handles only Checked and Unchecked, so the state copied to every CheckBox that
    ''' FindVisualChildren yields under each ResultPanel child is True or False. Each change raises
    ''' that box's own Checked or Unchecked event, so boxes built with onChecked in AddCheckbox run
    ''' their callbacks here too.
    ''' </summary>
    Private Sub SelectAll_CheckedChanged(sender As Object, e As RoutedEventArgs) Handles SelectAll.Checked, SelectAll.Unchecked
        Dim isChecked As Boolean? = SelectAll.IsChecked

        For Each child As UIElement In ResultPanel.Children
            Dim checkboxes = FindVisualChildren(Of CheckBox)(child)
            For Each cb In checkboxes
                cb.IsChecked = isChecked
            Next
        Next
    End Sub

    ''' <summary>
    ''' Counts occurrences per key: a new key is stored as 1 and each later call adds 1, so two
    ''' calls with the same key leave 2.
    ''' </summary>
    Private Sub IncrementCount(dict As Dictionary(Of String, Integer), key As String)
        If dict.ContainsKey(key) Then
            dict(key) += 1
        Else
            dict(key) = 1
        End If
    End Sub
    ''' <summary>
    ''' Puts a bold title above content, 6 units apart, inside a white rounded card with 12 units of
    ''' padding. The 8-unit vertical margin separates stacked cards, and the returned Border is left
    ''' for the caller to place.
    ''' </summary>
    Private Function CreateFixContainer(title As String, content As UIElement) As Border
        Dim header = New TextBlock() With {
        .Text = title,
        .FontSize = 14,
        .FontWeight = FontWeights.Bold,
        .Margin = New Thickness(0, 0, 0, 6)
    }

        Dim stack = New StackPanel()
        stack.Children.Add(header)
        stack.Children.Add(content)

        Return New Border() With {
        .Background = Brushes.White,
        .CornerRadius = New CornerRadius(5), ' smooth & rounded corners
        .Padding = New Thickness(12), ' space around content inside the box
        .Margin = New Thickness(0, 8, 0, 8),
        .Child = stack
    }
    End Function

End Class
