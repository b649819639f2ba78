Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Captures the title geometry and font from the layout's title shape and compares slide titles
''' against it. With no reference title, every check passes and the fixes do nothing.
''' </summary>
Public Class TitleFormattingRule
    ''' <summary>
    ''' Nothing here means there is no reference title, and every check and fix tests this first.
    ''' </summary>
    Private ReferenceShape As PowerPoint.Shape

    ''' <summary>
    ''' Geometry is stored as numbers once in the constructor, while the font values are read
    ''' through ExpectedFont each time a check or fix runs.
    ''' </summary>
    Private ExpectedLeft As Single
    Private ExpectedTop As Single
    Private ExpectedWidth As Single
    Private ExpectedHeight As Single
    Private ExpectedFont As PowerPoint.Font

    Public Sub New(referenceShape As PowerPoint.Shape)
        Me.ReferenceShape = referenceShape
        If referenceShape IsNot Nothing Then
            ExpectedLeft = referenceShape.Left
            ExpectedTop = referenceShape.Top
            ExpectedWidth = referenceShape.Width
            ExpectedHeight = referenceShape.Height
            ExpectedFont = referenceShape.TextFrame.TextRange.Font
        End If
    End Sub

    Public Function IsFontNameCorrect(sh As PowerPoint.Shape) As Boolean
        Return ReferenceShape Is Nothing OrElse sh.TextFrame.TextRange.Font.Name = ExpectedFont.Name
    End Function

    Public Function IsFontSizeCorrect(sh As PowerPoint.Shape) As Boolean
        ' Size has to match exactly, with no tolerance like the one used for position.
        Return ReferenceShape Is Nothing OrElse sh.TextFrame.TextRange.Font.Size = ExpectedFont.Size
    End Function

    Public Function IsFontBoldCorrect(sh As PowerPoint.Shape) As Boolean
        ' Bold is a tri-state, so a title with mixed bold runs fails unless the reference is mixed
        ' too.
        Return ReferenceShape Is Nothing OrElse sh.TextFrame.TextRange.Font.Bold = ExpectedFont.Bold
    End Function

    Public Function IsFontItalicCorrect(sh As PowerPoint.Shape) As Boolean
        Return ReferenceShape Is Nothing OrElse sh.TextFrame.TextRange.Font.Italic = ExpectedFont.Italic
    End Function

    Public Function IsFontColorCorrect(sh As PowerPoint.Shape) As Boolean
        Return ReferenceShape Is Nothing OrElse sh.TextFrame.TextRange.Font.Color.RGB = ExpectedFont.Color.RGB
    End Function

    ' Each edge and size must be within 1 point, as in the footer and slide-number rules.
    Public Function IsPositionCorrect(sh As PowerPoint.Shape) As Boolean
        If ReferenceShape Is Nothing Then Return True
        ' The tolerance is strict: a Left of 72.4 against 72 passes, 73 against 72 fails because
        ' the difference of 1 is not below 1.
        Return Math.Abs(sh.Left - ExpectedLeft) < 1 AndAlso
               Math.Abs(sh.Top - ExpectedTop) < 1 AndAlso
               Math.Abs(sh.Width - ExpectedWidth) < 1 AndAlso
               Math.Abs(sh.Height - ExpectedHeight) < 1
    End Function

    Public Sub FixTitleFont(sh As PowerPoint.Shape)
        If ReferenceShape Is Nothing Then Exit Sub
        With sh.TextFrame.TextRange.Font
            .Name = ExpectedFont.Name
            .Size = ExpectedFont.Size
            .Bold = ExpectedFont.Bold
            .Italic = ExpectedFont.Italic
            .Color.RGB = ExpectedFont.Color.RGB
        End With
    End Sub

    Public Sub FixTitlePosition(sh As PowerPoint.Shape)
        If ReferenceShape Is Nothing Then Exit Sub
        ' Copies the four stored numbers back, so the title takes the reference's bounds.
        sh.Left = ExpectedLeft
        sh.Top = ExpectedTop
        sh.Width = ExpectedWidth
        sh.Height = ExpectedHeight
    End Sub

    Public Sub ShowTitleHighlightBox(sh As PowerPoint.Shape)
        Try
            ' The cast fails for a shape whose parent is not a slide, and the Catch turns that
            ' into a message.
            Dim slide = CType(sh.Parent, PowerPoint.Slide)
            ' The box has the title's exact bounds, with no fill and a dashed red 2-point line,
            ' and is brought to the front so it shows over the title.
            Dim box = slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, sh.Left, sh.Top, sh.Width, sh.Height)
            ' ClearTitleHighlightBox finds these boxes only by this name.
            With box
                .Fill.Visible = MsoTriState.msoFalse
                .Line.Visible = MsoTriState.msoTrue
                .Line.ForeColor.RGB = RGB(255, 0, 0)
                .Line.Weight = 2
                .Line.DashStyle = MsoLineDashStyle.msoLineDash
                .Name = "TitleHighlight"
                .ZOrder(MsoZOrderCmd.msoBringToFront)
            End With
        Catch ex As Exception
            MsgBox("Title highlight error: " & ex.Message)
        End Try
    End Sub

    Public Sub ClearTitleHighlightBox(slide As PowerPoint.Slide)
        ' Walks backwards because deleting a shape moves the later ones down one index; going
        ' forwards, the second of two adjacent highlight boxes would be skipped.
        For i = slide.Shapes.Count To 1 Step -1
            If slide.Shapes(i).Name = "TitleHighlight" Then
                slide.Shapes(i).Delete()
            End If
        Next
    End Sub

End Class
