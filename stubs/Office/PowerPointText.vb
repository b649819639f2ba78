' Stand-in for the host program (PowerPoint and Office core): text frames, text ranges and colours, kept in memory.
' Text is a list of paragraphs (joined by vbCr), each with its own font and paragraph format.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core
Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

Namespace Microsoft.Office.Interop.PowerPoint

    <Serializable> Public Class ColorFormat
        <NonSerialized> Friend Links As List(Of ColorFormat)
        Private _RGB As Integer
        Private _Theme As MsoThemeColorIndex = MsoThemeColorIndex.msoNotThemeColor
        Public Property TintAndShade As Single
        Public Property Brightness As Single
        Friend Shared Function Over(items As IEnumerable(Of ColorFormat)) As ColorFormat
            Dim l = items.ToList()
            Return If(l.Count = 1, l(0), New ColorFormat With {.Links = l})
        End Function
        Public Property RGB As Integer
            Get
                If Links IsNot Nothing Then Return Links(0).RGB
                Return _RGB
            End Get
            Set(value As Integer)
                If Links IsNot Nothing Then
                    Links.ForEach(Sub(l) l.RGB = value)
                Else
                    _RGB = value
                    _Theme = MsoThemeColorIndex.msoNotThemeColor
                End If
            End Set
        End Property
        ' A theme colour also sets the RGB it stands for in the active presentation's theme.
        Public Property ObjectThemeColor As MsoThemeColorIndex
            Get
                If Links IsNot Nothing Then Return Links(0).ObjectThemeColor
                Return _Theme
            End Get
            Set(value As MsoThemeColorIndex)
                If Links IsNot Nothing Then
                    Links.ForEach(Sub(l) l.ObjectThemeColor = value)
                Else
                    Dim i = CInt(value)
                    If i >= 13 Then i = {1, 2, 3, 4}(i - 13)
                    If Theme IsNot Nothing AndAlso i >= 1 AndAlso i <= 12 Then _RGB = Theme.Colors(CType(i, MsoThemeColorSchemeIndex)).RGB
                    _Theme = value
                End If
            End Set
        End Property
        Public ReadOnly Property Type As MsoColorType
            Get
                Return If(ObjectThemeColor = MsoThemeColorIndex.msoNotThemeColor, MsoColorType.msoColorTypeRGB, MsoColorType.msoColorTypeScheme)
            End Get
        End Property
    End Class

    Partial Public Class FillFormat
        Friend Shared Function Around(c As ColorFormat) As FillFormat
            Return New FillFormat With {._ForeColor = c}
        End Function
        Public Sub Solid()
            Type = MsoFillType.msoFillSolid
            Visible = MsoTriState.msoTrue
        End Sub
        Public Sub Background()
            Type = MsoFillType.msoFillBackground
        End Sub
        ''' <summary>
        ''' The Variant argument is ignored and no gradient colours are set here, whereas PowerPoint
        ''' applies the chosen variant and reports it through GradientVariant.
        ''' </summary>
        Public Sub TwoColorGradient(Style As MsoGradientStyle, [Variant] As Integer)
            Type = MsoFillType.msoFillGradient
            GradientStyle = Style
            Visible = MsoTriState.msoTrue
        End Sub
        ''' <summary>
        ''' Degree is dropped, so the gradient's shade is not kept, whereas PowerPoint stores it and
        ''' reports it through GradientDegree.
        ''' </summary>
        Public Sub OneColorGradient(Style As MsoGradientStyle, [Variant] As Integer, Degree As Single)
            TwoColorGradient(Style, [Variant])
        End Sub
        ''' <summary>
        ''' Only the path is stored here and the file is never opened or checked, whereas PowerPoint
        ''' loads the picture into the fill and raises an error when the file cannot be read.
        ''' </summary>
        Public Sub UserPicture(PictureFile As String)
            Type = MsoFillType.msoFillPicture
            Me.PictureFile = PictureFile
            Visible = MsoTriState.msoTrue
        End Sub
    End Class

    <Serializable> Public Class Para
        Friend Text As String = ""
        Friend Font As New Font()
        Friend Format As New ParagraphFormat()
        Friend Function Copy(t As String) As Para
            Dim p = PlainFile.Clone(Me)
            p.Text = t
            Return p
        End Function
    End Class

    <Serializable> Public Class TextFrame
        Friend Paras As New List(Of Para) From {New Para()}
        Public Property MarginLeft As Single = 7.2
        Public Property MarginRight As Single = 7.2
        Public Property MarginTop As Single = 3.6
        Public Property MarginBottom As Single = 3.6
        Public Property WordWrap As MsoTriState = MsoTriState.msoTrue
        Public Property AutoSize As PpAutoSize = PpAutoSize.ppAutoSizeNone
        Public Property VerticalAnchor As MsoVerticalAnchor = MsoVerticalAnchor.msoAnchorTop
        Public Property Orientation As MsoTextOrientation = MsoTextOrientation.msoTextOrientationHorizontal
        <NonSerialized> Friend Owner As Shape

        Friend ReadOnly Property FullText As String
            Get
                Return String.Join(vbCr, Paras.Select(Function(p) p.Text))
            End Get
        End Property
        ' Start (1-based) of each paragraph in the full text.
        Friend Function ParaStarts() As List(Of Integer)
            Dim l As New List(Of Integer), at = 1
            For Each p In Paras
                l.Add(at)
                at += p.Text.Length + 1
            Next
            Return l
        End Function
        Friend Function ParasIn(start As Integer, length As Integer) As List(Of Integer)
            Dim st = ParaStarts(), r As New List(Of Integer)
            For i = 0 To Paras.Count - 1
                Dim e = st(i) + Paras(i).Text.Length
                If length = 0 Then
                    If start >= st(i) AndAlso start <= e Then r.Add(i)
                ElseIf (start = 1 AndAlso length >= FullText.Length) OrElse (st(i) <= start + length - 1 AndAlso e >= start) Then
                    r.Add(i)
                End If
            Next
            If r.Count = 0 Then r.Add(Paras.Count - 1)
            Return r
        End Function
        ' Replaces the text from start for length; new paragraphs take the format of the one they start in.
        Friend Sub Splice(start As Integer, length As Integer, value As String)
            Dim full = FullText
            start = Math.Min(Math.Max(start, 1), full.Length + 1)
            length = Math.Min(length, full.Length - start + 1)
            Dim basis = ParasIn(start, 0)(0)
            Dim olds = Paras.ToList()
            value = value.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            Dim nt = full.Substring(0, start - 1) & value & full.Substring(start - 1 + length)
            Dim parts = nt.Split(ChrW(13))
            Paras = New List(Of Para)
            Dim firstNew = full.Substring(0, start - 1).Count(Function(c) c = ChrW(13))
            Dim addedBreaks = value.Count(Function(c) c = ChrW(13))
            Dim removedBreaks = full.Substring(start - 1, length).Count(Function(c) c = ChrW(13))
            For i = 0 To parts.Length - 1
                Dim src As Para
                If i <= firstNew Then
                    src = olds(Math.Min(i, olds.Count - 1))
                ElseIf i <= firstNew + addedBreaks Then
                    src = olds(basis)
                Else
                    src = olds(Math.Min(i - addedBreaks + removedBreaks, olds.Count - 1))
                End If
                Paras.Add(src.Copy(parts(i)))
            Next
        End Sub
        Public ReadOnly Property HasText As MsoTriState
            Get
                Return If(FullText.Length > 0, MsoTriState.msoTrue, MsoTriState.msoFalse)
            End Get
        End Property
        Public ReadOnly Property TextRange As TextRange
            Get
                Return New TextRange(Me, 1, FullText.Length, "")
            End Get
        End Property
        Public ReadOnly Property Parent As Shape
            Get
                Return Owner
            End Get
        End Property
        Public Sub DeleteText()
            TextRange.Text = ""
        End Sub
    End Class

    Public Class TextRange
        Implements IEnumerable
        Friend ReadOnly Frame As TextFrame
        Friend ReadOnly St, Len As Integer
        Friend ReadOnly Unit As String
        Friend Sub New(f As TextFrame, start As Integer, length As Integer, unit As String)
            Frame = f
            St = start
            Len = Math.Max(0, length)
            Me.Unit = unit
        End Sub
        Private ReadOnly Property ParaIdx As List(Of Integer)
            Get
                Return Frame.ParasIn(St, Len)
            End Get
        End Property
        Public Property Text As String
            Get
                Dim full = Frame.FullText
                If St > full.Length Then Return ""
                Return full.Substring(St - 1, Math.Min(Len, full.Length - St + 1))
            End Get
            Set(value As String)
                Frame.Splice(St, Len, value)
            End Set
        End Property
        Public ReadOnly Property Start As Integer
            Get
                Return St
            End Get
        End Property
        Public ReadOnly Property Length As Integer
            Get
                Return Len
            End Get
        End Property
        ''' <summary>
        ''' Fonts exist only per paragraph here, so setting a property through the font of a few
        ''' characters or words changes every paragraph those characters touch. PowerPoint formats
        ''' exactly the characters in the range.
        ''' </summary>
        Public ReadOnly Property Font As Font
            Get
                Return Font.Over(ParaIdx.Select(Function(i) Frame.Paras(i).Font))
            End Get
        End Property
        Public ReadOnly Property ParagraphFormat As ParagraphFormat
            Get
                Return ParagraphFormat.Over(ParaIdx.Select(Function(i) Frame.Paras(i).Format))
            End Get
        End Property
        Public Property IndentLevel As Integer
            Get
                Return ParagraphFormat.IndentLevel
            End Get
            Set(value As Integer)
                ParagraphFormat.IndentLevel = value
            End Set
        End Property
        ''' <summary>
        ''' The language is stored on this range object alone and is not kept with the text. A range
        ''' read again later always starts at English (US), whereas PowerPoint keeps the language on
        ''' the characters themselves.
        ''' </summary>
        Public Property LanguageID As MsoLanguageID = MsoLanguageID.msoLanguageIDEnglishUS
        Public ReadOnly Property Parent As Object
            Get
                Return Frame
            End Get
        End Property

        ' Pieces of this range: paragraphs, runs (one a paragraph), lines (one a paragraph), words, characters.
        Friend Function Pieces(unit As String) As List(Of TextRange)
            Dim r As New List(Of TextRange)
            If unit = "char" Then
                For i = 0 To Len - 1
                    r.Add(New TextRange(Frame, St + i, 1, "char"))
                Next
                Return r
            End If
            Dim starts = Frame.ParaStarts()
            For Each i In ParaIdx
                Dim pl = Frame.Paras(i).Text.Length + If(unit = "para" AndAlso i < Frame.Paras.Count - 1, 1, 0)
                If unit = "word" Then
                    For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(Frame.Paras(i).Text, "\S+\s*")
                        r.Add(New TextRange(Frame, starts(i) + m.Index, m.Length, "word"))
                    Next
                Else
                    r.Add(New TextRange(Frame, starts(i), pl, unit))
                End If
            Next
            Return r
        End Function
        Private Function Part(unit As String, start As Integer, length As Integer) As TextRange
            Dim p = Pieces(unit)
            If start = -1 Then
                If p.Count = 0 Then Return New TextRange(Frame, St, 0, unit)
                Return New TextRange(Frame, p(0).St, p.Last().St + p.Last().Len - p(0).St, unit)
            End If
            If start > p.Count Then Return New TextRange(Frame, St + Len, 0, unit)
            If length < 1 Then length = 1
            Dim last = p(Math.Min(start + length - 1, p.Count) - 1)
            Return New TextRange(Frame, p(start - 1).St, last.St + last.Len - p(start - 1).St, unit)
        End Function
        Public Function Paragraphs(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange
            Return Part("para", Start, Length)
        End Function
        Public Function Runs(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange
            Return Part("run", Start, Length)
        End Function
        Public Function Lines(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange
            Return Part("line", Start, Length)
        End Function
        Public Function Words(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange
            Return Part("word", Start, Length)
        End Function
        Public Function Characters(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange
            Return Part("char", Start, Length)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return If(Unit = "", 1, Pieces(Unit).Count)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As TextRange
            Get
                Return Pieces(If(Unit = "", "para", Unit))(index - 1)
            End Get
        End Property

        Public Function Find(FindWhat As String, Optional After As Integer = 0, Optional MatchCase As MsoTriState = MsoTriState.msoFalse, Optional WholeWords As MsoTriState = MsoTriState.msoFalse) As TextRange
            Dim t = Text
            Dim cmp = If(MatchCase = MsoTriState.msoTrue, StringComparison.Ordinal, StringComparison.OrdinalIgnoreCase)
            Dim i = t.IndexOf(FindWhat, Math.Min(After, t.Length), cmp)
            While i >= 0 AndAlso WholeWords = MsoTriState.msoTrue AndAlso ((i > 0 AndAlso Char.IsLetterOrDigit(t(i - 1))) OrElse (i + FindWhat.Length < t.Length AndAlso Char.IsLetterOrDigit(t(i + FindWhat.Length))))
                i = t.IndexOf(FindWhat, i + 1, cmp)
            End While
            If i < 0 OrElse FindWhat = "" Then Return Nothing
            Return New TextRange(Frame, St + i, FindWhat.Length, "char")
        End Function
        Public Function Replace(FindWhat As String, ReplaceWhat As String, Optional After As Integer = 0, Optional MatchCase As MsoTriState = MsoTriState.msoFalse, Optional WholeWords As MsoTriState = MsoTriState.msoFalse) As TextRange
            Dim f = Find(FindWhat, After, MatchCase, WholeWords)
            If f Is Nothing Then Return Nothing
            f.Text = ReplaceWhat
            Return New TextRange(Frame, f.St, ReplaceWhat.Length, "char")
        End Function
        Public Function InsertAfter(Optional NewText As String = "") As TextRange
            Frame.Splice(St + Len, 0, NewText)
            Return New TextRange(Frame, St + Len, NewText.Length, "char")
        End Function
        Public Function InsertBefore(Optional NewText As String = "") As TextRange
            Frame.Splice(St, 0, NewText)
            Return New TextRange(Frame, St, NewText.Length, "char")
        End Function
        Public Sub Delete()
            Text = ""
        End Sub
        Public Function TrimText() As TextRange
            Dim t = Text, lead = t.Length - t.TrimStart().Length
            Return New TextRange(Frame, St + lead, t.Trim().Length, "char")
        End Function
        ''' <summary>
        ''' Sentence case here treats the whole range as one sentence: it capitalizes only the first
        ''' character and lowers the rest, whereas PowerPoint capitalizes the start of each
        ''' sentence. Any other value, such as ppCaseToggle, leaves the text unchanged here, whereas
        ''' PowerPoint toggles the case of each letter.
        ''' </summary>
        Public Sub ChangeCase(Type As PpChangeCase)
            Select Case Type
                Case PpChangeCase.ppCaseUpper : Text = Text.ToUpper()
                Case PpChangeCase.ppCaseLower : Text = Text.ToLower()
                Case PpChangeCase.ppCaseTitle : Text = StrConv(Text, VbStrConv.ProperCase)
                Case PpChangeCase.ppCaseSentence : Text = If(Text.Length > 0, Text.Substring(0, 1).ToUpper() & Text.Substring(1).ToLower(), "")
            End Select
        End Sub
        Public Sub [Select]()
            Frame.Owner.Pres.Window.Sel.SelectText(Me)
        End Sub
        ''' <summary>
        ''' Nothing is put on the system clipboard here; ClipShapes is only set to Nothing, whereas
        ''' PowerPoint copies the range's text.
        ''' </summary>
        Public Sub Copy()
            ClipShapes = Nothing
        End Sub
        ' Bounds laid out line by line, a line per paragraph at 1.2 times its font size.
        Public ReadOnly Property BoundLeft As Single
            Get
                ' Every range starts at the inner left edge of its shape here, whatever its
                ' alignment, indent or place within a line, unlike PowerPoint, which measures
                ' where the text is actually drawn.
                Return Frame.Owner.Left + Frame.MarginLeft
            End Get
        End Property
        Public ReadOnly Property BoundTop As Single
            Get
                Dim first = ParaIdx(0)
                Return Frame.Owner.Top + Frame.MarginTop + Frame.Paras.Take(first).Sum(Function(p) p.Font.Size * 1.2F)
            End Get
        End Property
        ''' <summary>
        ''' Even a single character reports the full inner width of the frame here, rather than the
        ''' width its laid-out text takes in PowerPoint.
        ''' </summary>
        Public ReadOnly Property BoundWidth As Single
            Get
                Return Math.Max(0, Frame.Owner.Width - Frame.MarginLeft - Frame.MarginRight)
            End Get
        End Property
        Public ReadOnly Property BoundHeight As Single
            Get
                Return ParaIdx.Sum(Function(i) Frame.Paras(i).Font.Size * 1.2F)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Pieces(If(Unit = "", "para", Unit)).GetEnumerator()
        End Function
    End Class

End Namespace

Namespace Microsoft.Office.Core
    ' The Office 2007+ text object model, over the same paragraphs as PowerPoint's TextRange.
    Public Class TextFrame2
        Friend ReadOnly F As PowerPoint.TextFrame
        Friend Sub New(f As PowerPoint.TextFrame)
            Me.F = f
        End Sub
        Public ReadOnly Property HasText As MsoTriState
            Get
                Return F.HasText
            End Get
        End Property
        Public ReadOnly Property TextRange As TextRange2
            Get
                Return New TextRange2(F.TextRange)
            End Get
        End Property
        Public Property AutoSize As MsoAutoSize
            Get
                Return CType(F.AutoSize, MsoAutoSize)
            End Get
            Set(value As MsoAutoSize)
                ' Values above 1 are cut to 1, so msoAutoSizeTextToFitShape (2) becomes
                ' shape-to-fit-text and the text never shrinks, unlike TextFrame2 in Office, which
                ' keeps the shape size and shrinks the text.
                F.AutoSize = CType(Math.Min(CInt(value), 1), PowerPoint.PpAutoSize)
            End Set
        End Property
        Public Property WordWrap As MsoTriState
            Get
                Return F.WordWrap
            End Get
            Set(value As MsoTriState)
                F.WordWrap = value
            End Set
        End Property
        Public Property VerticalAnchor As MsoVerticalAnchor
            Get
                Return F.VerticalAnchor
            End Get
            Set(value As MsoVerticalAnchor)
                F.VerticalAnchor = value
            End Set
        End Property
        Public Property MarginLeft As Single
            Get
                Return F.MarginLeft
            End Get
            Set(value As Single)
                F.MarginLeft = value
            End Set
        End Property
        Public Property MarginRight As Single
            Get
                Return F.MarginRight
            End Get
            Set(value As Single)
                F.MarginRight = value
            End Set
        End Property
        Public Property MarginTop As Single
            Get
                Return F.MarginTop
            End Get
            Set(value As Single)
                F.MarginTop = value
            End Set
        End Property
        Public Property MarginBottom As Single
            Get
                Return F.MarginBottom
            End Get
            Set(value As Single)
                F.MarginBottom = value
            End Set
        End Property
    End Class

    Public Class TextRange2
        Implements IEnumerable
        Friend ReadOnly R As PowerPoint.TextRange
        Friend Sub New(r As PowerPoint.TextRange)
            Me.R = r
        End Sub
        Public Property Text As String
            Get
                Return R.Text
            End Get
            Set(value As String)
                R.Text = value
            End Set
        End Property
        Public ReadOnly Property Start As Integer
            Get
                Return R.Start
            End Get
        End Property
        Public ReadOnly Property Length As Integer
            Get
                Return R.Length
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return R.Count
            End Get
        End Property
        Public Property LanguageID As MsoLanguageID
            Get
                Return R.LanguageID
            End Get
            Set(value As MsoLanguageID)
                R.LanguageID = value
            End Set
        End Property
        Public ReadOnly Property Font As Font2
            Get
                Return New Font2(R.Font)
            End Get
        End Property
        Public ReadOnly Property ParagraphFormat As ParagraphFormat2
            Get
                Return New ParagraphFormat2(R.ParagraphFormat)
            End Get
        End Property
        Public Function Paragraphs(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange2
            Return New TextRange2(R.Paragraphs(Start, Length))
        End Function
        Public Function Runs(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange2
            Return New TextRange2(R.Runs(Start, Length))
        End Function
        Public Function Lines(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange2
            Return New TextRange2(R.Lines(Start, Length))
        End Function
        Public Function Words(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange2
            Return New TextRange2(R.Words(Start, Length))
        End Function
        Public Function Characters(Optional Start As Integer = -1, Optional Length As Integer = 1) As TextRange2
            Return New TextRange2(R.Characters(Start, Length))
        End Function
        Default Public ReadOnly Property Item(index As Integer) As TextRange2
            Get
                Return New TextRange2(R.Item(index))
            End Get
        End Property
        Public Function Replace(FindWhat As String, ReplaceWhat As String, Optional After As Integer = 0, Optional MatchCase As MsoTriState = MsoTriState.msoFalse, Optional WholeWords As MsoTriState = MsoTriState.msoFalse) As TextRange2
            Dim x = R.Replace(FindWhat, ReplaceWhat, After, MatchCase, WholeWords)
            Return If(x Is Nothing, Nothing, New TextRange2(x))
        End Function
        Public Function Find(FindWhat As String, Optional After As Integer = 0, Optional MatchCase As MsoTriState = MsoTriState.msoFalse, Optional WholeWords As MsoTriState = MsoTriState.msoFalse) As TextRange2
            Dim x = R.Find(FindWhat, After, MatchCase, WholeWords)
            Return If(x Is Nothing, Nothing, New TextRange2(x))
        End Function
        Public Function InsertAfter(Optional NewText As String = "") As TextRange2
            Return New TextRange2(R.InsertAfter(NewText))
        End Function
        Public Sub Delete()
            R.Delete()
        End Sub
        Public Sub [Select]()
            R.Select()
        End Sub
        Public ReadOnly Property BoundLeft As Single
            Get
                Return R.BoundLeft
            End Get
        End Property
        Public ReadOnly Property BoundTop As Single
            Get
                Return R.BoundTop
            End Get
        End Property
        Public ReadOnly Property BoundWidth As Single
            Get
                Return R.BoundWidth
            End Get
        End Property
        Public ReadOnly Property BoundHeight As Single
            Get
                Return R.BoundHeight
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return R.Pieces(If(R.Unit = "", "para", R.Unit)).Select(Function(x) New TextRange2(x)).GetEnumerator()
        End Function
    End Class

    Public Class Font2
        Private ReadOnly F As PowerPoint.Font
        Friend Sub New(f As PowerPoint.Font)
            Me.F = f
        End Sub
        Public Property Name As String
            Get
                Return F.Name
            End Get
            Set(value As String)
                F.Name = value
            End Set
        End Property
        Public Property Size As Single
            Get
                Return F.Size
            End Get
            Set(value As Single)
                F.Size = value
            End Set
        End Property
        Public Property Bold As MsoTriState
            Get
                Return F.Bold
            End Get
            Set(value As MsoTriState)
                F.Bold = value
            End Set
        End Property
        Public Property Italic As MsoTriState
            Get
                Return F.Italic
            End Get
            Set(value As MsoTriState)
                F.Italic = value
            End Set
        End Property
        Public ReadOnly Property Fill As PowerPoint.FillFormat
            Get
                ' Each read builds a new FillFormat that shares only the font's ColorFormat. A
                ' fill type, visibility or gradient set on it is therefore lost by the next read,
                ' whereas in Office the text fill keeps them.
                Return PowerPoint.FillFormat.Around(F.Color)
            End Get
        End Property
    End Class

    Public Class ParagraphFormat2
        Private ReadOnly P As PowerPoint.ParagraphFormat
        Friend Sub New(p As PowerPoint.ParagraphFormat)
            Me.P = p
        End Sub
        Public Property Alignment As MsoParagraphAlignment
            Get
                Return CType(P.Alignment, MsoParagraphAlignment)
            End Get
            Set(value As MsoParagraphAlignment)
                P.Alignment = CType(value, PowerPoint.PpParagraphAlignment)
            End Set
        End Property
        Public Property IndentLevel As Integer
            Get
                Return P.IndentLevel
            End Get
            Set(value As Integer)
                P.IndentLevel = value
            End Set
        End Property
        Public Property FirstLineIndent As Single
            Get
                Return P.FirstLineIndent
            End Get
            Set(value As Single)
                P.FirstLineIndent = value
            End Set
        End Property
        Public Property LeftIndent As Single
            Get
                Return P.LeftIndent
            End Get
            Set(value As Single)
                P.LeftIndent = value
            End Set
        End Property
        Public Property SpaceBefore As Single
            Get
                Return P.SpaceBefore
            End Get
            Set(value As Single)
                P.SpaceBefore = value
            End Set
        End Property
        Public Property SpaceAfter As Single
            Get
                Return P.SpaceAfter
            End Get
            Set(value As Single)
                P.SpaceAfter = value
            End Set
        End Property
        Public Property SpaceWithin As Single
            Get
                Return P.SpaceWithin
            End Get
            Set(value As Single)
                P.SpaceWithin = value
            End Set
        End Property
        Public ReadOnly Property Bullet As BulletFormat2
            Get
                Return New BulletFormat2(P.Bullet)
            End Get
        End Property
    End Class

    Partial Public Class BulletFormat2
        Private ReadOnly B As PowerPoint.BulletFormat
        Friend Sub New(b As PowerPoint.BulletFormat)
            Me.B = b
        End Sub
        Public Property Visible As MsoTriState
            Get
                Return B.Visible
            End Get
            Set(value As MsoTriState)
                B.Visible = value
            End Set
        End Property
        Public Property Type As MsoBulletType
            Get
                Return CType(B.Type, MsoBulletType)
            End Get
            Set(value As MsoBulletType)
                B.Type = CType(value, PowerPoint.PpBulletType)
            End Set
        End Property
        Public Property Character As Integer
            Get
                Return B.Character
            End Get
            Set(value As Integer)
                B.Character = value
            End Set
        End Property
        Public Property RelativeSize As Single
            Get
                Return B.RelativeSize
            End Get
            Set(value As Single)
                B.RelativeSize = value
            End Set
        End Property
    End Class
End Namespace
