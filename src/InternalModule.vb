' Supplies commands for an Office add-in: four routines open fixed tracker workbook URLs in the
' system's default handler, and the rest add or remove coloured rectangle "stickers" on PowerPoint
' slides. Most sticker routines first resolve their target slides from the active window: the
' selected slides, else the slide in view, else they warn and stop. They then create and format
' one rectangle per slide. Most stickers sit wholly outside the slide area, and the two delete
' routines rely on that: they remove only shapes whose fill matches a sticker colour and that
' cross a slide edge. The routines share no state; each reads the application through
' Globals.ThisAddIn when it runs.
Imports System.Windows

Module InternalModule
    ''' <summary>
    ''' Opens one fixed workbook URL; the ProcessStartInfo built from the bare URL leaves it to the
    ''' shell to pick the handler, and the Unix branch swaps in xdg-open with the URL as its
    ''' argument.
    ''' </summary>
    Public Sub SCGroupTracker()
        Dim weburl As String = "https://tracker.example/sites/ClientA/Tracker.xlsx"

        ' Open the web browser with the link
        Dim webProcess As New ProcessStartInfo(weburl)
        ' Mono hands no URL to the shell itself: there xdg-open opens it.
        If Environment.OSVersion.Platform = PlatformID.Unix Then webProcess = New ProcessStartInfo("xdg-open", weburl)
        ' Any exception from Process.Start is caught and discarded, so if no handler is registered
        ' the call returns with no message to the user.
        Try
            Process.Start(webProcess)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as SCGroupTracker with a different fixed URL.
    ''' </summary>
    Public Sub OctaTracker()
        Dim weburl As String = "https://tracker.example/sites/ClientB/Tracker.xlsx"

        ' Open the web browser with the link
        Dim webProcess As New ProcessStartInfo(weburl)
        If Environment.OSVersion.Platform = PlatformID.Unix Then webProcess = New ProcessStartInfo("xdg-open", weburl)
        ' Opens its URL the same way as SCGroupTracker, and failures are also swallowed silently.
        Try
            Process.Start(webProcess)
        Catch
        End Try
    End Sub

    Public Sub SGPTTracker()
        Dim weburl As String = "https://tracker.example/sites/ClientC/Tracker.xlsx"

        ' Open the web browser with the link
        Dim webProcess As New ProcessStartInfo(weburl)
        If Environment.OSVersion.Platform = PlatformID.Unix Then webProcess = New ProcessStartInfo("xdg-open", weburl)
        ' Opens its URL the same way as SCGroupTracker, and failures are also swallowed silently.
        Try
            Process.Start(webProcess)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as SCGroupTracker with a different fixed URL.
    ''' </summary>
    Public Sub NonsubTracker()
        Dim weburl As String = "https://tracker.example/sites/NonSubscription/Non-Sub%20Tracker.xlsx"

        ' Open the web browser with the link
        Dim webProcess As New ProcessStartInfo(weburl)
        If Environment.OSVersion.Platform = PlatformID.Unix Then webProcess = New ProcessStartInfo("xdg-open", weburl)
        Try
            Process.Start(webProcess)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds a 200 by 100 point yellow, borderless rectangle at (10, 10) on each target slide,
    ''' holding stickerText in 12-point black, left-aligned text with 5-point margins. It sits
    ''' inside the slide on any slide at least 210 points wide and 110 high, so the delete routines
    ''' leave it alone unless it is dragged across an edge.
    ''' </summary>
    Public Sub Wellelin_Stickers(Optional ByVal stickerText As String = "@Wellelin:")
        Dim app = Globals.ThisAddIn.Application
        Dim slideRange As Microsoft.Office.Interop.PowerPoint.SlideRange

        ' Check the type of selection
        If app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionSlides Then
            ' Selected slides in the thumbnail pane are used as they are, and each one receives
            ' its own sticker.
            slideRange = app.ActiveWindow.Selection.SlideRange
        ElseIf app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionNone Then
            ' Handle the case when no slide is selected, defaulting to the current slide
            Dim currentSlide = CType(app.ActiveWindow.View.Slide, Microsoft.Office.Interop.PowerPoint.Slide)
            ' View.Slide is the slide shown in the editing pane; Slides.Range with its index wraps
            ' it in a one-slide SlideRange, so the loop below handles both cases alike.
            slideRange = app.ActivePresentation.Slides.Range(currentSlide.SlideIndex)
        Else
            ' If the selection is neither a slide nor no selection, show a warning message and exit the subroutine
            MsgBox("Please select one or more slides to apply the stickers.", vbExclamation, "Sticker Creation")
            ' Any other selection type, such as shapes or text, stops the routine before anything
            ' is added.
            Return
        End If

        Dim defaultMargin As Single = 5
        Dim leftPos As Single = 10
        Dim topPos As Single = 10
        Dim stickerWidth As Single = 200
        Dim stickerHeight As Single = 100

        For Each slide As Microsoft.Office.Interop.PowerPoint.Slide In slideRange
            ' The shape is created directly at its final position and size; unlike the other
            ' sticker routines, it is not moved afterwards.
            Dim sticker = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, leftPos, topPos, stickerWidth, stickerHeight)
            With sticker.TextFrame
                .AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                .WordWrap = Microsoft.Office.Core.MsoTriState.msoTrue
                .TextRange.Text = stickerText
                .MarginLeft = defaultMargin
                .MarginTop = defaultMargin
                .MarginRight = defaultMargin
                .MarginBottom = defaultMargin
                .TextRange.Font.Size = 12
                .TextRange.Font.Color.RGB = RGB(0, 0, 0)
                .TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoFalse
                .TextRange.ParagraphFormat.Alignment = Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignLeft
                .VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorTop
                .TextRange.ParagraphFormat.SpaceAfter = 0
                .TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
            End With

            ' The same margins, anchoring, alignment, bullet, font and text are written again
            ' through TextFrame2, so both text objects of the shape carry matching values.
            With sticker.TextFrame2
                .MarginLeft = defaultMargin
                .MarginTop = defaultMargin
                .MarginRight = defaultMargin
                .MarginBottom = defaultMargin
                .AutoSize = Microsoft.Office.Core.MsoAutoSize.msoAutoSizeNone
                .VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorTop

                With .TextRange
                    .Text = stickerText
                    .ParagraphFormat.Alignment = Microsoft.Office.Core.MsoParagraphAlignment.msoAlignLeft
                    .ParagraphFormat.Bullet.Type = Microsoft.Office.Core.MsoBulletType.msoBulletNone
                    .Font.Size = 12
                    .Font.Bold = Microsoft.Office.Core.MsoTriState.msoFalse
                    .Font.Fill.ForeColor.RGB = RGB(0, 0, 0)
                End With
            End With

            ' AutoSize is set to none once more after the text is written, so the rectangle keeps
            ' its 200 by 100 size instead of resizing to the text.
            sticker.TextFrame2.AutoSize = Microsoft.Office.Core.MsoAutoSize.msoAutoSizeNone

            With sticker
                .Fill.ForeColor.RGB = RGB(255, 255, 0)
                .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
            End With
            ' Releases the interop wrapper on each pass so the shape reference does not wait for
            ' garbage collection. sticker is not touched after this.
            If Runtime.InteropServices.Marshal.IsComObject(sticker) Then Runtime.InteropServices.Marshal.ReleaseComObject(sticker)
        Next
    End Sub


    ''' <summary>
    ''' Labels each target slide with a bold, centred 16-point "Done" on a 90 by 30 yellow rectangle
    ''' with zero margins, placed left of the slide.
    ''' </summary>
    Public Sub Done_Stickers()
        Dim app = Globals.ThisAddIn.Application
        Dim slideRange As Microsoft.Office.Interop.PowerPoint.SlideRange

        ' Check the type of selection
        If app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionSlides Then
            slideRange = app.ActiveWindow.Selection.SlideRange
        ElseIf app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionNone Then
            Dim currentSlide = CType(app.ActiveWindow.View.Slide, Microsoft.Office.Interop.PowerPoint.Slide)
            slideRange = app.ActivePresentation.Slides.Range(currentSlide.SlideIndex)
        Else
            MsgBox("Please select one or more slides to apply the stickers.", vbExclamation, "Sticker Creation")
            Return
        End If

        Dim defaultMargin As Single = 0
        Dim leftPos As Single = -100
        Dim topPos As Single = 0

        For Each slide As Microsoft.Office.Interop.PowerPoint.Slide In slideRange
            ' The shape is created at the origin and moved to its final spot only after the text
            ' and fill are set.
            Dim sticker = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 90.0F, 30)
            Dim stickerFrame As Microsoft.Office.Interop.PowerPoint.TextFrame
            stickerFrame = sticker.TextFrame
            With stickerFrame
                .AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                ' With wrapping off and zero margins, the word stays on one line inside the
                ' 90-point width.
                .WordWrap = Microsoft.Office.Core.MsoTriState.msoFalse
                .TextRange.Text = "Done"
                .MarginLeft = defaultMargin
                .MarginTop = defaultMargin
                .MarginRight = defaultMargin
                .MarginBottom = defaultMargin
                .TextRange.Font.Size = 16
                .TextRange.Font.Color.RGB = RGB(0, 0, 0)
                .TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                .TextRange.ParagraphFormat.Alignment = Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
                .VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                .TextRange.ParagraphFormat.SpaceAfter = 0
                .TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
                .AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
            End With

            With sticker
                .Fill.ForeColor.RGB = RGB(255, 255, 0)
                .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
            End With

            ' Left -100 with a width of 90 puts the right edge at -10, so the label lies entirely
            ' left of the slide, level with its top; that off-slide position is what the delete
            ' routines test for.
            sticker.Left = leftPos
            sticker.Top = topPos
            ' Both wrappers are released because stickerFrame is a second COM reference taken from
            ' sticker.
            If Runtime.InteropServices.Marshal.IsComObject(sticker) Then Runtime.InteropServices.Marshal.ReleaseComObject(sticker)
            If Runtime.InteropServices.Marshal.IsComObject(stickerFrame) Then Runtime.InteropServices.Marshal.ReleaseComObject(stickerFrame)
        Next
    End Sub

    ''' <summary>
    ''' Works like Done_Stickers but writes a running label "v1", "v2", ... in the order the slide
    ''' range yields the slides.
    ''' </summary>
    Public Sub Version_Stickers()
        Dim app = Globals.ThisAddIn.Application
        Dim slideRange As Microsoft.Office.Interop.PowerPoint.SlideRange

        ' Check the type of selection
        If app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionSlides Then
            slideRange = app.ActiveWindow.Selection.SlideRange
        ElseIf app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionNone Then
            Dim currentSlide = CType(app.ActiveWindow.View.Slide, Microsoft.Office.Interop.PowerPoint.Slide)
            slideRange = app.ActivePresentation.Slides.Range(currentSlide.SlideIndex)
        Else
            MsgBox("Please select one or more slides to apply the stickers.", vbExclamation, "Sticker Creation")
            Return
        End If

        Dim defaultMargin As Single = 0
        Dim leftPos As Single = -100
        Dim topPos As Single = 0
        ' The counter starts at 1 on every call, so numbering never carries over from an earlier
        ' run.
        Dim versionNumber As Integer = 1

        For Each slide As Microsoft.Office.Interop.PowerPoint.Slide In slideRange
            Dim sticker = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 90.0F, 30)
            Dim stickerFrame As Microsoft.Office.Interop.PowerPoint.TextFrame
            stickerFrame = sticker.TextFrame
            With stickerFrame
                .AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                .WordWrap = Microsoft.Office.Core.MsoTriState.msoFalse
                ' With three target slides, the stickers read v1, v2 and v3.
                .TextRange.Text = "v" & versionNumber
                .MarginLeft = defaultMargin
                .MarginTop = defaultMargin
                .MarginRight = defaultMargin
                .MarginBottom = defaultMargin
                .TextRange.Font.Size = 16
                .TextRange.Font.Color.RGB = RGB(0, 0, 0)
                .TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                .TextRange.ParagraphFormat.Alignment = Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
                .VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                .TextRange.ParagraphFormat.SpaceAfter = 0
                .TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
            End With

            With sticker
                .Fill.ForeColor.RGB = RGB(255, 255, 0)
                .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
            End With

            sticker.Left = leftPos
            sticker.Top = topPos
            If Runtime.InteropServices.Marshal.IsComObject(sticker) Then Runtime.InteropServices.Marshal.ReleaseComObject(sticker)
            If Runtime.InteropServices.Marshal.IsComObject(stickerFrame) Then Runtime.InteropServices.Marshal.ReleaseComObject(stickerFrame)

            ' Incremented only after the sticker is complete, so the first slide gets the starting
            ' value.
            versionNumber += 1
        Next
    End Sub

    ''' <summary>
    ''' Asks for a starting number and labels each target slide "Slide n", counting up by one per
    ''' slide, on a yellow rectangle left of the slide.
    ''' </summary>
    Public Sub Slide_No_Stickers()
        Dim app = Globals.ThisAddIn.Application
        Dim slideRange As Microsoft.Office.Interop.PowerPoint.SlideRange

        ' Check the type of selection
        If app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionSlides Then
            slideRange = app.ActiveWindow.Selection.SlideRange
        ElseIf app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionNone Then
            Dim currentSlide = CType(app.ActiveWindow.View.Slide, Microsoft.Office.Interop.PowerPoint.Slide)
            slideRange = app.ActivePresentation.Slides.Range(currentSlide.SlideIndex)
        Else
            MsgBox("Please select one or more slides to apply the stickers.", vbExclamation, "Sticker Creation")
            Return
        End If

        Dim defaultMargin As Single = 0
        Dim leftPos As Single = -100
        ' Top 35 places this 30-point-high label 5 points below the Done or version label at top
        ' 0, so both can stand left of the same slide without overlapping.
        Dim topPos As Single = 35
        Dim slideNumberInput As Integer

        ' Cancel returns an empty string and any non-numeric entry also fails TryParse, so nothing
        ' is added in either case; negative numbers parse and are used as they are.
        If Integer.TryParse(InputBox("Enter the slide number:", "Slide number", "1"), slideNumberInput) Then
            Dim slideNumber As Integer = slideNumberInput

            For Each slide As Microsoft.Office.Interop.PowerPoint.Slide In slideRange
                Dim sticker = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 90.0F, 30)
                Dim stickerFrame As Microsoft.Office.Interop.PowerPoint.TextFrame
                stickerFrame = sticker.TextFrame
                With stickerFrame
                    .AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                    .WordWrap = Microsoft.Office.Core.MsoTriState.msoFalse
                    .TextRange.Text = "Slide " & slideNumber
                    .MarginLeft = defaultMargin
                    .MarginTop = defaultMargin
                    .MarginRight = defaultMargin
                    .MarginBottom = defaultMargin
                    .TextRange.Font.Size = 16
                    .TextRange.Font.Color.RGB = RGB(0, 0, 0)
                    .TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextRange.ParagraphFormat.Alignment = Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
                    .VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                    .TextRange.ParagraphFormat.SpaceAfter = 0
                    .TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
                End With

                With sticker
                    .Fill.ForeColor.RGB = RGB(255, 255, 0)
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                End With

                sticker.Left = leftPos
                sticker.Top = topPos
                If Runtime.InteropServices.Marshal.IsComObject(sticker) Then Runtime.InteropServices.Marshal.ReleaseComObject(sticker)
                If Runtime.InteropServices.Marshal.IsComObject(stickerFrame) Then Runtime.InteropServices.Marshal.ReleaseComObject(stickerFrame)
                ' Entering 4 with three target slides gives Slide 4, Slide 5 and Slide 6.
                slideNumber += 1
            Next
        Else

        End If
    End Sub

    ''' <summary>
    ''' Same prompt, layout and placement as Slide_No_Stickers, but the number is never incremented,
    ''' so every target slide gets the same "Slide n" label.
    ''' </summary>
    Public Sub Same_Slide_No_Stickers()
        Dim app = Globals.ThisAddIn.Application
        Dim slideRange As Microsoft.Office.Interop.PowerPoint.SlideRange

        ' Check the type of selection
        If app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionSlides Then
            slideRange = app.ActiveWindow.Selection.SlideRange
        ElseIf app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionNone Then
            Dim currentSlide = CType(app.ActiveWindow.View.Slide, Microsoft.Office.Interop.PowerPoint.Slide)
            slideRange = app.ActivePresentation.Slides.Range(currentSlide.SlideIndex)
        Else
            MsgBox("Please select one or more slides to apply the stickers.", vbExclamation, "Sticker Creation")
            Return
        End If

        Dim defaultMargin As Single = 0
        Dim leftPos As Single = -100
        Dim topPos As Single = 35
        Dim slideNumberInput As Integer

        ' As in Slide_No_Stickers, a cancelled or non-numeric entry adds nothing.
        If Integer.TryParse(InputBox("Enter the slide number:", "Slide number", "1"), slideNumberInput) Then
            Dim slideNumber As Integer = slideNumberInput

            For Each slide As Microsoft.Office.Interop.PowerPoint.Slide In slideRange
                Dim sticker = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, 0, 0, 90.0F, 30)
                Dim stickerFrame As Microsoft.Office.Interop.PowerPoint.TextFrame
                stickerFrame = sticker.TextFrame
                With stickerFrame
                    .AutoSize = Microsoft.Office.Interop.PowerPoint.PpAutoSize.ppAutoSizeNone
                    .WordWrap = Microsoft.Office.Core.MsoTriState.msoFalse
                    .TextRange.Text = "Slide " & slideNumber
                    .MarginLeft = defaultMargin
                    .MarginTop = defaultMargin
                    .MarginRight = defaultMargin
                    .MarginBottom = defaultMargin
                    .TextRange.Font.Size = 16
                    .TextRange.Font.Color.RGB = RGB(0, 0, 0)
                    .TextRange.Font.Bold = Microsoft.Office.Core.MsoTriState.msoTrue
                    .TextRange.ParagraphFormat.Alignment = Microsoft.Office.Interop.PowerPoint.PpParagraphAlignment.ppAlignCenter
                    .VerticalAnchor = Microsoft.Office.Core.MsoVerticalAnchor.msoAnchorMiddle
                    .TextRange.ParagraphFormat.SpaceAfter = 0
                    .TextRange.ParagraphFormat.Bullet.Type = Microsoft.Office.Interop.PowerPoint.PpBulletType.ppBulletNone
                End With

                With sticker
                    .Fill.ForeColor.RGB = RGB(255, 255, 0)
                    .Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                End With

                sticker.Left = leftPos
                sticker.Top = topPos
                If Runtime.InteropServices.Marshal.IsComObject(sticker) Then Runtime.InteropServices.Marshal.ReleaseComObject(sticker)
                If Runtime.InteropServices.Marshal.IsComObject(stickerFrame) Then Runtime.InteropServices.Marshal.ReleaseComObject(stickerFrame)
            Next
        Else

        End If
    End Sub

    ''' <summary>
    ''' Removes sticker-like shapes from the target slides only, using the same selection rules as
    ''' the sticker routines.
    ''' </summary>
    Public Sub Delete_Stickers()
        Dim app = Globals.ThisAddIn.Application
        Dim slideRange As Microsoft.Office.Interop.PowerPoint.SlideRange

        ' Check the type of selection
        If app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionSlides Then
            slideRange = app.ActiveWindow.Selection.SlideRange
        ElseIf app.ActiveWindow.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionNone Then
            Dim currentSlide = CType(app.ActiveWindow.View.Slide, Microsoft.Office.Interop.PowerPoint.Slide)
            slideRange = app.ActivePresentation.Slides.Range(currentSlide.SlideIndex)
        Else
            MsgBox("Please select one or more slides to apply the stickers.", vbExclamation, "Sticker Creation")
            Return
        End If

        ' The colour list covers the yellow used by the sticker routines and the blue, grey, coral
        ' and white used by AddSticker, plus three further values.
        Dim yellow As Long = RGB(255, 255, 0)
        Dim blue As Long = RGB(173, 216, 230)
        Dim grey As Long = RGB(200, 200, 200)
        Dim coral As Long = RGB(240, 128, 128)
        Dim white As Long = RGB(255, 255, 255)
        Dim ptgreen As Long = RGB(120, 180, 90)
        Dim ptorange As Long = RGB(240, 140, 50)
        Dim ptred As Long = RGB(200, 50, 50)

        ' Get slide measurements
        Dim SlideWidth As Single = app.ActivePresentation.PageSetup.SlideWidth
        ' The page size in points is the bound for the off-slide test below and is the same for
        ' every slide.
        Dim SlideHeight As Single = app.ActivePresentation.PageSetup.SlideHeight

        ' Loop through the selected slides
        For Each slide As Microsoft.Office.Interop.PowerPoint.Slide In slideRange
            ' Loop through shapes in reverse order to handle deletion
            For shapeIndex = slide.Shapes.Count To 1 Step -1
                ' Any shape type is matched, not only rectangles: it is deleted only if its fill
                ' equals one of the eight colours and at least one edge lies outside the page. On
                ' a 960 by 540 slide, a Done label at Left -100 is removed, while the sticker from
                ' Wellelin_Stickers at (10, 10) is kept.
                With slide.Shapes(shapeIndex)
                    ' Implement check for sticker shapes
                    If (.Fill.ForeColor.RGB = yellow OrElse .Fill.ForeColor.RGB = blue OrElse .Fill.ForeColor.RGB = grey OrElse .Fill.ForeColor.RGB = coral OrElse .Fill.ForeColor.RGB = ptgreen OrElse .Fill.ForeColor.RGB = ptorange OrElse .Fill.ForeColor.RGB = ptred OrElse .Fill.ForeColor.RGB = white) _
                            AndAlso (.Left < 0 Or .Left + .Width > SlideWidth Or .Top < 0 Or .Top + .Height > SlideHeight) Then
                        ' Counting down means the deletion shifts only the indexes of shapes that
                        ' have already been visited, so none is skipped.
                        .Delete()
                    End If
                End With
            Next
        Next
    End Sub

    ''' <summary>
    ''' Applies the same colour and off-slide test as Delete_Stickers to every slide in the
    ''' presentation. It ignores the selection, so it also runs when shapes or text are selected.
    ''' </summary>
    Public Sub DeleteAll_Stickers()
        Dim app = Globals.ThisAddIn.Application
        Dim yellow As Long = RGB(255, 255, 0)
        Dim blue As Long = RGB(173, 216, 230)
        Dim grey As Long = RGB(200, 200, 200)
        Dim coral As Long = RGB(240, 128, 128)
        Dim white As Long = RGB(255, 255, 255)
        Dim ptgreen As Long = RGB(120, 180, 90)
        Dim ptorange As Long = RGB(240, 140, 50)
        Dim ptred As Long = RGB(200, 50, 50)

        Dim SlideWidth As Single = app.ActivePresentation.PageSetup.SlideWidth
        Dim SlideHeight As Single = app.ActivePresentation.PageSetup.SlideHeight

        ' loops through every shape on every slide in the presentation
        For Each sld As Microsoft.Office.Interop.PowerPoint.Slide In app.ActivePresentation.Slides
            ' The reverse loop is needed for the same reason as in Delete_Stickers: deleting
            ' renumbers the later shapes.
            For shapeIndex = sld.Shapes.Count To 1 Step -1
                With sld.Shapes(shapeIndex)
                    ' Delete all stickers
                    If (.Fill.ForeColor.RGB = yellow OrElse .Fill.ForeColor.RGB = blue OrElse .Fill.ForeColor.RGB = grey OrElse .Fill.ForeColor.RGB = coral OrElse .Fill.ForeColor.RGB = ptgreen OrElse .Fill.ForeColor.RGB = ptorange OrElse .Fill.ForeColor.RGB = ptred OrElse .Fill.ForeColor.RGB = white) _
                           AndAlso (.Left < 0 Or .Left + .Width > SlideWidth Or .Top < 0 Or .Top + .Height > SlideHeight) Then
                        .Delete()
                    End If
                End With
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adds a named, coloured text rectangle to each selected slide, replacing the previous one of
    ''' that name; stickerType is matched case-insensitively, so "Complex" and "complex" both select
    ''' the coral sticker.
    ''' </summary>
    Public Sub AddSticker(stickerType As String)
        Dim app = Globals.ThisAddIn.Application
        Dim window As Microsoft.Office.Interop.PowerPoint.DocumentWindow = app.ActiveWindow
        Dim slideWidth As Single = app.ActivePresentation.PageSetup.SlideWidth
        ' The stickerLeft calculation below works out to slideWidth - 150 + 180 = slideWidth + 30;
        ' on a 960-point slide the sticker spans 990 to 1140, wholly right of the slide, which the
        ' delete routines detect.
        Dim stickerWidth As Single = 150
        Dim stickerHeight As Single = 50
        ' Position the sticker beyond the right edge of the slide
        Dim stickerLeft As Single = slideWidth - stickerWidth - -180
        Dim stickerTop As Single = 10
        ' Every sticker from this routine gets this one name, which is how a later call finds the
        ' old sticker and replaces it.
        Dim shapeName As String = "Sticker"

        Dim stickerText As String = ""
        ' Every valid case overwrites both text and colour, so the initial values never reach a
        ' slide.
        Dim stickerColor As Integer = RGB(255, 255, 255)

        ' Set the sticker text and background color based on the chosen sticker type
        Select Case stickerType.ToLower()
            Case "simple"
                stickerText = "Simple"
                stickerColor = RGB(173, 216, 230)
            Case "standard"
                stickerText = "Standard"
                stickerColor = RGB(200, 200, 200)
            Case "complex"
                stickerText = "Complex"
                stickerColor = RGB(240, 128, 128)
            Case "nochanges"
                stickerText = "No Changes"
                stickerColor = RGB(255, 255, 255)
            ' An unknown type stops the routine before any slide is touched.
            Case Else
                MsgBox("Invalid sticker type.", vbExclamation, "Error")
                Return
        End Select

        ' Check if slides are selected
        If window.Selection.Type = Microsoft.Office.Interop.PowerPoint.PpSelectionType.ppSelectionSlides Then
            For Each slide As Microsoft.Office.Interop.PowerPoint.Slide In window.Selection.SlideRange
                ' Check if a shape with the same name already exists, and remove it
                For Each existingShape As Microsoft.Office.Interop.PowerPoint.Shape In slide.Shapes
                    ' Only the first shape named "Sticker" on a slide is deleted; Exit For ends
                    ' the enumeration right after the collection changes, and any further shapes
                    ' with that name remain.
                    If existingShape.Name = shapeName Then
                        existingShape.Delete()
                        Exit For
                    End If
                Next

                ' Add the new sticker shape with the specified name and color
                Dim shape As Microsoft.Office.Interop.PowerPoint.Shape
                ' Unlike the other sticker routines, the shape is created at its final position,
                ' and its margins, wrapping and alignment keep their default values.
                shape = slide.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, stickerLeft, stickerTop, stickerWidth, stickerHeight)
                shape.Name = shapeName
                shape.Fill.ForeColor.RGB = stickerColor
                shape.TextFrame.TextRange.Text = stickerText
                shape.TextFrame.TextRange.Font.Size = 16
                shape.TextFrame.TextRange.Font.Color.RGB = RGB(0, 0, 0)
                ' A zero weight together with a hidden line leaves the rectangle without an
                ' outline.
                shape.Line.Weight = 0
                shape.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
            Next
        Else
            ' There is no fallback to the slide in view here, so with nothing selected, or with
            ' shapes selected, only this message appears.
            MsgBox("Please select one or more slides.", vbExclamation, "No Slides Selected")
        End If
    End Sub
End Module
