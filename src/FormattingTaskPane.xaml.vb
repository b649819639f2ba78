Imports System.Windows
Imports System.Windows.Controls
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Partial Public Class FormattingTaskPane
    Inherits System.Windows.Controls.UserControl

    Private AllCheckboxActions As New Dictionary(Of CheckBox, Action)
    Private AllIssueContainers As New List(Of StackPanel)
    Private highlightShapes As New Dictionary(Of PowerPoint.Shape, PowerPoint.Shape)
    Private currentSelectedButton As Button = Nothing
    Private AllGroupBordersByGeneral As New List(Of Border) 'For collecting ByGeneral 
    Private AllCheckboxActionsByGeneral As New Dictionary(Of CheckBox, Action)
    Private checkboxActions As New Dictionary(Of CheckBox, Action)

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        'If the object is loaded again, it means the user opens the FormattingTaskPane
        'Show "Start" panel, hide "BrandPassCheckedPanel" and clear "ResultPanel" so that the user needs to start the scan again
        Start.Visibility = Visibility.Visible
        BrandPassCheckedPanel.Visibility = Visibility.Collapsed
        ResultPanel.Children.Clear()
    End Sub
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' A shape counts as top level unless its Id matches an item inside some group in allShapes, so
    ''' an empty allShapes always gives True. Shapes are matched by Id, not by object.
    ''' </summary>
    Public Function IsTopLevelShape(shape As PowerPoint.Shape, allShapes As PowerPoint.Shapes) As Boolean
        For Each s In allShapes
            If s.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                ' Office interop collections start at index 1, so the loop runs from 1 to Count
                ' inclusive.
                For i As Integer = 1 To s.GroupItems.Count
                    If s.GroupItems(i).Id = shape.Id Then Return False
                Next
            End If
        Next
        ' Reached only when no group in allShapes contains the shape's Id.
        Return True
    End Function
End Class
