' Other_Tools jobs: Decompose Table on a stand-in table, Send Bug through the SMTP stand-in, Template; the OCR image clean-up.
Public Class OtherToolsTests
    <Fact>
    Public Sub DecomposedTable_PutsOneShapePerCellAtItsBounds_AndRemovesTheTable()
        Dim slide = NewSlide()
        ' The table has 2 rows and 3 columns at left 50 and top 60, with size 300 by 80, so each
        ' cell is 100 by 40.
        Dim tbl = slide.Shapes.AddTable(2, 3, 50, 60, 300, 80)
        For r = 1 To 2
            For c = 1 To 3
                With tbl.Table.Cell(r, c).Shape
                    .TextFrame.TextRange.Text = "R" & r & "C" & c
                    ' Each cell gets its own fill, for example RGB(20, 30, 0) for cell (2, 3), so
                    ' a shape's colour shows which cell it came from.
                    .Fill.ForeColor.RGB = RGB(r * 10, c * 10, 0)
                End With
            Next
        Next
        ' Only one cell is bold, which checks that formatting is carried per cell.
        tbl.Table.Cell(2, 3).Shape.TextFrame.TextRange.Font.Bold = MsoTriState.msoTrue
        tbl.Select()

        Other_Tools.DecomposedTable()

        ' Six shapes means one per cell, with the table itself gone.
        Assert.Equal(6, slide.Shapes.Count)
        Assert.DoesNotContain(slide.Shapes.Cast(Of Shape)(), Function(s) s.HasTable = MsoTriState.msoTrue)
        For r = 1 To 2
            For c = 1 To 3
                ' Shapes are expected in row order. For example, r = 2 and c = 1 gives 3 * 1 + 1 =
                ' 4.
                Dim s = slide.Shapes(3 * (r - 1) + c)
                Assert.Equal("R" & r & "C" & c, s.TextFrame.TextRange.Text)
                ' For cell (2, 3) the expected bounds are left 50 + 200 = 250, top 60 + 40 = 100,
                ' and size 100 by 40. The values are rounded because shape coordinates are
                ' singles.
                Assert.Equal({50 + 100 * (c - 1), 60 + 40 * (r - 1), 100, 40}, {s.Left, s.Top, s.Width, s.Height}.Select(Function(v) CInt(Math.Round(v))))
                Assert.Equal(RGB(r * 10, c * 10, 0), s.Fill.ForeColor.RGB)
            Next
        Next
        ' Shape 6 comes from cell (2, 3), the only bold cell.
        Assert.Equal(MsoTriState.msoTrue, slide.Shapes(6).TextFrame.TextRange.Font.Bold)
    End Sub

    <Fact>
    Public Sub DecomposedTable_WithoutATable_TellsTheUser()
        Dim slide = NewSlide()
        Box(slide, 10, 10, 50, 50).Select()
        Dim said = Dialogs.Answering(Sub() Other_Tools.DecomposedTable())
        Assert.Contains("Please select a table first.", Assert.Single(said))
        ' The slide still holds just the box, so nothing was added or removed.
        Assert.Equal(1, slide.Shapes.Count)
    End Sub

    <Fact>
    Public Sub SendBug_MailsWhatTheUserTypesToSupport()
        ' The local server listens on the configured port, so SendBug must send there. server.Stop
        ' sits in Finally to free the port even when the test fails.
        Dim server As New SmtpServer(CInt(GlobalData.smtpPort))
        Try
            emailAddress = "user@test.local"
            groupClient = "Premium"
            ' The extra argument answers the input prompt. Two messages are expected: the prompt,
            ' then the confirmation in said(1).
            Dim said = Dialogs.Answering(Sub() Other_Tools.SendBug(), "The ribbon button does nothing")
            Assert.Equal(2, said.Count)
            Assert.Contains("Thank you, your bug report has been sent.", said(1))
            ' The captured message holds both the SMTP envelope and the body, so the recipient and
            ' the body lines can be checked in one string.
            Dim mail = Assert.Single(server.Messages)
            Assert.Contains("RCPT TO:<info@addin-support.example>", mail)
            Assert.Contains("The ribbon button does nothing", mail)
            Assert.Contains("E-mail: user@test.local", mail)
            Assert.Contains("Licence group: Premium", mail)
            Assert.Contains("Version: " & VersionNow, mail)
        Finally
            server.Stop()
        End Try
    End Sub

    ' Any licence group but CustomClient opens a new presentation from the embedded template.
    <Fact>
    Public Sub Template_OpensTheEmbeddedTemplate()
        Start()
        groupClient = "Premium"
        ' The count before the call lets the test prove that exactly one presentation was added.
        Dim before = Globals.ThisAddIn.Application.Presentations.Count

        Other_Tools.TemplateAsync()

        Dim presentations = Globals.ThisAddIn.Application.Presentations
        Assert.Equal(before + 1, presentations.Count)
        ' The new presentation is the last in the collection and must also be the active one.
        Dim opened = presentations(presentations.Count)
        Assert.Same(opened, Globals.ThisAddIn.Application.ActivePresentation)
        Using embedded = GetType(Asset_Group).Assembly.GetManifestResourceStream("SelroTro.Wellelin_New_Template.potx"), copy As New IO.MemoryStream()
            embedded.CopyTo(copy)
            ' The file that was opened must match the embedded template byte for byte.
            Assert.Equal(copy.ToArray(), IO.File.ReadAllBytes(opened.FullName))
        End Using
    End Sub

    ' Dark text on a light ground comes out as black on white, pixel for pixel.
    <Fact>
    Public Sub PreprocessForOcr_GivesBlackTextOnWhite()
        Using img As New Drawing.Bitmap(40, 40)
            Using g = Drawing.Graphics.FromImage(img)
                g.Clear(Drawing.Color.FromArgb(230, 230, 230))
                ' The dark square covers pixels 10 to 29 on a light grey ground with value 230.
                g.FillRectangle(Drawing.Brushes.DarkBlue, 10, 10, 20, 20)
            End Using
            Using result = OCRHelper.PreprocessForOcr(img)
                ' (5, 5) lies on the background, (20, 20) lies inside the square, and (34, 20)
                ' lies 5 pixels past the square's right edge.
                Assert.Equal(Drawing.Color.White.ToArgb(), result.GetPixel(5, 5).ToArgb())
                Assert.Equal(Drawing.Color.Black.ToArgb(), result.GetPixel(20, 20).ToArgb())
                Assert.Equal(Drawing.Color.White.ToArgb(), result.GetPixel(34, 20).ToArgb())
            End Using
        End Using
    End Sub
End Class
