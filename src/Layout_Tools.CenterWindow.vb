Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Windows.Media.Animation
Imports System.Windows.Interop
Imports System.Windows.Forms

Partial Public Class Layout_Tools
    Private Sub CenterWindowOnShapes(ByVal context As Object)
        Dim pptWindow = TryCast(context, PowerPoint.DocumentWindow)
        ' Returns unless context is a DocumentWindow holding a shape selection, because ShapeRange
        ' is read next.
        If pptWindow Is Nothing OrElse pptWindow.Selection.Type <> PowerPoint.PpSelectionType.ppSelectionShapes Then
            Return
        End If

        ' Get the dimensions of the selected shapes.
        Dim selection = pptWindow.Selection
        Dim left As Double = selection.ShapeRange.Left
        Dim top As Double = selection.ShapeRange.Top
        Dim width As Double = selection.ShapeRange.Width
        Dim height As Double = selection.ShapeRange.Height

        ' Get the dimensions of the slide.
        Dim slideWidth As Double = pptWindow.Presentation.PageSetup.SlideWidth
        Dim slideHeight As Double = pptWindow.Presentation.PageSetup.SlideHeight

        ' Center the window on the shapes.
        Dim newLeft As Double = (left + width / 2) - (slideWidth / 2)
        Dim newTop As Double = (top + height / 2) - (slideHeight / 2)

        ' Set the new location of the window.
        pptWindow.Left = newLeft
        pptWindow.Top = newTop
    End Sub


End Class
