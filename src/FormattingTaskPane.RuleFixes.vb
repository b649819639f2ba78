Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media

Partial Public Class FormattingTaskPane
    Inherits UserControl

#Region "Row actions (fix, show, clear) of the slide rules"
    ''' <summary>
    ''' Each handler in this region only forwards to its rule object. The scan wraps them in lambdas
    ''' that hold the rule and slide (or shape), so each checkbox acts on the rule built for its own
    ''' slide's layout.
    ''' </summary>
    Private Sub Footer_FixButtonClick(rule As FootnoteFormattingRule, slide As PowerPoint.Slide)
        rule.FixFooter(slide)
    End Sub
    Private Sub FooterCheckbox_Checked(rule As FootnoteFormattingRule, slide As PowerPoint.Slide)
        rule.ShowFooterHighlightBox(slide)
    End Sub
    Private Sub FooterCheckbox_Unchecked(rule As FootnoteFormattingRule, slide As PowerPoint.Slide)
        rule.ClearFooterHighlightBox(slide)
    End Sub

    ''' <summary>
    ''' Visibility and position have separate fixes but share one pair of highlight handlers, since
    ''' the scan reports at most one of the two per slide.
    ''' </summary>
    Private Sub SlideNumber_FixButtonClick(rule As SlideNumberFormattingRule, slide As PowerPoint.Slide)
        rule.FixSlideNumberVisibility(slide)
    End Sub
    Private Sub SlideNumberPosition_FixButtonClick(rule As SlideNumberFormattingRule, slide As PowerPoint.Slide)
        rule.FixSlideNumberPosition(slide)
    End Sub
    Private Sub SlideNumberCheckbox_Checked(rule As SlideNumberFormattingRule, slide As PowerPoint.Slide)
        rule.ShowSlideNumberHighlightBox(slide)
    End Sub
    Private Sub SlideNumberCheckbox_Unchecked(rule As SlideNumberFormattingRule, slide As PowerPoint.Slide)
        rule.ClearSlideNumberHighlightBox(slide)
    End Sub

    Private Sub Title_FixButtonClick(rule As TitleFormattingRule, sh As PowerPoint.Shape)
        rule.FixTitleFont(sh)
    End Sub
    Private Sub Title_Position_FixButtonClick(rule As TitleFormattingRule, sh As PowerPoint.Shape)
        rule.FixTitlePosition(sh)
    End Sub
    Private Sub TitleCheckbox_Checked(rule As TitleFormattingRule, sh As PowerPoint.Shape)
        rule.ShowTitleHighlightBox(sh)
    End Sub
    ''' <summary>
    ''' Clearing goes through the shape's late-bound Parent, so it works on the containing slide
    ''' rather than the single title shape.
    ''' </summary>
    Private Sub TitleCheckbox_Unchecked(rule As TitleFormattingRule, sh As PowerPoint.Shape)
        rule.ClearTitleHighlightBox(sh.Parent)
    End Sub

    Private Sub Font_FixButtonClick(rule As TextFormattingRule, sh As PowerPoint.Shape)
        rule.FixTextFontName(sh)
    End Sub
    Private Sub FontCheckbox_Checked(rule As TextFormattingRule, sh As PowerPoint.Shape)
        rule.HighlightFontMismatchBox(sh)
    End Sub
    ''' <summary>
    ''' No shape is passed, so unticking any font row clears every font mismatch box the rule has
    ''' drawn.
    ''' </summary>
    Private Sub FontCheckbox_Unchecked(rule As TextFormattingRule)
        rule.ClearFontMismatchBoxes()
    End Sub
#End Region

    ' The colour row's fix: the theme colour named by the chosen item's Tag
    Private Sub ApplySelectedThemeFill(shape As PowerPoint.Shape, combo As ComboBox, checkbox As CheckBox)
        ' The rule is rebuilt at click time from the same first-design master the scan used. The
        ' scan sets SelectedIndex to 0; with no selection, SelectedItem would be Nothing and
        ' reading Tag would throw.
        Dim colorRule As New ColorFormattingRule(Globals.ThisAddIn.Application.ActivePresentation.Designs(1).SlideMaster)
        colorRule.FixColor(shape, CStr(CType(combo.SelectedItem, ComboBoxItem).Tag))
    End Sub

    Private Sub ItemLabel_MouseEnter(sender As Object, e As MouseEventArgs)
        CType(sender, ComboBoxItem).Background = Brushes.LightGray
    End Sub

    Private Sub ItemLabel_MouseLeave(sender As Object, e As MouseEventArgs)
        ' ClearValue removes the local brush set on enter, so the item returns to its styled
        ' background instead of a fixed colour.
        CType(sender, ComboBoxItem).ClearValue(BackgroundProperty)
    End Sub

    ' The card's header holds the slide label, whose Tag is the slide index
    Private Sub SlideLabel_MouseLeftButtonUp(card As StackPanel)
        ' This relies on the card layout built by the scan: the header panel first in the card and
        ' the label first in the header.
        Dim slideLabel = CType(CType(card.Children(0), StackPanel).Children(0), TextBlock)
        Globals.ThisAddIn.Application.ActiveWindow.View.GotoSlide(CInt(slideLabel.Tag))
    End Sub

    ''' <summary>
    ''' The per-slide Fix: runs the ticked rows of one card and removes them, as BtnFixAll_Click
    ''' does, and removes the card (with this button) once no row is left.
    ''' </summary>
    Private Sub FixSlideIssues(issuePanel As StackPanel, container As Border, fixButton As Button)
        ' ToList takes a snapshot first, because the loop removes items from the same Children
        ' collection it filters. Unticked rows are left in place.
        For Each cb In issuePanel.Children.OfType(Of CheckBox)().Where(Function(c) c.IsChecked.GetValueOrDefault()).ToList()
            checkboxActions(cb).Invoke()
            checkboxActions.Remove(cb)
            issuePanel.Children.Remove(cb)
        Next
        ' Any remaining checkbox, ticked or not, keeps the card. The Fix button is not a CheckBox,
        ' so it does not count.
        If issuePanel.Children.OfType(Of CheckBox)().Any() Then Exit Sub
        ResultPanel.Children.Remove(container)
        AllIssueContainers.Remove(CType(container.Child, StackPanel))
        If ResultPanel.Children.Count = 0 Then BrandPassCheckedPanel.Visibility = Visibility.Visible
    End Sub

    Private Sub SelectSlide(slideNumber As Integer, shapes As List(Of PowerPoint.Shape))
        Globals.ThisAddIn.Application.ActiveWindow.View.GotoSlide(slideNumber)
        ' The first shape replaces the current selection and the rest are added to it. Example:
        ' shapes A, B, C select A alone, then extend to B and C. An empty list only moves to the
        ' slide.
        For i = 0 To shapes.Count - 1
            shapes(i).Select(If(i = 0, Office.MsoTriState.msoTrue, Office.MsoTriState.msoFalse))
        Next
    End Sub

    ' Leaving a slide list closes it through its toggle, the last ToggleButton of the row above it
    ' (the row's CheckBox is one too).
    Private Sub HideShapeButtonsOnCursorLeave(sender As Object, e As MouseEventArgs)
        Dim shapeStack = CType(CType(sender, StackPanel).Parent, StackPanel)
        ' Setting IsChecked to False raises the toggle's Unchecked event, whose handler collapses
        ' the slide list.
        CType(shapeStack.Children(0), StackPanel).Children.OfType(Of ToggleButton)().Last().IsChecked = False
    End Sub

    ' BtnFixAllGeneral_Click limited to the checkboxes of one group
    Private Sub FixAllGroupColorCheckboxIssues(groupBorder As Border)
        ' The keys are copied with ToList because entries are removed inside the loop.
        ' IsAncestorOf limits the fix to checkboxes inside this group, so ticked boxes in other
        ' groups stay.
        For Each cb In AllCheckboxActionsByGeneral.Keys.Where(Function(c) c.IsChecked.GetValueOrDefault() AndAlso groupBorder.IsAncestorOf(c)).ToList()
            AllCheckboxActionsByGeneral(cb).Invoke()
            Dim parentPanel = CType(cb.Parent, Panel)
            ' In a colour row the combo box sits right after its checkbox, so once the checkbox is
            ' removed the combo moves into its index. Example: row [checkbox, combo] gives index
            ' 0, then the combo is at 0 with Count 1 and is removed. In a shape row the next item
            ' is the toggle, which stays.
            Dim comboIndex = parentPanel.Children.IndexOf(cb)
            parentPanel.Children.Remove(cb)
            If comboIndex < parentPanel.Children.Count AndAlso TypeOf parentPanel.Children(comboIndex) Is ComboBox Then
                parentPanel.Children.RemoveAt(comboIndex)
            End If
            AllCheckboxActionsByGeneral.Remove(cb)
        Next
        If Not FindVisualChildren(Of CheckBox)(groupBorder).Any() Then
            ResultPanel.Children.Remove(groupBorder)
            AllGroupBordersByGeneral.Remove(groupBorder)
        End If
        If ResultPanel.Children.Count = 0 Then BrandPassCheckedPanel.Visibility = Visibility.Visible
    End Sub

    ''' <summary>
    ''' The same scan as StartScan_Click, whose slide cards are then regrouped by issue across the
    ''' slides: issues whose fix knows its shape are listed by slide, slide-wide ones get one box
    ''' for all their slides, then the bullets and the colours (each checkbox with its combo box).
    ''' </summary>
    Private Sub BtnByGeneral_Click(sender As Object, e As RoutedEventArgs) Handles BtnByGeneral.Click
        ' The rescan rebuilds AllIssueContainers and checkboxActions, which the loops below read.
        ' Passing sender on lets the scan highlight this button. If the scan stops early, there
        ' are no cards and the panel ends up empty.
        StartScan_Click(sender, e)
        BtnFixAll.Visibility = Visibility.Collapsed
        BtnFixAllGeneral.Visibility = Visibility.Visible
        ' Entries from an earlier grouped view are dropped before the new groups register theirs.
        AllCheckboxActionsByGeneral.Clear()
        AllGroupBordersByGeneral.Clear()

        Dim counts As New Dictionary(Of String, Integer)
        Dim fixMap As New Dictionary(Of String, List(Of Action))
        Dim bulletDescriptions As New List(Of String)
        Dim bulletActions As New List(Of Action)
        Dim colorRows As New List(Of Func(Of UIElement))

        For Each card In AllIssueContainers
            Dim slideLabel = CType(CType(card.Children(0), StackPanel).Children(0), TextBlock)
            Dim issuesPanel = CType(card.Children(1), StackPanel)
            For Each cb In issuesPanel.Children.OfType(Of CheckBox)().ToList()
                ' Colour checkboxes hold a StackPanel as Content rather than a string, so a
                ' Nothing title marks a colour row whose combo box is the next child.
                Dim title = TryCast(cb.Content, String)
                If title Is Nothing Then
                    Dim combo = issuesPanel.Children(issuesPanel.Children.IndexOf(cb) + 1)
                    ' Both controls are detached first, because a WPF element can have only one
                    ' logical parent.
                    issuesPanel.Children.Remove(cb)
                    issuesPanel.Children.Remove(combo)
                    Dim row As New StackPanel With {.Tag = "ColorFixPanel"}
                    row.Children.Add(cb)
                    row.Children.Add(combo)
                    AllCheckboxActionsByGeneral(cb) = checkboxActions(cb)
                    colorRows.Add(Function() row)
                ElseIf title.StartsWith("Bullet") Then
                    ' Example: "Slide 3" with "Bullet Format and Indents (Paragraphs 2, 5)" gives
                    ' "Slide 3 (Paragraphs 2, 5)".
                    bulletDescriptions.Add($"{slideLabel.Text} {title.Substring(title.IndexOf("("))}")
                    bulletActions.Add(checkboxActions(cb))
                Else
                    ' Example: "Font mismatch in table: (abc)" splits to "Font mismatch in table:
                    ' ", and the trim gives "Font mismatch in table". "Title Format" has no
                    ' bracket and stays whole.
                    Dim key = title.Split("("c)(0).Trim(" "c, ":"c)
                    IncrementCount(counts, key)
                    If Not fixMap.ContainsKey(key) Then fixMap(key) = New List(Of Action)
                    fixMap(key).Add(checkboxActions(cb))
                End If
            Next
        Next
        ' The cards leave the panel only after every row is read. checkboxActions keeps its
        ' entries, so the copied actions still run.
        ResultPanel.Children.Clear()

        ' Only each key's first action is tested, so a key goes into one group as a whole.
        Dim shapeIssues = fixMap.Where(Function(g) TryGetFirstShapeFromAction(g.Value(0)) IsNot Nothing).ToDictionary(Function(g) g.Key, Function(g) g.Value)
        If shapeIssues.Count > 0 Then AddGroupedIssue("Text and Shapes", shapeIssues)
        For Each g In fixMap.Where(Function(x) Not shapeIssues.ContainsKey(x.Key))
            Dim slideFixes = g.Value
            ' Each remaining key becomes one box whose single action runs all its slides' fixes in
            ' list order.
            AddGroupedSimple(g.Key, g.Key, counts(g.Key), New List(Of Action) From {Sub() slideFixes.ForEach(Sub(a) a.Invoke())})
        Next
        ' The groups are added in this order: shape issues, slide-wide issues, then bullets and
        ' colours, each only when it has entries.
        If bulletActions.Count > 0 Then AddGroupedBulletIssue("Bullets and Indents", bulletDescriptions, bulletActions)
        If colorRows.Count > 0 Then AddGroupedColorIssue(colorRows)
    End Sub

End Class
