Imports System.Windows
Imports System.Windows.Controls

Partial Public Class FormattingTaskPane
    Inherits UserControl

    Private Sub BtnFixAllGeneral_Click(sender As Object, e As RoutedEventArgs) Handles BtnFixAllGeneral.Click
        Try
            ' Check if any checkbox is checked for dynamic actions
            Dim anyChecked As Boolean = AllCheckboxActionsByGeneral.Keys.Any(Function(cb) cb.IsChecked.Value)
            If Not anyChecked Then Exit Sub

            Dim parentsWithRemovedColorBoxes As New HashSet(Of Panel)

            ' Dynamically perform actions for each checked checkbox
            For Each kvp In AllCheckboxActionsByGeneral.ToList()
                ' The loop runs over a ToList copy, so removing entries from the dictionary below
                ' does not break the enumeration.
                Dim checkbox As CheckBox = kvp.Key
                Dim action As Action = kvp.Value

                If checkbox.IsChecked.GetValueOrDefault() Then
                    ' Perform the action for the checkbox
                    action.Invoke()

                    ' Remove the checkbox from the UI
                    Dim parentPanel = TryCast(checkbox.Parent, Panel)
                    If parentPanel IsNot Nothing Then
                        Dim comboIndex = parentPanel.Children.IndexOf(checkbox)
                        parentPanel.Children.Remove(checkbox)

                        ' Remove the associated color box (ComboBox), the one right after this checkbox
                        If comboIndex < parentPanel.Children.Count AndAlso TypeOf parentPanel.Children(comboIndex) Is ComboBox Then
                            parentPanel.Children.RemoveAt(comboIndex)
                        End If
                        ' Only panels recorded here are considered by the group cleanup below.
                        parentsWithRemovedColorBoxes.Add(parentPanel)
                    End If

                    ' Remove the checkbox and its action from the dictionary
                    AllCheckboxActionsByGeneral.Remove(checkbox)
                End If
            Next

            ' Clean up empty borders and panels
            For Each groupBorder In AllGroupBordersByGeneral.ToList()
                Dim groupPanel = TryCast(groupBorder.Child, StackPanel)
                If groupPanel Is Nothing Then Continue For

                ' Drop a group with a touched child panel once the group has no checkboxes left.
                Dim removeBorder As Boolean = groupPanel.Children.OfType(Of StackPanel)().Any(
                Function(p) parentsWithRemovedColorBoxes.Contains(p) AndAlso
                            Not FindVisualChildren(Of CheckBox)(groupPanel).Any()
            )
                ' The group's own panel may be the checkbox parent.
                removeBorder = removeBorder OrElse
                            (parentsWithRemovedColorBoxes.Contains(groupPanel) AndAlso
                             Not groupPanel.Children.OfType(Of CheckBox)().Any())
                If removeBorder Then
                    ResultPanel.Children.Remove(groupBorder)
                    AllGroupBordersByGeneral.Remove(groupBorder)
                End If
            Next

            ' Remove the empty border
            For Each groupBorder In ResultPanel.Children.OfType(Of Border)().ToList()
                Dim groupPanel = TryCast(groupBorder.Child, StackPanel)
                If groupPanel Is Nothing Then Continue For

                ' This checks every border in the results, not only those touched here. A border
                ' counts as empty only when no checkbox is left anywhere in it.
                Dim emptyBorder = Not FindVisualChildren(Of CheckBox)(groupPanel).Any()
                If emptyBorder Then
                    ResultPanel.Children.Remove(groupBorder)
                    AllGroupBordersByGeneral.Remove(groupBorder)
                End If
            Next

            ' Check if all checkboxes are unchecked
            If ResultPanel.Children.Count = 0 Then BrandPassCheckedPanel.Visibility = Visibility.Visible

        Catch ex As Exception
            ' Fixes invoked before the error stay applied, and their rows stay removed.
            MsgBox("Fix All General Error: " & ex.Message)
        End Try
    End Sub

End Class
