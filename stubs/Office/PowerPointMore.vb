' Stand-in for the host program (PowerPoint): the less used parts of slides and shapes (animations, comments,
' notes, shadows, adjustments, freeform nodes, gradient stops, SmartArt), kept in memory.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    ' A list of named items that can be counted and deleted (animation effects, comments).
    <Serializable> Public Class NamedItems
        Implements IEnumerable
        Friend ReadOnly Names As New List(Of String)
        Public ReadOnly Property Count As Integer
            Get
                Return Names.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As NamedItem
            Get
                Return New NamedItem(Me, Names(index - 1))
            End Get
        End Property
        Public ReadOnly Property MainSequence As NamedItems
            Get
                Return Me
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(1, Count).Select(Function(i) Item(i)).GetEnumerator()
        End Function
    End Class
    Public Class NamedItem
        Private ReadOnly List As NamedItems
        Public ReadOnly Property Text As String
        Friend Sub New(l As NamedItems, t As String)
            List = l
            Text = t
        End Sub
        Public Sub Delete()
            ' Removes the first name equal to this item's text, so when two items share a text it
            ' may drop the earlier one. PowerPoint deletes the very effect or comment the object
            ' refers to.
            List.Names.Remove(Text)
        End Sub
    End Class

    Partial Public Class Slide
        Friend Effects As New NamedItems()
        Friend CommentList As New NamedItems()
        Friend Notes As Slide
        Public ReadOnly Property TimeLine As NamedItems
            Get
                Return Effects
            End Get
        End Property
        Public ReadOnly Property Comments As NamedItems
            Get
                Return CommentList
            End Get
        End Property
        Public ReadOnly Property HasNotesPage As MsoTriState = MsoTriState.msoTrue
        ' The notes page: a slide image placeholder and the notes body placeholder.
        Public ReadOnly Property NotesPage As SlideRange
            Get
                If Notes Is Nothing Then
                    Notes = New Slide()
                    Notes.ShapesData.AddPlaceholder(PpPlaceholderType.ppPlaceholderTitle, 90, 54, 360, 202, 12)
                    Notes.ShapesData.AddPlaceholder(PpPlaceholderType.ppPlaceholderBody, 54, 270, 432, 243, 12)
                End If
                Notes.ShapesData.Attach(Notes, Pres)
                Return New SlideRange({Notes})
            End Get
        End Property
    End Class

    <Serializable> Public Class AnimationSettings
        Public Property Animate As MsoTriState = MsoTriState.msoFalse
    End Class
    <Serializable> Public Class ShadowFormat
        Public Property Visible As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property ForeColor As New ColorFormat()
        Public Property Transparency As Single
        Public Property OffsetX As Single
        Public Property OffsetY As Single
        Public Property Blur As Single
    End Class
    <Serializable> Public Class Adjustments
        Friend ReadOnly Values As New List(Of Single)
        Public ReadOnly Property Count As Integer
            Get
                Return Values.Count
            End Get
        End Property
        Default Public Property Item(index As Integer) As Single
            Get
                Return Values(index - 1)
            End Get
            Set(value As Single)
                Values(index - 1) = value
            End Set
        End Property
    End Class
    Public Class ShapeNode
        Friend P As Object
        Public ReadOnly Property Points As Object
            Get
                Return P
            End Get
        End Property
    End Class
    Public Class ShapeNodes
        Implements IEnumerable
        Private ReadOnly P As List(Of Single)
        Friend Sub New(p As List(Of Single))
            Me.P = p
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return P.Count \ 2
            End Get
        End Property
        ' Points is a 1-based array of one row: (1, 1) is x and (1, 2) is y.
        Default Public ReadOnly Property Item(index As Integer) As ShapeNode
            Get
                Dim a = Array.CreateInstance(GetType(Single), {1, 2}, {1, 1})
                a.SetValue(P(2 * index - 2), 1, 1)
                a.SetValue(P(2 * index - 1), 1, 2)
                Return New ShapeNode With {.P = a}
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(1, Count).Select(Function(i) Item(i)).GetEnumerator()
        End Function
    End Class
    Public Class SmartArt
        Public ReadOnly Property AllNodes As New List(Of Object)
    End Class

    Partial Public Class Shape
        Public ReadOnly Property AnimationSettings As New AnimationSettings()
        Public ReadOnly Property Shadow As New ShadowFormat()
        Public ReadOnly Property Adjustments As New Adjustments()
        Friend NodePoints As New List(Of Single)
        Public ReadOnly Property Nodes As ShapeNodes
            Get
                Return New ShapeNodes(NodePoints)
            End Get
        End Property
        ''' <summary>
        ''' In this stub HasSmartArt is fixed at msoFalse and SmartArt always throws. PowerPoint
        ''' reports msoTrue and returns the diagram for a shape that holds SmartArt.
        ''' </summary>
        Public ReadOnly Property HasSmartArt As MsoTriState = MsoTriState.msoFalse
        Public ReadOnly Property SmartArt As SmartArt
            Get
                Throw New COMException("This shape has no SmartArt.")
            End Get
        End Property
    End Class

    Partial Public Class Shapes
        ' A freeform through the given points (an array of x, y pairs, as PowerPoint takes it).
        Public Function AddPolyline(SafeArrayOfPoints As Object) As Shape
            Dim a = CType(SafeArrayOfPoints, Array)
            Dim pts As New List(Of Single)
            For i = a.GetLowerBound(0) To a.GetUpperBound(0)
                pts.Add(CSng(a.GetValue(i, a.GetLowerBound(1))))
                pts.Add(CSng(a.GetValue(i, a.GetLowerBound(1) + 1)))
            Next
            Dim xs = Enumerable.Range(0, pts.Count \ 2).Select(Function(i) pts(2 * i)).ToList()
            Dim ys = Enumerable.Range(0, pts.Count \ 2).Select(Function(i) pts(2 * i + 1)).ToList()
            Dim s As New Shape With {.Kind = MsoShapeType.msoFreeform, .L = xs.Min(), .T = ys.Min(), .W = xs.Max() - xs.Min(), .H = ys.Max() - ys.Min(), .FrameData = New TextFrame()}
            s.NodePoints = pts
            Return Adopt(s, "Freeform")
        End Function
    End Class

    Public Class GradientStop
        Public ReadOnly Property Color As ColorFormat
        ''' <summary>
        ''' Position is never filled from stored data, and each Item call builds a new stop, so it
        ''' reads 0 and any value set on it is lost. In PowerPoint it reads and moves the stop's
        ''' real position.
        ''' </summary>
        Public Property Position As Single
        Friend Sub New(c As ColorFormat)
            Color = c
        End Sub
    End Class
    Public Class GradientStops
        Private ReadOnly F As FillFormat
        Friend Sub New(f As FillFormat)
            Me.F = f
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return F.StopColors.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As GradientStop
            Get
                Return New GradientStop(F.StopColors(index - 1))
            End Get
        End Property
        Public Sub Insert(RGB As Integer, Position As Single, Optional Transparency As Single = 0, Optional Index As Integer = -1)
            ' Position and Transparency are ignored here, and the new stop gets only its color.
            ' PowerPoint places the stop at the given position with the given transparency.
            F.StopColors.Insert(If(Index = -1, F.StopColors.Count, Index - 1), New ColorFormat With {.RGB = RGB})
        End Sub
        Public Sub Delete(Optional Index As Integer = -1)
            F.StopColors.RemoveAt(If(Index = -1, F.StopColors.Count, Index) - 1)
        End Sub
    End Class
    Partial Public Class FillFormat
        Friend StopColors As New List(Of ColorFormat) From {New ColorFormat(), New ColorFormat()}
        Public ReadOnly Property GradientStops As GradientStops
            Get
                Return New GradientStops(If(Links Is Nothing, Me, Links(0)))
            End Get
        End Property
    End Class

    ' Text of a chart element, with the format PowerPoint reaches through ChartFormat.TextFrame2.
    Public Class ChartFormat
        Private ReadOnly F As TextFrame
        Friend Sub New(f As TextFrame)
            Me.F = f
        End Sub
        Public ReadOnly Property TextFrame2 As TextFrame2
            Get
                Return New TextFrame2(F)
            End Get
        End Property
    End Class
    <Serializable> Public Class Series
        Public Property HasDataLabels As Boolean
        Public ReadOnly Property DataLabels As New ChartText()
    End Class
    Public Class SeriesCollection
        Friend ReadOnly Items As List(Of Series)
        Friend Sub New(l As List(Of Series))
            Items = l
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class
    Partial Public Class Chart
        Friend SeriesList As New List(Of Series) From {New Series()}
        Public Function SeriesCollection(Optional Index As Object = Nothing) As Object
            If Index Is Nothing Then Return New SeriesCollection(SeriesList)
            Return SeriesList(CInt(Index) - 1)
        End Function
    End Class
End Namespace

Namespace Microsoft.Office.Core
    Partial Public Class BulletFormat2
        Public ReadOnly Property Font As Font2
            Get
                Return New Font2(B.Font)
            End Get
        End Property
    End Class
End Namespace
