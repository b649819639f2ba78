' Checks slide footers against a footer shape found on a custom layout, moves and restyles footers
' that differ, and adds or removes red dashed review boxes around them. The constructor records
' the reference footer's position, size and font, and both IsFooterCorrect and FixFooter compare
' against or copy from those fields. If no reference footer is found, the check passes and the fix
' does nothing. ShowFooterHighlightBox names its rectangle "FooterHighlight", and
' ClearFooterHighlightBox deletes shapes by that exact name.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint

Public Class FootnoteFormattingRule
    ''' <summary>
    ''' Stays Nothing when the layout has no footer, and the public methods test this field first.
    ''' </summary>
    Private ReferenceShape As PowerPoint.Shape

    Private ExpectedLeft As Single
    Private ExpectedTop As Single
    Private ExpectedWidth As Single
    Private ExpectedHeight As Single
    Private ExpectedFont As PowerPoint.Font

    Public Sub New(layout As PowerPoint.CustomLayout)
        ' Step 1: Try to find shape by name first (preferred method)
        For Each shape As PowerPoint.Shape In layout.Shapes
            ' The name test ignores case and matches part of a name, so "Footer Placeholder 3" is
            ' found before the placeholder-type search runs.
            If shape.Name.ToLower().Contains("footer placeholder") Then
                ReferenceShape = shape
                Exit For
            End If
        Next

        ' Step 2: If name-based search failed, fallback to placeholder type
        If ReferenceShape Is Nothing Then
            For Each shape As PowerPoint.Shape In layout.Shapes
                If shape.Type = MsoShapeType.msoPlaceholder AndAlso
               shape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderFooter Then
                    ReferenceShape = shape
                    Exit For
                End If
            Next
        End If

        ' Step 3: Capture reference properties if we found a valid shape
        If ReferenceShape IsNot Nothing Then
            ' These values are read only when ReferenceShape was found; otherwise they keep their
            ' defaults and no method reads them.
            ExpectedLeft = ReferenceShape.Left
            ExpectedTop = ReferenceShape.Top
            ExpectedWidth = ReferenceShape.Width
            ExpectedHeight = ReferenceShape.Height
            ExpectedFont = ReferenceShape.TextFrame.TextRange.Font
        End If
    End Sub

    Public Function IsFooterCorrect(slide As PowerPoint.Slide) As Boolean
        ' With no reference there is nothing to compare to, so the slide counts as correct.
        If ReferenceShape Is Nothing Then Return True

        For Each shape As PowerPoint.Shape In slide.Shapes
            ' Only the first footer placeholder on the slide is judged, since both branches
            ' return.
            If shape.Type = MsoShapeType.msoPlaceholder AndAlso
               shape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderFooter Then
                If shape.TextFrame.HasText Then
                    ' Each size and position must be within 1 point of the reference. For example,
                    ' Left 10.4 against 10 differs by 0.4 and passes, while 11.2 differs by 1.2
                    ' and fails.
                    Return Math.Abs(shape.Left - ExpectedLeft) < 1 AndAlso
                           Math.Abs(shape.Top - ExpectedTop) < 1 AndAlso
                           Math.Abs(shape.Width - ExpectedWidth) < 1 AndAlso
                           Math.Abs(shape.Height - ExpectedHeight) < 1 AndAlso
                           AreFontsEqual(shape.TextFrame.TextRange.Font, ExpectedFont)
                Else
                    ' A footer with no text is accepted without checking where it sits.
                    Return True
                End If
            End If
        Next
        Return True
    End Function

    Public Sub FixFooter(slide As PowerPoint.Slide)
        If ReferenceShape Is Nothing Then Exit Sub

        ' Step 1: Find existing footer shape
        Dim footerShape As PowerPoint.Shape = Nothing

        ' Preferred: Find by name (tolerant search)
        For Each shape As PowerPoint.Shape In slide.Shapes
            ' Unlike the check, this search also accepts a shape by name alone, and it stops at
            ' the first match in slide order.
            If shape.Name.ToLower().Contains("footer placeholder") OrElse
               (shape.Type = MsoShapeType.msoPlaceholder AndAlso
                shape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderFooter) Then
                footerShape = shape
                Exit For
            End If
        Next

        ' If no footer found, exit (do not create)
        If footerShape Is Nothing Then Exit Sub

        ' Step 2: Save existing text
        Dim existingText As String = footerShape.TextFrame.TextRange.Text

        ' Step 3: Apply expected geometry
        footerShape.Left = ExpectedLeft
        ' Geometry is copied exactly from the reference, so a fixed footer then passes the 1-point
        ' test in IsFooterCorrect.
        footerShape.Top = ExpectedTop
        footerShape.Width = ExpectedWidth
        footerShape.Height = ExpectedHeight

        ' Step 4: Apply expected font properties
        With footerShape.TextFrame.TextRange
            .Text = existingText
            With .Font
                .Name = ExpectedFont.Name
                .Size = ExpectedFont.Size
                .Bold = ExpectedFont.Bold
                .Italic = ExpectedFont.Italic
                .Underline = ExpectedFont.Underline
                .Color.RGB = ExpectedFont.Color.RGB
            End With

            ' Remove bullets
            .ParagraphFormat.Bullet.Type = PpBulletType.ppBulletNone
        End With

        ' Step 5: Assign a consistent name
        footerShape.Name = "Footer Placeholder"
    End Sub

    ''' <summary>
    ''' Font size is compared for exact equality here, with no tolerance like the one used for
    ''' geometry.
    ''' </summary>
    Private Function AreFontsEqual(font1 As PowerPoint.Font, font2 As PowerPoint.Font) As Boolean
        Return font1.Name = font2.Name AndAlso
               font1.Size = font2.Size AndAlso
               font1.Bold = font2.Bold AndAlso
               font1.Italic = font2.Italic AndAlso
               font1.Underline = font2.Underline AndAlso
               font1.Color.RGB = font2.Color.RGB
    End Function

    Private Function GetLayoutFooter(layout As PowerPoint.CustomLayout) As PowerPoint.Shape
        For Each shape As PowerPoint.Shape In layout.Shapes
            If shape.Type = MsoShapeType.msoPlaceholder AndAlso
               shape.PlaceholderFormat.Type = PowerPoint.PpPlaceholderType.ppPlaceholderFooter Then
                Return shape
            End If
        Next
        Return Nothing
    End Function

    Public Sub ShowFooterHighlightBox(slide As PowerPoint.Slide)
        Try
            For Each shape As PowerPoint.Shape In slide.Shapes
                If shape.Type = MsoShapeType.msoPlaceholder AndAlso
               shape.PlaceholderFormat.Type = PpPlaceholderType.ppPlaceholderFooter Then

                    ' Only add if Footer has text
                    If Not shape.TextFrame.HasText Then
                        ' When the first footer placeholder has no text, the method returns
                        ' without drawing any box.
                        Exit Sub
                    End If

                    ' Create the rectangle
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
                        ' ClearFooterHighlightBox finds the box by this name, so both methods must
                        ' keep the same string.
                        .Name = "FooterHighlight"
                        ' Bringing the box to the front keeps its outline visible over the footer
                        ' and other shapes.
                        .ZOrder(MsoZOrderCmd.msoBringToFront)
                    End With
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Any error while searching or drawing is shown in a message box and is not passed on
            ' to the caller.
            MsgBox("Footer highlight error: " & ex.Message)
        End Try
    End Sub

    Public Sub ClearFooterHighlightBox(slide As PowerPoint.Slide)
        ' The loop counts down because each Delete moves later shapes to lower indices, and
        ' counting up would skip shapes.
        For i = slide.Shapes.Count To 1 Step -1
            If slide.Shapes(i).Name = "FooterHighlight" Then
                slide.Shapes(i).Delete()
            End If
        Next
    End Sub

End Class
