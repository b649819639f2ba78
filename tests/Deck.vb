Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

' A fresh stand-in presentation for a test, opened in the running PowerPoint that the add-in sees.
Module Deck
    ' Starts the add-in against the running PowerPoint once, as the host does.
    Sub Start()
        If Globals.ThisAddIn Is Nothing Then Call New ThisAddIn().Start(New PowerPoint.Application())
    End Sub

    Function NewSlide(Optional slides As Integer = 1) As PowerPoint.Slide
        Start()
        Dim pres = Globals.ThisAddIn.Application.Presentations.Add()
        For i = 1 To slides
            pres.Slides.Add(i, PpSlideLayout.ppLayoutBlank)
        Next
        pres.Slides(1).Select()
        Return pres.Slides(1)
    End Function

    Function Box(slide As PowerPoint.Slide, left As Single, top As Single, width As Single, height As Single) As PowerPoint.Shape
        Return slide.Shapes.AddShape(MsoAutoShapeType.msoShapeRectangle, left, top, width, height)
    End Function
End Module
