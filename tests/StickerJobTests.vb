Imports System.IO
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

' InternalModule jobs: the tracker links and the stickers on the selected (or current) slides.
Public Class StickerJobTests
    Private Shared Function Texts(slide As PowerPoint.Slide) As String()
        ' Every shape is read through its TextFrame, so each shape on the slide needs one.
        Return slide.Shapes.Cast(Of PowerPoint.Shape)().Select(Function(s) s.TextFrame.TextRange.Text).ToArray()
    End Function

    <Fact>
    Public Sub Trackers_OpenTheirAddressThroughTheShell()
        ' A fake xdg-open first on PATH records what the shell is asked to open.
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim log = Path.Combine(dir, "opened")
        ' The script appends its first argument as one line to the log. The log path is
        ' single-quoted in case it contains spaces.
        File.WriteAllText(Path.Combine(dir, "xdg-open"), "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & log & "'" & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(dir, "xdg-open")).WaitForExit()
        Dim oldPath = Environment.GetEnvironmentVariable("PATH")
        ' Putting dir first on PATH means this script is found before the system one.
        Environment.SetEnvironmentVariable("PATH", dir & ":" & oldPath)
        InternalModule.SCGroupTracker()
        InternalModule.OctaTracker()
        InternalModule.SGPTTracker()
        InternalModule.NonsubTracker()
        ' PATH is restored right after the four calls. The wait below covers openers that finish
        ' later.
        Environment.SetEnvironmentVariable("PATH", oldPath)
        Dim waited = 0
        ' The loop polls every 100 ms for up to 100 rounds, about 10 seconds, until four lines are
        ' in the log.
        While (Not File.Exists(log) OrElse File.ReadAllLines(log).Length < 4) AndAlso waited < 100
            Threading.Thread.Sleep(100) : waited += 1
        End While
        Assert.Equal({"https://tracker.example/sites/ClientA/Tracker.xlsx", "https://tracker.example/sites/ClientB/Tracker.xlsx",
                      "https://tracker.example/sites/ClientC/Tracker.xlsx", "https://tracker.example/sites/NonSubscription/Non-Sub%20Tracker.xlsx"},
                     File.ReadAllLines(log).OrderBy(Function(l) l))
    End Sub

    <Fact>
    Public Sub NoteDoneAndVersionStickers_GoOnEachSelectedSlideOrTheCurrentOne()
        Dim slide = NewSlide(3)
        Dim pres = slide.Parent
        ' Only slides 1 and 2 are selected, so slide 3 gets nothing from the first three calls.
        pres.Slides.Range({1, 2}).Select()
        InternalModule.Wellelin_Stickers()
        InternalModule.Done_Stickers()
        InternalModule.Version_Stickers()
        ' The three stickers are expected in the order they were added.
        Assert.Equal({"@Wellelin:", "Done", "v2"}, Texts(pres.Slides(2)))
        Dim done = pres.Slides(2).Shapes(2)
        ' A left of -100 puts the done sticker off the slide's left edge. Its fill is yellow.
        Assert.Equal({-100.0F, 0F, RGB(255, 255, 0)}, {done.Left, done.Top, done.Fill.ForeColor.RGB})
        pres.Windows(1).View.GotoSlide(3)
        InternalModule.Version_Stickers()
        ' Slide 2 shows v2 while slide 3 shows v1, so the number is not the slide index.
        Assert.Equal({"v1"}, Texts(pres.Slides(3)))
    End Sub

    <Fact>
    Public Sub SlideNumberStickers_AskTheFirstNumber()
        Dim slide = NewSlide(2)
        Dim pres = slide.Parent
        pres.Slides.Range({1, 2}).Select()
        ' The answer 4 is the first number, and it counts up per selected slide: 4 on slide 1 and
        ' 5 on slide 2.
        Answering(AddressOf InternalModule.Slide_No_Stickers, "4")
        ' The same-number job puts 7 on every selected slide.
        Answering(AddressOf InternalModule.Same_Slide_No_Stickers, "7")
        Assert.Equal({"Slide 4", "Slide 7"}, Texts(pres.Slides(1)))
        Assert.Equal({"Slide 5", "Slide 7"}, Texts(pres.Slides(2)))
        ' The first sticker sits at left -100 and top 35, off the slide like the done sticker.
        Assert.Equal({-100.0F, 35.0F}, {pres.Slides(2).Shapes(1).Left, pres.Slides(2).Shapes(1).Top})
    End Sub

    <Fact>
    Public Sub AddSticker_ReplacesTheKindStickerRightOfEachSelectedSlide()
        Dim slide = NewSlide()
        Dim kinds = {"Simple", "Standard", "Complex", "No Changes"}
        Dim colours = {RGB(173, 216, 230), RGB(200, 200, 200), RGB(240, 128, 128), RGB(255, 255, 255)}
        For i = 0 To 3
            slide.Select()
            ' Removing the space turns No Changes into NoChanges, the form the call takes.
            InternalModule.AddSticker(kinds(i).Replace(" ", ""))
            ' One shape after every round shows that the earlier sticker was replaced, not added
            ' to.
            Assert.Equal({kinds(i)}, Texts(slide))
            Assert.Equal(colours(i), slide.Shapes("Sticker").Fill.ForeColor.RGB)
        Next
        ' A left of 990 puts the sticker to the right of the slide.
        Assert.Equal({990.0F, 10.0F}, {slide.Shapes(1).Left, slide.Shapes(1).Top})
    End Sub

    <Fact>
    Public Sub DeleteStickers_RemovesTheOffSlideStickersOfTheSelectedSlidesOrAll()
        Dim slide = NewSlide(2)
        Dim pres = slide.Parent
        pres.Slides.Range({1, 2}).Select()
        InternalModule.Wellelin_Stickers()
        InternalModule.Done_Stickers()
        InternalModule.AddSticker("complex")
        slide.Select()
        ' Only slide 1 is selected here, so slide 2 keeps all three of its shapes.
        InternalModule.Delete_Stickers()
        ' The text sticker added by Wellelin_Stickers survives, so only the other sticker kinds
        ' are removed.
        Assert.Equal({"@Wellelin:"}, Texts(pres.Slides(1)))
        Assert.Equal(3, pres.Slides(2).Shapes.Count)
        ' DeleteAll_Stickers ignores the selection and clears slide 2 in the same way.
        InternalModule.DeleteAll_Stickers()
        Assert.Equal({"@Wellelin:"}, Texts(pres.Slides(2)))
    End Sub
End Class
