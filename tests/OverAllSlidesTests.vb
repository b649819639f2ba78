Imports System.IO
Imports MySql.Data.MySqlClient
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Excel = Microsoft.Office.Interop.Excel

' The OverAllSlides form (WinForms, under Xvfb): its totals of the difficulty stickers and "Transfer to Tracker".
Public Class OverAllSlidesTests
    <Fact>
    Public Sub Load_CountsTheStickersOfEverySlide()
        ' NewSlide(3) gives a three-slide deck, and Parent is its presentation.
        Dim slide = NewSlide(3)
        Dim pres = slide.Parent
        pres.Slides.Range({1, 3}).Select()
        InternalModule.AddSticker("standard")
        pres.Slides(2).Select()
        InternalModule.AddSticker("nochanges")
        ' The text box saying Complex sits on slide 2 next to its no-changes sticker. The expected
        ' totals count slide 2 both as complex and as no work, so the form reads box text as well
        ' as stickers.
        Box(pres.Slides(2), 10, 10, 80, 40).TextFrame.TextRange.Text = "Complex"
        Using form As New OverAllSlides()
            ' Show raises Load, which is where the totals are filled in.
            form.Show()
            Assert.Equal({"0", "2", "1", "1", "3"}, {form.txtSimple.Text, form.txtStandard.Text, form.txtComplex.Text, form.txtNoWork.Text, form.txtTotalSlides.Text})
            ' Slide lists are expected in slide order, separated by a comma and a space.
            Assert.Equal({"1, 3", "2"}, {form.txtStandardSlides.Text, form.txtComplexSlides.Text})
        End Using
    End Sub

    <Fact>
    Public Sub TransferToTracker_FillsTheTrackerWorkbookWithTheJobsSlides()
        ' The installer puts the shipped workbook in the add-in's resources folder.
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Wellelin Inc", "WellelinSetup", "Resources")
        Directory.CreateDirectory(folder)
        ' The True argument overwrites any copy left by an earlier run.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Resources", "Format Tracker.xlsx"), Path.Combine(folder, "Format Tracker.xlsx"), True)
        Dim job = "TEST-" & Guid.NewGuid().ToString("N")
        ' One statement inserts both rows with the same @j. Slide 2 is inserted first, yet the
        ' assertion expects slide 1 in row 7, so the output does not follow insertion order.
        Sql("INSERT INTO WV_INTERNAL_SlideDesc (JobID, Ex_Slides, Ex_Type) VALUES (@j, '2', 'Complex'), (@j, '1', 'Simple')", job)
        Try
            NewSlide()
            Using form As New OverAllSlides()
                form.Show()
                ' The job ID must be in the box before the click, because the transfer looks up
                ' these rows.
                form.txtJobID.Text = job
                Answering(AddressOf form.btnTransfer.PerformClick)
            End Using
            Dim sheet = New Excel.Application().Workbooks.Last().Worksheets(1)
            ' C3 holds the job ID, and rows 7 and 8 hold the slide number in column B and the type
            ' in column C.
            Assert.Equal({job, "1", "Simple", "2", "Complex"}, {sheet.Cells(3, 3).Value, sheet.Cells(7, 2).Value, sheet.Cells(7, 3).Value, sheet.Cells(8, 2).Value, sheet.Cells(8, 3).Value})
        Finally
            Sql("DELETE FROM WV_INTERNAL_SlideDesc WHERE JobID = @j", job)
        End Try
    End Sub

    Private Shared Sub Sql(text As String, job As String)
        Using connection As New MySqlConnection(GlobalData.connectionString), command As New MySqlCommand(text, connection)
            connection.Open()
            command.Parameters.AddWithValue("@j", job)
            command.ExecuteNonQuery()
        End Using
    End Sub
End Class
