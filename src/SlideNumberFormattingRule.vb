Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Captures the slide-number placeholder from a layout and checks, restores and outlines the
''' matching placeholder on slides.
''' </summary>
Public Class SlideNumberFormattingRule
    '  Reference shape from the master layout
    Private ReferenceShape As PowerPoint.Shape
    ''' <summary>
    ''' After trimming and lower-casing, this accepts an optional "slide", optional spaces, an
    ''' optional "#", then digits only. "Slide 3", "#12" and "slide#2" pass; "3 of 10" and "Page 3"
    ''' fail.
    ''' </summary>
    Private Function IsLikelySlideNumber(text As String) As Boolean
        Dim cleaned = text.Trim().ToLower()

        If String.IsNullOrWhiteSpace(cleaned) Then Return False

        ' Match patterns like "1", "#1", "slide 3", "slide#2"
        If System.Text.RegularExpressions.Regex.IsMatch(cleaned, "^(slide\s*)?#?\d+$") Then
            Return True
        End If

        ' If it doesn't match any of the expected slide number formats, reject it
        Return False
    End Function


    ' Expected geometry and font
    Private ExpectedLeft As Single
    Private ExpectedTop As Single
    Private ExpectedWidth As Single
    Private ExpectedHeight As Single
    Private ExpectedFont As PowerPoint.Font
    ''' <summary>
    ''' False when the layout has no slide-number placeholder. The checks then report no problem.
    ''' </summary>
    Public ReadOnly Property IsActive As Boolean
        Get
            Return ReferenceShape IsNot Nothing
        End Get
    End Property
    ''' <summary>
    ''' Initializes the rule using the slide's master layout.
    ''' </summary>
    Public Sub New(masterLayout As PowerPoint.CustomLayout)
        ' Matches by placeholder type only, with no name fallback as in the footer rule.
        For Each shape As PowerPoint.Shape In masterLayout.Shapes
            If shape.Type = MsoShapeType.msoPlaceholder AndAlso
               shape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderSlideNumber Then
                ReferenceShape = shape
                Exit For
            End If
        Next


        If ReferenceShape IsNot Nothing Then
            ExpectedLeft = ReferenceShape.Left
            ExpectedTop = ReferenceShape.Top
            ExpectedWidth = ReferenceShape.Width
            ExpectedHeight = ReferenceShape.Height
            ExpectedFont = ReferenceShape.TextFrame.TextRange.Font
        End If
    End Sub

    '    Checks whether the slide number is visible on the actual slide.
    '
    Public Function IsSlideNumberMissing(slide As PowerPoint.Slide) As Boolean
        If ReferenceShape Is Nothing Then Return False

        ' If the HeadersFooters.SlideNumber is not visible, it's considered missing
        If slide.HeadersFooters.SlideNumber.Visible <> MsoTriState.msoTrue Then
            ' Make sure at least the slide number placeholder *could* exist
            For Each shape As PowerPoint.Shape In slide.Shapes
                ' A slide counts as missing its number only when the setting is off and no
                ' slide-number placeholder exists on it.
                If shape.Type = MsoShapeType.msoPlaceholder AndAlso
               shape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderSlideNumber Then
                    Return False ' There’s a slide number, but invisible
                End If
            Next
            Return True ' No placeholder present
        End If

        Return False
    End Function


    ''' <summary>
    ''' Checks if the slide number placeholder matches the expected position and size.
    ''' </summary>
    Public Function IsSlideNumberPositionCorrect(slide As PowerPoint.Slide) As Boolean
        If ReferenceShape Is Nothing Then Return True

        For Each shape As PowerPoint.Shape In slide.Shapes
            If shape.Type = MsoShapeType.msoPlaceholder AndAlso
           shape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderSlideNumber Then
                ' Only position and size are compared within 1 point. A wrong font alone still
                ' passes, although FixSlideNumberPosition also sets the font.
                Return Math.Abs(shape.Left - ExpectedLeft) < 1 AndAlso
                   Math.Abs(shape.Top - ExpectedTop) < 1 AndAlso
                   Math.Abs(shape.Width - ExpectedWidth) < 1 AndAlso
                   Math.Abs(shape.Height - ExpectedHeight) < 1
            End If
        Next

        ' A slide without the placeholder counts as incorrect, whereas the footer check passes it.
        Return False
    End Function

    ' --- Fixers ---

    Public Sub FixSlideNumberVisibility(slide As PowerPoint.Slide)
        ' Runs whether or not IsActive is true.
        slide.HeadersFooters.SlideNumber.Visible = MsoTriState.msoTrue
    End Sub

    Public Sub FixSlideNumberPosition(slide As PowerPoint.Slide)
        If ReferenceShape Is Nothing Then Exit Sub

        For Each shape As PowerPoint.Shape In slide.Shapes
            ' Only the first shape matched by name or by placeholder type is changed.
            If shape.Name.ToLower().Contains("slide number placeholder") OrElse
           (shape.Type = MsoShapeType.msoPlaceholder AndAlso
                shape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderSlideNumber) Then

                ' Move and resize the placeholder
                shape.Left = ExpectedLeft
                shape.Top = ExpectedTop
                shape.Width = ExpectedWidth
                shape.Height = ExpectedHeight

                ' Apply reference font formatting
                With shape.TextFrame.TextRange.Font
                    .Name = ExpectedFont.Name
                    .Size = ExpectedFont.Size
                    .Bold = ExpectedFont.Bold
                    .Italic = ExpectedFont.Italic
                    .Underline = ExpectedFont.Underline
                    .Color.RGB = ExpectedFont.Color.RGB
                End With

                Exit For
            End If
        Next
    End Sub

    ' --- Highlight Utility ---

    ''' <summary>
    ''' Adds a red dashed outline box where the slide number should be (used during review).
    ''' </summary>
    Public Sub ShowSlideNumberHighlightBox(slide As PowerPoint.Slide)
        Try
            For Each shape As PowerPoint.Shape In slide.Shapes
                If shape.Type = MsoShapeType.msoPlaceholder AndAlso
               shape.PlaceholderFormat.Type = PpPlaceholderType.ppPlaceholderSlideNumber Then
                    ' Unlike the footer outline, this box is drawn even when the placeholder is
                    ' empty.
                    Dim box = slide.Shapes.AddShape(
                    MsoAutoShapeType.msoShapeRectangle,
                    shape.Left, shape.Top,
                    shape.Width, shape.Height
                )
                    With box
                        .Fill.Visible = MsoTriState.msoFalse
                        .Line.Visible = MsoTriState.msoTrue
                        .Line.ForeColor.RGB = RGB(255, 0, 0)
                        .Line.Weight = 2
                        .Line.DashStyle = MsoLineDashStyle.msoLineDash
                        .Name = "SlideNumberHighlight"
                        .ZOrder(MsoZOrderCmd.msoBringToFront)
                    End With
                    Exit For
                End If
            Next
        Catch ex As Exception
            MsgBox("Slide Number highlight error: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the highlight box added for slide number review.
    ''' </summary>
    Public Sub ClearSlideNumberHighlightBox(slide As PowerPoint.Slide)
        ' Loops backwards so deletions don't skip shapes, and removes every box named
        ' "SlideNumberHighlight".
        For i = slide.Shapes.Count To 1 Step -1
            If slide.Shapes(i).Name = "SlideNumberHighlight" Then
                slide.Shapes(i).Delete()
            End If
        Next
    End Sub

End Class
