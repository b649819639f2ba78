' Stand-in for the host program (PowerPoint): one running application kept in memory, written from what the add-in calls.
' Collections are 1-based and give the same object for the same shape each time.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    ' The one running PowerPoint: every Application object shares it.
    Friend Module Running
        Friend ReadOnly AllPresentations As New Presentations()
        Friend Active As Presentation
        Friend ClipShapes As String
        Friend SelectionChanged As EApplication_WindowSelectionChangeEventHandler
        Friend ClipSlides As String
        Friend ReadOnly Property Theme As ThemeColorScheme
            Get
                Return If(Active Is Nothing, Nothing, Active.SlideMaster.Theme.ThemeColorScheme)
            End Get
        End Property
    End Module

    Public Delegate Sub EApplication_WindowSelectionChangeEventHandler(Sel As Selection)
    Public Delegate Sub EApplication_SlideShowNextSlideEventHandler(Wn As SlideShowWindow)

    <ComVisible(True), ProgId("PowerPoint.Application")>
    Public Class Application
        ' Raised by the running application whenever a window's selection changes.
        Public Custom Event WindowSelectionChange As EApplication_WindowSelectionChangeEventHandler
            AddHandler(value As EApplication_WindowSelectionChangeEventHandler)
                SelectionChanged = CType([Delegate].Combine(SelectionChanged, value), EApplication_WindowSelectionChangeEventHandler)
            End AddHandler
            RemoveHandler(value As EApplication_WindowSelectionChangeEventHandler)
                SelectionChanged = CType([Delegate].Remove(SelectionChanged, value), EApplication_WindowSelectionChangeEventHandler)
            End RemoveHandler
            RaiseEvent(Sel As Selection)
                If SelectionChanged IsNot Nothing Then SelectionChanged(Sel)
            End RaiseEvent
        End Event
        ' No slide show runs in this stand-in.
        Public Event SlideShowNextSlide As EApplication_SlideShowNextSlideEventHandler
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
        Public Property WindowState As Integer
        Public ReadOnly Property Name As String = "Microsoft PowerPoint"
        ''' <summary>
        ''' A fixed string, where PowerPoint reports the version actually installed.
        ''' </summary>
        Public ReadOnly Property Version As String = "16.0"
        Public ReadOnly Property Presentations As Presentations
            Get
                Return AllPresentations
            End Get
        End Property
        Public ReadOnly Property ActivePresentation As Presentation
            Get
                If Active Is Nothing Then Throw New COMException("No presentation is open.")
                Return Active
            End Get
        End Property
        Public ReadOnly Property ActiveWindow As DocumentWindow
            Get
                Return ActivePresentation.Window
            End Get
        End Property
        Public ReadOnly Property Windows As DocumentWindows
            Get
                Return New DocumentWindows(AllPresentations.Items.Select(Function(p) p.Window))
            End Get
        End Property
        Public ReadOnly Property SlideShowWindows As New SlideShowWindows()
        Public Sub Activate()
        End Sub
        ''' <summary>
        ''' Does nothing: presentations stay open and in memory, where Quit closes PowerPoint.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Presentations
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Presentation)
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Presentation
            Get
                ' A name or index with no match throws a .NET exception from First or the list,
                ' not the COMException PowerPoint raises.
                If TypeOf index Is String Then Return Items.First(Function(p) p.Name = CStr(index) OrElse p.FullName = CStr(index))
                Return Items(CInt(index) - 1)
            End Get
        End Property
        ''' <summary>
        ''' WithWindow is ignored: Attach gives every presentation a window even with msoFalse,
        ''' which in PowerPoint makes it windowless.
        ''' </summary>
        Public Function Add(Optional WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Dim p As New Presentation()
            p.PresName = "Presentation" & (Items.Count + 1)
            p.Attach()
            Items.Add(p)
            Active = p
            Return p
        End Function
        ''' <summary>
        ''' ReadOnly, Untitled and WithWindow are ignored, so every file opens editable, under its
        ''' own name and with a window.
        ''' </summary>
        Public Function Open(FileName As String, Optional [ReadOnly] As MsoTriState = MsoTriState.msoFalse, Optional Untitled As MsoTriState = MsoTriState.msoFalse, Optional WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Dim p = Presentation.Load(FileName)
            p.Attach()
            Items.Add(p)
            Active = p
            Return p
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToList().GetEnumerator()
        End Function
    End Class

    <Serializable> Public Class PageSetup
        Public Property SlideWidth As Single = 960
        Public Property SlideHeight As Single = 540
    End Class

    <Serializable> Public Class Presentation
        Friend PresName As String
        Friend PresFullName As String = ""
        Friend SlideList As New List(Of Slide)
        Friend MasterData As New Master()
        Friend NextSlideId As Integer = 256
        Friend NextShapeId As Integer = 2
        Public ReadOnly Property Tags As New Tags()
        Public ReadOnly Property PageSetup As New PageSetup()
        <NonSerialized> Friend Window As DocumentWindow
        ''' <summary>
        ''' Nothing here sets Saved to msoFalse, so it stays msoTrue after edits, whereas PowerPoint
        ''' clears it when the presentation changes.
        ''' </summary>
        Public Property Saved As MsoTriState = MsoTriState.msoTrue

        Public ReadOnly Property Application As Application
            Get
                Return New Application()
            End Get
        End Property
        Public ReadOnly Property Parent As Application
            Get
                Return Application
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return PresName
            End Get
        End Property
        Public ReadOnly Property FullName As String
            Get
                Return If(PresFullName = "", PresName, PresFullName)
            End Get
        End Property
        Public ReadOnly Property Path As String
            Get
                Return If(PresFullName = "", "", IO.Path.GetDirectoryName(PresFullName))
            End Get
        End Property
        Public ReadOnly Property Slides As Slides
            Get
                Return New Slides(Me)
            End Get
        End Property
        Public ReadOnly Property SlideMaster As Master
            Get
                Return MasterData
            End Get
        End Property
        Public ReadOnly Property Designs As Designs
            Get
                Return New Designs(MasterData.Design)
            End Get
        End Property
        Public ReadOnly Property Windows As DocumentWindows
            Get
                ' Always the one window made by Attach; in PowerPoint, NewWindow can give a
                ' presentation more.
                Return New DocumentWindows({Window})
            End Get
        End Property

        ' Sets the back links after a presentation is made or read from a file.
        Friend Sub Attach()
            Window = New DocumentWindow(Me)
            MasterData.Attach(Me)
            For Each s In SlideList
                s.Attach(Me)
            Next
        End Sub
        Friend Function NewShapeId() As Integer
            NextShapeId += 1
            Return NextShapeId - 1
        End Function

        Public Sub Save()
            If PresFullName = "" Then PresFullName = IO.Path.Combine(Environment.CurrentDirectory, PresName & ".pptx")
            PlainFile.Write(Me, PresFullName)
            Saved = MsoTriState.msoTrue
        End Sub
        ''' <summary>
        ''' FileFormat and EmbedTrueTypeFonts are ignored: PlainFile.Write writes the file the same
        ''' way whatever format or extension is asked for.
        ''' </summary>
        Public Sub SaveAs(FileName As String, Optional FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsDefault, Optional EmbedTrueTypeFonts As MsoTriState = MsoTriState.msoFalse)
            PresFullName = IO.Path.GetFullPath(FileName)
            PresName = IO.Path.GetFileName(FileName)
            Save()
        End Sub
        ''' <summary>
        ''' FileFormat and EmbedTrueTypeFonts are ignored here as in SaveAs.
        ''' </summary>
        Public Sub SaveCopyAs(FileName As String, Optional FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsDefault, Optional EmbedTrueTypeFonts As MsoTriState = MsoTriState.msoFalse)
            PlainFile.Write(Me, FileName)
        End Sub
        Public Sub Close()
            AllPresentations.Items.Remove(Me)
            If Active Is Me Then Active = AllPresentations.Items.LastOrDefault()
        End Sub

        ' Reads a file this stand-in wrote; any other file opens as a presentation named after the file.
        Friend Shared Function Load(fileName As String) As Presentation
            Dim p As Presentation = Nothing
            If IO.File.Exists(fileName) Then p = TryCast(PlainFile.Read(IO.File.ReadAllText(fileName)), Presentation)
            If p Is Nothing Then
                If Not IO.File.Exists(fileName) Then Throw New COMException("PowerPoint can't open " & fileName)
                p = New Presentation()
            End If
            p.PresName = IO.Path.GetFileName(fileName)
            p.PresFullName = IO.Path.GetFullPath(fileName)
            Return p
        End Function
    End Class

    Public Class Slides
        Implements IEnumerable
        Private ReadOnly Pres As Presentation
        Friend Sub New(p As Presentation)
            Pres = p
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Pres.SlideList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Slide
            Get
                ' As in Presentations.Item, a name or index with no match throws a .NET exception
                ' instead of a COMException.
                If TypeOf index Is String Then Return Pres.SlideList.First(Function(s) s.Name = CStr(index))
                Return Pres.SlideList(CInt(index) - 1)
            End Get
        End Property
        Public Function Add(Index As Integer, Layout As PpSlideLayout) As Slide
            Dim lay = Pres.MasterData.LayoutFor(Layout)
            Return AddSlide(Index, lay)
        End Function
        Public Function AddSlide(Index As Integer, pCustomLayout As CustomLayout) As Slide
            Dim s As New Slide()
            s.LayoutName = pCustomLayout.Name
            Insert(Index, s)
            For Each ph In pCustomLayout.Shapes.Items.Where(Function(x) x.PlaceholderKind = PpPlaceholderType.ppPlaceholderTitle OrElse x.PlaceholderKind = PpPlaceholderType.ppPlaceholderBody)
                Dim c = PlainFile.Clone(ph)
                c.Fill.Visible = MsoTriState.msoFalse
                c.Line.Visible = MsoTriState.msoFalse
                s.Shapes.Adopt(c)
            Next
            Return s
        End Function
        Friend Sub Insert(index As Integer, s As Slide)
            s.SlideID = Pres.NextSlideId
            Pres.NextSlideId += 1
            s.SlideName = "Slide" & s.SlideID
            ' An index outside 1 to Count+1 is clamped, so with three slides Add(0, …) inserts
            ' first and Add(99, …) appends as slide 4, where PowerPoint raises an error.
            Pres.SlideList.Insert(Math.Min(Math.Max(index, 1), Pres.SlideList.Count + 1) - 1, s)
            s.Attach(Pres)
        End Sub
        Public Function Range(Optional Index As Object = Nothing) As SlideRange
            If Index Is Nothing Then Return New SlideRange(Pres.SlideList)
            If TypeOf Index Is Array Then Return New SlideRange(CType(Index, Array).Cast(Of Object).Select(Function(i) Item(i)))
            Return New SlideRange({Item(Index)})
        End Function
        Public Function FindBySlideID(SlideID As Integer) As Slide
            Return Pres.SlideList.FirstOrDefault(Function(s) s.SlideID = SlideID)
        End Function
        ''' <summary>
        ''' Only slides put there by Slide.Copy, Slide.Cut or SlideRange.Copy in this process can be
        ''' pasted; the system clipboard is neither read nor written, so slides copied in PowerPoint
        ''' itself or in another program never arrive.
        ''' </summary>
        Public Function Paste(Optional Index As Integer = -1) As SlideRange
            If ClipSlides Is Nothing Then Throw New COMException("The clipboard is empty.")
            Dim added As New List(Of Slide)
            Dim at = If(Index = -1, Count + 1, Index)
            For Each s As Slide In CType(PlainFile.Read(ClipSlides), List(Of Slide))
                Insert(at, s)
                at += 1
                added.Add(s)
            Next
            Return New SlideRange(added)
        End Function
        Public Function InsertFromFile(FileName As String, Index As Integer, Optional SlideStart As Integer = 1, Optional SlideEnd As Integer = -1) As Integer
            Dim src = Presentation.Load(FileName)
            If SlideEnd = -1 Then SlideEnd = src.SlideList.Count
            Dim n = 0
            For i = SlideStart To SlideEnd
                Insert(Index + 1 + n, PlainFile.Clone(src.SlideList(i - 1)))
                n += 1
            Next
            Return n
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Pres.SlideList.ToList().GetEnumerator()
        End Function
    End Class

    <Serializable> Public Class HeaderFooter
        Public Property Visible As MsoTriState = MsoTriState.msoFalse
        Public Property Text As String = ""
    End Class
    <Serializable> Public Class HeadersFooters
        Public ReadOnly Property Footer As New HeaderFooter()
        Public ReadOnly Property SlideNumber As New HeaderFooter()
        Public ReadOnly Property DateAndTime As New HeaderFooter()
        Public ReadOnly Property Header As New HeaderFooter()
    End Class

    <Serializable> Public Class SlideShowTransition
        Public Property EntryEffect As PpEntryEffect = PpEntryEffect.ppEffectNone
        Public Property AdvanceOnTime As MsoTriState = MsoTriState.msoFalse
        Public Property AdvanceOnClick As MsoTriState = MsoTriState.msoTrue
        Public Property AdvanceTime As Single
        Public Property Hidden As MsoTriState = MsoTriState.msoFalse
    End Class

    <Serializable> Partial Public Class Slide
        Friend SlideID_ As Integer
        Friend SlideName As String
        Friend LayoutName As String
        Friend ShapesData As New Shapes()
        Public ReadOnly Property Tags As New Tags()
        Public ReadOnly Property HeadersFooters As New HeadersFooters()
        Public ReadOnly Property SlideShowTransition As New SlideShowTransition()
        Public Property FollowMasterBackground As MsoTriState = MsoTriState.msoTrue
        Friend BackgroundShape As New Shape()
        <NonSerialized> Friend Pres As Presentation

        Friend Sub Attach(p As Presentation)
            Pres = p
            ShapesData.Attach(Me, p)
        End Sub
        Public Property SlideID As Integer
            Get
                Return SlideID_
            End Get
            Friend Set(value As Integer)
                SlideID_ = value
            End Set
        End Property
        Public Property Name As String
            Get
                Return SlideName
            End Get
            Set(value As String)
                SlideName = value
            End Set
        End Property
        Public ReadOnly Property SlideIndex As Integer
            Get
                Return Pres.SlideList.IndexOf(Me) + 1
            End Get
        End Property
        Public ReadOnly Property SlideNumber As Integer
            Get
                Return SlideIndex
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes
            Get
                Return ShapesData
            End Get
        End Property
        Public ReadOnly Property Parent As Presentation
            Get
                Return Pres
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return New Application()
            End Get
        End Property
        Public ReadOnly Property Master As Master
            Get
                Return Pres.MasterData
            End Get
        End Property
        ' One design a presentation here: setting it keeps that design.
        Public Property Design As Design
            Get
                Return Pres.MasterData.Design
            End Get
            Set(value As Design)
            End Set
        End Property
        Public ReadOnly Property ThemeColorScheme As ThemeColorScheme
            Get
                Return Master.Theme.ThemeColorScheme
            End Get
        End Property
        Public Property CustomLayout As CustomLayout
            Get
                Return Pres.MasterData.LayoutList.FirstOrDefault(Function(l) l.Name = LayoutName)
            End Get
            Set(value As CustomLayout)
                ' Only the layout's name is kept, so with two layouts of the same name
                ' (CustomLayouts.Add names every one "Custom Layout") the slide reads back the
                ' first; PowerPoint keeps the layout itself.
                LayoutName = value.Name
            End Set
        End Property
        Public Property Layout As PpSlideLayout
            Get
                Dim l = CustomLayout
                Return If(l Is Nothing, PpSlideLayout.ppLayoutCustom, l.LayoutType)
            End Get
            Set(value As PpSlideLayout)
                CustomLayout = Pres.MasterData.LayoutFor(value)
            End Set
        End Property
        Public ReadOnly Property Background As ShapeRange
            Get
                Return New ShapeRange({BackgroundShape})
            End Get
        End Property
        Public Sub [Select]()
            Pres.Window.Sel.SelectSlides({Me})
        End Sub
        Public Function Duplicate() As SlideRange
            Dim c = PlainFile.Clone(Me)
            Pres.Slides.Insert(SlideIndex + 1, c)
            Return New SlideRange({c})
        End Function
        ''' <summary>
        ''' The removed slide object stays usable, and its SlideIndex then reads 0 (IndexOf gives
        ''' -1, plus 1), where PowerPoint raises an error on a deleted slide.
        ''' </summary>
        Public Sub Delete()
            Pres.SlideList.Remove(Me)
        End Sub
        Public Sub Copy()
            ClipSlides = PlainFile.Text(New List(Of Slide) From {Me})
        End Sub
        Public Sub Cut()
            Copy()
            Delete()
        End Sub
        Public Sub MoveTo(toPos As Integer)
            Pres.SlideList.Remove(Me)
            Pres.SlideList.Insert(toPos - 1, Me)
        End Sub
        ''' <summary>
        ''' FilterName and both scale arguments are ignored: the file gets the slide's PlainFile
        ''' text, not a picture.
        ''' </summary>
        Public Sub Export(FileName As String, FilterName As String, Optional ScaleWidth As Integer = 0, Optional ScaleHeight As Integer = 0)
            IO.File.WriteAllText(FileName, PlainFile.Text(Me))
        End Sub
    End Class

    Public Class SlideRange
        Implements IEnumerable
        Friend ReadOnly Items As List(Of Slide)
        Friend Sub New(slides As IEnumerable(Of Slide))
            Items = slides.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Slide
            Get
                Return Items(CInt(index) - 1)
            End Get
        End Property
        ''' <summary>
        ''' This and the other single-slide properties of the range, such as Name, read the first
        ''' slide whatever the count, where PowerPoint raises an error when the range holds several
        ''' slides.
        ''' </summary>
        Public ReadOnly Property SlideIndex As Integer
            Get
                Return Items(0).SlideIndex
            End Get
        End Property
        Public ReadOnly Property SlideNumber As Integer
            Get
                Return Items(0).SlideNumber
            End Get
        End Property
        Public ReadOnly Property SlideID As Integer
            Get
                Return Items(0).SlideID
            End Get
        End Property
        Public ReadOnly Property Shapes As Shapes
            Get
                Return Items(0).Shapes
            End Get
        End Property
        Public ReadOnly Property Tags As Tags
            Get
                Return Items(0).Tags
            End Get
        End Property
        Public ReadOnly Property CustomLayout As CustomLayout
            Get
                Return Items(0).CustomLayout
            End Get
        End Property
        Public ReadOnly Property HeadersFooters As HeadersFooters
            Get
                Return Items(0).HeadersFooters
            End Get
        End Property
        Public Property Name As String
            Get
                Return Items(0).Name
            End Get
            Set(value As String)
                Items(0).Name = value
            End Set
        End Property
        Public Sub [Select]()
            If Items.Count > 0 Then Items(0).Pres.Window.Sel.SelectSlides(Items)
        End Sub
        Public Sub Delete()
            Items.ForEach(Sub(s) s.Delete())
        End Sub
        Public Sub Copy()
            ClipSlides = PlainFile.Text(Items)
        End Sub
        Public Function Duplicate() As SlideRange
            Return New SlideRange(Items.Select(Function(s) s.Duplicate().Items(0)).ToList())
        End Function
        Public Sub MoveTo(toPos As Integer)
            ' Moves only the first slide of the range; PowerPoint moves them all.
            Items(0).MoveTo(toPos)
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    <Serializable> Public Class Tags
        Friend ReadOnly Names As New List(Of String)
        Friend ReadOnly Values As New List(Of String)
        Public ReadOnly Property Count As Integer
            Get
                Return Names.Count
            End Get
        End Property
        Public Sub Add(Name As String, Value As String)
            Dim i = Names.IndexOf(Name.ToUpperInvariant())
            If i >= 0 Then
                Values(i) = Value
            Else
                Names.Add(Name.ToUpperInvariant())
                Values.Add(Value)
            End If
        End Sub
        Default Public ReadOnly Property Item(Name As String) As String
            Get
                Dim i = Names.IndexOf(Name.ToUpperInvariant())
                Return If(i >= 0, Values(i), "")
            End Get
        End Property
        Public Function Name(Index As Integer) As String
            Return Names(Index - 1)
        End Function
        Public Function Value(Index As Integer) As String
            Return Values(Index - 1)
        End Function
        Public Sub Delete(Name As String)
            Dim i = Names.IndexOf(Name.ToUpperInvariant())
            If i >= 0 Then
                Names.RemoveAt(i)
                Values.RemoveAt(i)
            End If
        End Sub
    End Class

    ' The slide master with its layouts and theme.
    <Serializable> Public Class Master
        Friend LayoutList As New List(Of CustomLayout)
        Friend ShapesData As New Shapes()
        Public ReadOnly Property Theme As New OfficeTheme()
        Public ReadOnly Property HeadersFooters As New HeadersFooters()
        Public Property Name As String = "Office Theme"
        <NonSerialized> Friend Pres As Presentation
        <NonSerialized> Friend DesignData As Design

        Public Sub New()
            ShapesData.AddPlaceholder(PpPlaceholderType.ppPlaceholderTitle, 66, 28.7, 828, 104.4, 44)
            ShapesData.AddPlaceholder(PpPlaceholderType.ppPlaceholderBody, 66, 143.7, 828, 342.6, 28)
            ShapesData.AddPlaceholder(PpPlaceholderType.ppPlaceholderDate, 66, 500.4, 216, 28.7, 12)
            ShapesData.AddPlaceholder(PpPlaceholderType.ppPlaceholderFooter, 318, 500.4, 324, 28.7, 12)
            ShapesData.AddPlaceholder(PpPlaceholderType.ppPlaceholderSlideNumber, 678, 500.4, 216, 28.7, 12)
            For Each t In {PpSlideLayout.ppLayoutTitle, PpSlideLayout.ppLayoutText, PpSlideLayout.ppLayoutTitleOnly, PpSlideLayout.ppLayoutBlank}
                ' Layout names come from the enum name minus its "ppLayout" prefix, so
                ' ppLayoutTitleOnly becomes "TitleOnly", not PowerPoint's names such as "Title
                ' Slide"; only these four layouts exist.
                Dim l As New CustomLayout With {.LayoutType = t, .Name = t.ToString().Substring(8)}
                For Each ph In ShapesData.Items
                    If t = PpSlideLayout.ppLayoutBlank AndAlso ph.PlaceholderKind <= 2 Then Continue For
                    If t = PpSlideLayout.ppLayoutTitleOnly AndAlso ph.PlaceholderKind = 2 Then Continue For
                    l.ShapesData.Adopt(PlainFile.Clone(ph))
                Next
                LayoutList.Add(l)
            Next
        End Sub
        Friend Sub Attach(p As Presentation)
            Pres = p
            DesignData = New Design(Me)
            ShapesData.Attach(Me, p)
            For Each l In LayoutList
                l.Attach(Me)
            Next
        End Sub
        Friend Function LayoutFor(t As PpSlideLayout) As CustomLayout
            ' Any other PpSlideLayout gets the first layout in the list here (Title while it stays
            ' first), where PowerPoint applies the layout asked for; with every layout deleted,
            ' LayoutList(0) throws.
            Return If(LayoutList.FirstOrDefault(Function(l) l.LayoutType = t), LayoutList(0))
        End Function
        Public ReadOnly Property Shapes As Shapes
            Get
                Return ShapesData
            End Get
        End Property
        Public ReadOnly Property CustomLayouts As CustomLayouts
            Get
                Return New CustomLayouts(Me)
            End Get
        End Property
        Public ReadOnly Property Design As Design
            Get
                Return DesignData
            End Get
        End Property
        Public ReadOnly Property Width As Single
            Get
                Return Pres.PageSetup.SlideWidth
            End Get
        End Property
        Public ReadOnly Property Height As Single
            Get
                Return Pres.PageSetup.SlideHeight
            End Get
        End Property
    End Class

    <Serializable> Public Class CustomLayout
        Public Property Name As String
        Friend LayoutType As PpSlideLayout
        Friend ShapesData As New Shapes()
        Public ReadOnly Property HeadersFooters As New HeadersFooters()
        <NonSerialized> Friend MasterOf As Master
        Friend Sub Attach(m As Master)
            MasterOf = m
            ShapesData.Attach(Me, m.Pres)
        End Sub
        Public ReadOnly Property Shapes As Shapes
            Get
                Return ShapesData
            End Get
        End Property
        Public ReadOnly Property Index As Integer
            Get
                Return MasterOf.LayoutList.IndexOf(Me) + 1
            End Get
        End Property
        Public ReadOnly Property Design As Design
            Get
                Return MasterOf.Design
            End Get
        End Property
        Public ReadOnly Property Parent As Master
            Get
                Return MasterOf
            End Get
        End Property
        ''' <summary>
        ''' Removes the layout even when slides use it; those slides then find no layout and report
        ''' ppLayoutCustom, where PowerPoint refuses to delete a layout in use.
        ''' </summary>
        Public Sub Delete()
            MasterOf.LayoutList.Remove(Me)
        End Sub
    End Class

    Public Class CustomLayouts
        Implements IEnumerable
        Private ReadOnly M As Master
        Friend Sub New(m As Master)
            Me.M = m
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return M.LayoutList.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As CustomLayout
            Get
                Return M.LayoutList(CInt(index) - 1)
            End Get
        End Property
        Public Function Add(Index As Integer) As CustomLayout
            Dim l As New CustomLayout With {.Name = "Custom Layout", .LayoutType = PpSlideLayout.ppLayoutCustom}
            M.LayoutList.Insert(Index - 1, l)
            l.Attach(M)
            Return l
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return M.LayoutList.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Design
        Private ReadOnly M As Master
        Friend Sub New(m As Master)
            Me.M = m
        End Sub
        Public ReadOnly Property SlideMaster As Master
            Get
                Return M
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                Return M.Name
            End Get
        End Property
        Public ReadOnly Property Index As Integer = 1
        Public Sub Delete()
            Throw New COMException("A presentation keeps at least one design.")
        End Sub
    End Class
    Public Class Designs
        Implements IEnumerable
        Private ReadOnly D As Design
        Friend Sub New(d As Design)
            Me.D = d
        End Sub
        ''' <summary>
        ''' Always exactly one design, where PowerPoint lets a presentation hold several, each with
        ''' its own master.
        ''' </summary>
        Public ReadOnly Property Count As Integer = 1
        Default Public ReadOnly Property Item(index As Object) As Design
            Get
                Return D
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return {D}.GetEnumerator()
        End Function
    End Class

    ' Window, view and selection.
    Public Class DocumentWindow
        Friend ReadOnly Pres As Presentation
        Friend ReadOnly Sel As Selection
        Public ReadOnly Property View As View
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single = 1280
        Public Property Height As Single = 720
        Friend Sub New(p As Presentation)
            Pres = p
            Sel = New Selection(Me)
            View = New View(Me)
        End Sub
        Public ReadOnly Property Selection As Selection
            Get
                Return Sel
            End Get
        End Property
        Public ReadOnly Property Presentation As Presentation
            Get
                Return Pres
            End Get
        End Property
        Public Property ViewType As PpViewType
            Get
                Return View.Type
            End Get
            Set(value As PpViewType)
                View.Type = value
            End Set
        End Property
        Public ReadOnly Property ActivePane As Pane
            Get
                Return New Pane(Me)
            End Get
        End Property
        Public ReadOnly Property Panes As Pane()
            Get
                Return {New Pane(Me), New Pane(Me)}
            End Get
        End Property
        Public Sub Activate()
            Active = Pres
        End Sub
    End Class

    Public Class Pane
        Private ReadOnly W As DocumentWindow
        Friend Sub New(w As DocumentWindow)
            Me.W = w
        End Sub
        Public ReadOnly Property ViewType As PpViewType
            Get
                Return W.View.Type
            End Get
        End Property
        Public Sub Activate()
        End Sub
    End Class

    Public Class DocumentWindows
        Implements IEnumerable
        Private ReadOnly Items As List(Of DocumentWindow)
        Friend Sub New(w As IEnumerable(Of DocumentWindow))
            Items = w.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As DocumentWindow
            Get
                Return Items(index - 1)
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class SlideShowWindows
        Implements IEnumerable
        Public ReadOnly Property Count As Integer = 0
        Default Public ReadOnly Property Item(index As Integer) As SlideShowWindow
            Get
                Throw New COMException("No slide show is running.")
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return New Object() {}.GetEnumerator()
        End Function
    End Class
    Public Class SlideShowWindow
        Public ReadOnly Property View As View
    End Class

    Public Class View
        Private ReadOnly W As DocumentWindow
        Friend CurrentSlide As Slide
        Public Property Type As PpViewType = PpViewType.ppViewNormal
        Public Property Zoom As Integer = 100
        Friend Sub New(w As DocumentWindow)
            Me.W = w
        End Sub
        Public ReadOnly Property Slide As Slide
            Get
                If CurrentSlide Is Nothing OrElse Not W.Pres.SlideList.Contains(CurrentSlide) Then CurrentSlide = W.Pres.SlideList.FirstOrDefault()
                Return CurrentSlide
            End Get
        End Property
        Public Sub GotoSlide(Index As Integer)
            CurrentSlide = W.Pres.SlideList(Index - 1)
            W.Sel.Unselect()
        End Sub
        Public Sub Paste()
            Slide.Shapes.Paste()
        End Sub
        ''' <summary>
        ''' DataType is ignored, so every format pastes the same way as Paste.
        ''' </summary>
        Public Sub PasteSpecial(Optional DataType As PpPasteDataType = PpPasteDataType.ppPasteDefault)
            Slide.Shapes.Paste()
        End Sub
    End Class

    Public Class Selection
        Private ReadOnly W As DocumentWindow
        Friend ShapeList As New List(Of Shape)
        Friend SlideList As New List(Of Slide)
        Friend Text As TextRange
        Friend Sub New(w As DocumentWindow)
            Me.W = w
        End Sub
        Friend Sub SelectShapes(shapes As IEnumerable(Of Shape), replace As Boolean)
            If replace Then ShapeList.Clear()
            ShapeList.AddRange(shapes.Where(Function(s) Not ShapeList.Contains(s)))
            Text = Nothing
            Dim sl = ShapeList.Select(Function(s) s.Slide).FirstOrDefault(Function(s) s IsNot Nothing)
            If sl IsNot Nothing Then W.View.CurrentSlide = sl
            SlideList = If(sl Is Nothing, New List(Of Slide), New List(Of Slide) From {sl})
            Changed()
        End Sub
        Private Sub Changed()
            If SelectionChanged IsNot Nothing Then SelectionChanged(Me)
        End Sub
        Friend Sub SelectSlides(slides As IEnumerable(Of Slide))
            ShapeList.Clear()
            Text = Nothing
            SlideList = slides.ToList()
            If SlideList.Count > 0 Then W.View.CurrentSlide = SlideList(0)
            Changed()
        End Sub
        Friend Sub SelectText(t As TextRange)
            SelectShapes({t.Frame.Owner}, True)
            Text = t
            Changed()
        End Sub
        Public ReadOnly Property Type As PpSelectionType
            Get
                ShapeList.RemoveAll(Function(s) Not s.Alive)
                If Text IsNot Nothing AndAlso Text.Frame.Owner.Alive Then Return PpSelectionType.ppSelectionText
                If ShapeList.Count > 0 Then Return PpSelectionType.ppSelectionShapes
                If SlideList.Count > 0 Then Return PpSelectionType.ppSelectionSlides
                Return PpSelectionType.ppSelectionNone
            End Get
        End Property
        Public ReadOnly Property ShapeRange As ShapeRange
            Get
                If Type < PpSelectionType.ppSelectionShapes Then Throw New COMException("Nothing appropriate is currently selected.")
                Return New ShapeRange(ShapeList.Select(Function(s) If(s.ParentGroup Is Nothing, s, s.TopGroup)).Distinct())
            End Get
        End Property
        Public ReadOnly Property HasChildShapeRange As Boolean
            Get
                Return ShapeList.Any(Function(s) s.ParentGroup IsNot Nothing)
            End Get
        End Property
        Public ReadOnly Property ChildShapeRange As ShapeRange
            Get
                If Not HasChildShapeRange Then Throw New COMException("No shapes inside a group are selected.")
                Return New ShapeRange(ShapeList.Where(Function(s) s.ParentGroup IsNot Nothing))
            End Get
        End Property
        Public ReadOnly Property SlideRange As SlideRange
            Get
                If Type = PpSelectionType.ppSelectionNone Then
                    If W.View.Slide Is Nothing Then Throw New COMException("Nothing appropriate is currently selected.")
                    Return New SlideRange({W.View.Slide})
                End If
                Return New SlideRange(SlideList)
            End Get
        End Property
        Public ReadOnly Property TextRange As TextRange
            Get
                If Type <> PpSelectionType.ppSelectionText Then Throw New COMException("No text is selected.")
                Return Text
            End Get
        End Property
        Public ReadOnly Property TextRange2 As TextRange2
            Get
                Return New TextRange2(TextRange)
            End Get
        End Property
        Public Sub Unselect()
            ShapeList.Clear()
            SlideList.Clear()
            Text = Nothing
        End Sub
        Public Sub Copy()
            ShapeRange.Copy()
        End Sub
        Public Sub Delete()
            ShapeRange.Delete()
        End Sub
    End Class

End Namespace
