' Arrange, Resize, SelectSimilar and DockAll jobs on the selected shapes of a stand-in slide.
Public Class LayoutJobTests
    <Fact>
    Public Sub ArrangeLeft_AlignsSelectedShapesOnTheLastSelected()
        Dim slide = NewSlide()
        Dim a = Box(slide, 100, 50, 80, 40), b = Box(slide, 300, 200, 60, 60)
        slide.Shapes.Range({a.Name, b.Name}).Select()
        Arrange.Arrange_Left()
        Assert.Equal(300.0F, a.Left)
        Assert.Equal(300.0F, b.Left)
        Assert.Equal(50.0F, a.Top)
    End Sub
End Class
