Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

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

' Answers the dialogs (MsgBox, InputBox) that a job opens while it runs: types the reply, if any, and
' presses the default button. Returns what each dialog said.
Module Dialogs
    Function Answering(job As Action, ParamArray replies As String()) As List(Of String)
        Dim said As New List(Of String)
        Dim known As New HashSet(Of Windows.Forms.Form)(Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)())
        Dim done = False
        Dim watcher As New Threading.Thread(
            Sub()
                Dim n = 0
                While Not done
                    Threading.Thread.Sleep(50)
                    For Each f In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
                        If known.Contains(f) Then Continue For
                        known.Add(f)
                        Dim reply = If(n < replies.Length, replies(n), Nothing)
                        n += 1
                        f.BeginInvoke(Sub() Answer(f, reply, said))
                    Next
                End While
            End Sub)
        watcher.IsBackground = True
        watcher.Start()
        Try
            job()
        Finally
            done = True
            watcher.Join() ' so it cannot answer the next job's dialogs
        End Try
        Return said
    End Function

    Private Sub Answer(f As Windows.Forms.Form, reply As String, said As List(Of String))
        Dim all = Descendants(f).ToList()
        said.Add(String.Join(" ", {f.Text}.Concat(all.Select(Function(c) c.Text)).Concat(PrivateTexts(f))))
        Dim box = all.OfType(Of Windows.Forms.TextBox)().FirstOrDefault()
        If box IsNot Nothing AndAlso reply IsNot Nothing Then box.Text = reply
        If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close()
    End Sub

    Private Function Descendants(c As Windows.Forms.Control) As IEnumerable(Of Windows.Forms.Control)
        Return c.Controls.Cast(Of Windows.Forms.Control)().SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    ' A message box draws its text instead of holding it in a control.
    Private Function PrivateTexts(f As Windows.Forms.Form) As IEnumerable(Of String)
        Return f.GetType().GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f))).Where(Function(t) t IsNot Nothing)
    End Function
End Module
