Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core

Module Slide_Tools
    Public Sub Sticker(stickerType As String)
        Try
            ' Initialize PowerPoint application and active presentation
            Dim ppt As Application = Globals.ThisAddIn.Application
            Dim pres As Presentation = ppt.ActivePresentation
            Dim selectedSlides As SlideRange = ppt.ActiveWindow.Selection.SlideRange

            ' Check if there are selected slides
            If selectedSlides Is Nothing OrElse selectedSlides.Count = 0 Then
                MsgBox("No slides selected. Please select at least one slide.", MsgBoxStyle.Exclamation, "Error")
                Return
            End If

            ' Configuration settings
            Dim stickerName As String = "StickerShape"
            Dim stickerText As String = ""
            Dim fontSize As Single = 36 ' Font size for readability
            Dim stickerWidth As Single = 744 ' Width of the sticker
            Dim stickerHeight As Single = 100 ' Height of the sticker
            Dim stickerColor As Integer = 0
            Dim fontColor As Integer = 0

            ' Logic based on the chosen sticker type
            Select Case stickerType.ToLower()
                Case "wip"
                    stickerText = "Working In Progress"
                    stickerColor = RGB(255, 204, 0) ' Yellow
                    fontColor = RGB(0, 0, 0) ' BLACK
                Case "draft"
                    stickerText = "Draft Version"
                    stickerColor = RGB(255, 153, 51) 'Orange
                    fontColor = RGB(77, 77, 77) ' Dark Gray
                Case "underreview"
                    stickerText = "Under Review"
                    stickerColor = RGB(173, 216, 230) ' Light Blue
                    fontColor = RGB(255, 255, 255) 'White
                Case "finalized"
                    stickerText = "Finalized"
                    stickerColor = RGB(34, 139, 34) ' Green
                    fontColor = RGB(255, 255, 255) 'White
                Case "needrevision"
                    stickerText = "Need Revision"
                    stickerColor = RGB(220, 20, 60) ' Red
                    fontColor = RGB(255, 255, 255) 'White
                Case "placeholder"
                    stickerText = "Placeholder"
                    stickerColor = RGB(211, 211, 211) ' Grey
                    fontColor = RGB(255, 255, 255) ' White for better readability on the grey background
                Case Else
                    Return  ' Exit if sticker type is not recognized
            End Select

            ' Loop through each slide
            For Each sld As Slide In selectedSlides
                ' Remove existing sticker shape if it exists
                For Each shp In sld.Shapes
                    ' The fixed name marks earlier stickers, so running again replaces the sticker
                    ' instead of stacking a new one.
                    If shp.Name = stickerName Then
                        shp.Delete()
                        ' Leaving the loop right after Delete stops enumerating a collection that
                        ' just changed. Only the first shape named StickerShape on each slide is
                        ' removed.
                        Exit For
                    End If
                Next

                ' Calculate slide width and height
                Dim slideWidth As Single = pres.PageSetup.SlideWidth
                Dim slideHeight As Single = pres.PageSetup.SlideHeight

                ' Calculate center position for the sticker
                Dim left As Single = (slideWidth - stickerWidth) / 2
                Dim top As Single = (slideHeight - stickerHeight) / 2

                ' Add a shape for the sticker (e.g., rectangle)
                Dim stickerShape As Shape = sld.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeRectangle, left, top, stickerWidth, stickerHeight)
                stickerShape.Name = stickerName

                ' Set shape color
                stickerShape.Fill.ForeColor.RGB = stickerColor

                ' Set shape outline color and weight
                stickerShape.Line.ForeColor.RGB = RGB(0, 0, 0) ' Black outline
                stickerShape.Line.Weight = 2

                ' Set sticker text
                stickerShape.TextFrame.TextRange.Text = stickerText

                ' Set font size and style
                stickerShape.TextFrame.TextRange.Font.Size = fontSize
                stickerShape.TextFrame.TextRange.Font.Bold = MsoTriState.msoTrue

                ' Set font color
                stickerShape.TextFrame.TextRange.Font.Color.RGB = fontColor

                ' Set text alignment to center
                stickerShape.TextFrame.TextRange.ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter

                ' Set vertical text anchor to middle
                stickerShape.TextFrame.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle

                ' Rotate the shape to -19 degrees clockwise
                stickerShape.Rotation = 341 'This is just -19 but Microsoft behaves different than what is expected for Rotations.

                ' Apply subtle shadow to the shape
                With stickerShape.Shadow
                    .Visible = MsoTriState.msoTrue
                    .ForeColor.RGB = RGB(64, 64, 64) ' Dark gray shadow
                    .Transparency = 0.4 ' Increased transparency for subtlety
                    .OffsetX = 5 ' Slight shadow offset horizontally
                    .OffsetY = 5 ' Slight shadow offset vertically
                    .Blur = 8 ' Soft shadow effect
                End With
            Next

        Catch ex As Exception
            MsgBox("An error occurred: " & ex.Message, MsgBoxStyle.Critical, "Error")
        End Try
    End Sub

    Public Sub Display_RGB_Hex()
        On Error Resume Next

        Dim s, red, green, blue, HexCode
        ' Get the PowerPoint application and the active windowl
        Dim ppt As Application
        ppt = CreateObject("PowerPoint.Application")
        Dim activeWindow As DocumentWindow
        activeWindow = ppt.ActiveWindow

        ' Check if there is a shape selected
        If activeWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
            For Each s In activeWindow.Selection.ShapeRange
                ' The colour integer keeps red in the low byte, then green, then blue. For
                ' example, RGB(255, 153, 51) is 255 + 153*256 + 51*65536 = 3381759, which splits
                ' back into 255, 153 and 51.
                red = s.Fill.ForeColor.RGB Mod 256
                green = (s.Fill.ForeColor.RGB \ 256) Mod 256
                blue = (s.Fill.ForeColor.RGB \ (256 * 256)) Mod 256
                ' Prefixing "0" and keeping the last two characters pads each channel to two hex
                ' digits, so 5 becomes "05" and 255 becomes "FF".
                HexCode = "#" & Right("0" & Hex(red), 2) & Right("0" & Hex(green), 2) & Right("0" & Hex(blue), 2)
                s.TextFrame.TextRange.Text = "RGB: " & red & ", " & green & ", " & blue & vbCrLf & "HEX: " & HexCode

                ' Align center and format the shape's text
                s.TextFrame.TextRange.ParagraphFormat.Alignment = PpParagraphAlignment.ppAlignCenter
                s.TextFrame.TextRange.Font.Size = 12
                s.TextFrame.TextRange.ParagraphFormat.Bullet.Visible = MsoTriState.msoFalse
                s.TextFrame.TextRange.Font.Color.RGB = RGB(0, 0, 0)
            Next s
        Else
            ' No shape is selected
            'Select an object on the slide then run this again.
        End If

        On Error GoTo 0
    End Sub
    Public Sub First_Slide()
        ' Initialize PowerPoint application and active presentation
        Dim ppt As Application = Globals.ThisAddIn.Application
        Try
            ' This replaces the add-in's application reference with the running instance. If none
            ' is found, a new visible instance is started instead.
            ppt = Runtime.InteropServices.Marshal.GetActiveObject("PowerPoint.Application")
        Catch ex As Exception
            ppt = New Application()
            ppt.Visible = MsoTriState.msoTrue
        End Try

        ' Every open presentation moves, through its first window, not only the active one.
        For Each obj As Presentation In ppt.Presentations
            If obj.Slides.Count > 0 Then obj.Windows(1).View.GotoSlide(1)
        Next
    End Sub
    Public Sub Last_Slide()
        ' Initialize PowerPoint application and active presentation
        Dim ppt As Application = Globals.ThisAddIn.Application
        Try
            ppt = Runtime.InteropServices.Marshal.GetActiveObject("PowerPoint.Application")
        Catch ex As Exception
            ppt = New Application()
            ppt.Visible = MsoTriState.msoTrue
        End Try

        For Each obj As Presentation In ppt.Presentations
            If obj.Slides.Count > 0 Then obj.Windows(1).View.GotoSlide(obj.Slides.Count)
        Next
    End Sub
    Public Sub Next_Slide()
        Dim ppt As Application = Globals.ThisAddIn.Application
        Dim obj As Presentation
        Dim N As Integer

        Try
            ppt = Runtime.InteropServices.Marshal.GetActiveObject("PowerPoint.Application")
        Catch ex As Exception
            ppt = New Application()
            ppt.Visible = MsoTriState.msoTrue
        End Try

        For Each obj In ppt.Presentations
            If obj.Slides.Count > 0 Then
                N = obj.Windows(1).View.Slide.SlideIndex
                ' On the last slide nothing happens.
                If N < obj.Slides.Count Then obj.Windows(1).View.GotoSlide(N + 1)
            End If
        Next obj
    End Sub
    Public Sub Previous_Slide()
        Dim ppt As Application = Globals.ThisAddIn.Application
        Dim obj As Presentation
        Dim N As Integer

        Try
            ppt = Runtime.InteropServices.Marshal.GetActiveObject("PowerPoint.Application")
        Catch ex As Exception
            ppt = New Application()
            ppt.Visible = MsoTriState.msoTrue
        End Try

        For Each obj In ppt.Presentations
            If obj.Slides.Count > 0 Then
                N = obj.Windows(1).View.Slide.SlideIndex
                ' On the first slide the view stays on slide 1.
                If N = 1 Then
                    obj.Windows(1).View.GotoSlide(1)
                ElseIf N <= obj.Slides.Count Then  'We Have To Check If Current Slide Idex Is Less Than Number Of Slides Or Not
                    obj.Windows(1).View.GotoSlide(N - 1)
                End If
            End If
        Next obj
    End Sub
End Module
