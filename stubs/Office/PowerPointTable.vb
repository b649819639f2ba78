' Stand-in for the host program (PowerPoint): tables and charts kept in memory, and the plain text file format
' of this stand-in (used to save and open presentations, and for copy and paste).
Imports System.Globalization
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    <Serializable> Public Class Table
        Friend RowH As New List(Of Single)
        Friend ColW As New List(Of Single)
        Friend CellRows As New List(Of List(Of Cell))
        Public Property FirstRow As Boolean = True
        Public Property FirstCol As Boolean
        Public Property HorizBanding As Boolean = True
        <NonSerialized> Friend Owner As Shape

        Friend Sub New(rows As Integer, cols As Integer, w As Single, h As Single)
            For c = 1 To cols
                ColW.Add(w)
            Next
            For r = 1 To rows
                RowH.Add(h)
                CellRows.Add(Enumerable.Range(1, cols).Select(Function(i) New Cell()).ToList())
            Next
        End Sub
        Friend Sub Attach(owner As Shape)
            Me.Owner = owner
            For r = 0 To CellRows.Count - 1
                For c = 0 To CellRows(r).Count - 1
                    CellRows(r)(c).Attach(Me, r + 1, c + 1)
                Next
            Next
        End Sub
        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return CellRows(Row - 1)(Column - 1)
        End Function
        Public ReadOnly Property Rows As Rows
            Get
                Return New Rows(Me)
            End Get
        End Property
        Public ReadOnly Property Columns As Columns
            Get
                Return New Columns(Me)
            End Get
        End Property
        Public ReadOnly Property Parent As Shape
            Get
                Return Owner
            End Get
        End Property
        ''' <summary>
        ''' The body is empty, so neither argument has any effect and the table's look stays as it
        ''' is, unlike PowerPoint, which applies the given table style to the table.
        ''' </summary>
        Public Sub ApplyStyle(Optional StyleID As String = "", Optional SaveFormatting As Boolean = False)
        End Sub
    End Class

    <Serializable> Public Class Cell
        Friend ShapeData As New Shape With {.Kind = MsoShapeType.msoAutoShape, .FrameData = New TextFrame()}
        Friend BorderData As List(Of LineFormat) = Enumerable.Range(1, 6).Select(Function(i) New LineFormat()).ToList()
        Friend Sel As Boolean
        <NonSerialized> Friend Tbl As Table
        <NonSerialized> Friend Row, Col As Integer
        Friend Sub Attach(t As Table, r As Integer, c As Integer)
            Tbl = t : Row = r : Col = c
            ShapeData.CellOf = Me
            ShapeData.FrameData.Owner = ShapeData
        End Sub
        Public ReadOnly Property Shape As Shape
            Get
                Return ShapeData
            End Get
        End Property
        Public ReadOnly Property Selected As Boolean
            Get
                Return Sel
            End Get
        End Property
        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(BorderData)
            End Get
        End Property
        ' Selects this cell (adds it to the cells selected in the table).
        Public Sub [Select]()
            If Not Tbl.Owner.Pres.Window.Sel.ShapeList.Contains(Tbl.Owner) Then
                Tbl.CellRows.SelectMany(Function(r) r).ToList().ForEach(Sub(c) c.Sel = False)
                Tbl.Owner.Select()
            End If
            Sel = True
        End Sub
        ''' <summary>
        ''' Here only the text moves: MergeTo's text is appended to this cell's text and MergeTo is
        ''' emptied, while the grid keeps every cell, unlike PowerPoint, which joins the cells into
        ''' one spanning cell.
        ''' </summary>
        Public Sub Merge(MergeTo As Cell)
            ShapeData.FrameData.TextRange.InsertAfter(MergeTo.Shape.TextFrame.TextRange.Text)
            MergeTo.Shape.TextFrame.TextRange.Text = ""
        End Sub
    End Class

    Public Class Borders
        Private ReadOnly L As List(Of LineFormat)
        Friend Sub New(l As List(Of LineFormat))
            Me.L = l
        End Sub
        Default Public ReadOnly Property Item(BorderType As PpBorderType) As LineFormat
            Get
                Return L(CInt(BorderType) - 1)
            End Get
        End Property
    End Class

    Public Class CellRange
        Implements IEnumerable
        Private ReadOnly Items As List(Of Cell)
        Friend Sub New(items As IEnumerable(Of Cell))
            Me.Items = items.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Cell
            Get
                Return Items(index - 1)
            End Get
        End Property
        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Enumerable.Range(0, 6).Select(Function(i) LineFormat.Over(Items.Select(Function(c) c.BorderData(i)))).ToList())
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

    Public Class Row
        Private ReadOnly T As Table
        Private ReadOnly I As Integer
        Friend Sub New(t As Table, i As Integer)
            Me.T = t
            Me.I = i
        End Sub
        Public Property Height As Single
            Get
                Return T.RowH(I - 1)
            End Get
            Set(value As Single)
                T.RowH(I - 1) = value
            End Set
        End Property
        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(T.CellRows(I - 1))
            End Get
        End Property
        Public Sub Delete()
            T.RowH.RemoveAt(I - 1)
            T.CellRows.RemoveAt(I - 1)
            T.Attach(T.Owner)
        End Sub
        Public Sub [Select]()
            T.CellRows(I - 1).ForEach(Sub(c) c.Select())
        End Sub
    End Class
    Public Class Rows
        Implements IEnumerable
        Private ReadOnly T As Table
        Friend Sub New(t As Table)
            Me.T = t
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return T.RowH.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return New Row(T, index)
            End Get
        End Property
        Public Function Add(Optional BeforeRow As Integer = -1) As Row
            Dim at = If(BeforeRow = -1, Count + 1, BeforeRow)
            T.RowH.Insert(at - 1, T.RowH(Math.Min(at, Count) - 1))
            T.CellRows.Insert(at - 1, T.ColW.Select(Function(w) New Cell()).ToList())
            T.Attach(T.Owner)
            Return Item(at)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(1, Count).Select(Function(i) Item(i)).GetEnumerator()
        End Function
    End Class
    Public Class Column
        Private ReadOnly T As Table
        Private ReadOnly I As Integer
        Friend Sub New(t As Table, i As Integer)
            Me.T = t
            Me.I = i
        End Sub
        Public Property Width As Single
            Get
                Return T.ColW(I - 1)
            End Get
            Set(value As Single)
                T.ColW(I - 1) = value
            End Set
        End Property
        Public ReadOnly Property Cells As CellRange
            Get
                Return New CellRange(T.CellRows.Select(Function(r) r(I - 1)))
            End Get
        End Property
        Public Sub Delete()
            T.ColW.RemoveAt(I - 1)
            T.CellRows.ForEach(Sub(r) r.RemoveAt(I - 1))
            T.Attach(T.Owner)
        End Sub
        Public Sub [Select]()
            T.CellRows.ForEach(Sub(r) r(I - 1).Select())
        End Sub
    End Class
    Public Class Columns
        Implements IEnumerable
        Private ReadOnly T As Table
        Friend Sub New(t As Table)
            Me.T = t
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return T.ColW.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return New Column(T, index)
            End Get
        End Property
        Public Function Add(Optional BeforeColumn As Integer = -1) As Column
            Dim at = If(BeforeColumn = -1, Count + 1, BeforeColumn)
            T.ColW.Insert(at - 1, T.ColW(Math.Min(at, Count) - 1))
            T.CellRows.ForEach(Sub(r) r.Insert(at - 1, New Cell()))
            T.Attach(T.Owner)
            Return Item(at)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Enumerable.Range(1, Count).Select(Function(i) Item(i)).GetEnumerator()
        End Function
    End Class

    ' A chart: its title, legend and axes carry text with a font.
    <Serializable> Public Class ChartText
        Friend Frame As New TextFrame()
        Public Property Text As String
            Get
                Return Frame.FullText
            End Get
            Set(value As String)
                Frame.TextRange.Text = value
            End Set
        End Property
        Public ReadOnly Property Font As Font
            Get
                Return Frame.Paras(0).Font
            End Get
        End Property
        Public ReadOnly Property Format As ChartFormat
            Get
                Return New ChartFormat(Frame)
            End Get
        End Property
    End Class
    <Serializable> Public Class Axis
        Public Property HasTitle As Boolean
        Public ReadOnly Property AxisTitle As New ChartText()
        Public ReadOnly Property TickLabels As New ChartText()
        ''' <summary>
        ''' This returns the same ChartFormat as TickLabels.Format, so a change made here also
        ''' changes the tick labels' text, unlike PowerPoint, where the axis has its own format
        ''' apart from its tick labels.
        ''' </summary>
        Public ReadOnly Property Format As ChartFormat
            Get
                Return TickLabels.Format
            End Get
        End Property
    End Class
    <Serializable> Partial Public Class Chart
        Public Property HasTitle As Boolean
        Public Property HasLegend As Boolean
        Public ReadOnly Property ChartTitle As New ChartText()
        Public ReadOnly Property Legend As New ChartText()
        Friend AxisList As New List(Of Axis) From {New Axis(), New Axis()}
        ''' <summary>
        ''' AxisGroup is ignored, so asking for the secondary group gives the primary axis object,
        ''' unlike PowerPoint, where the secondary axes are separate from the primary ones.
        ''' </summary>
        Public Function Axes(Type As XlAxisType, Optional AxisGroup As XlAxisGroup = XlAxisGroup.xlPrimary) As Axis
            If Type > 2 Then Throw New COMException("The chart has no such axis.")
            Return AxisList(CInt(Type) - 1)
        End Function
        ''' <summary>
        ''' AxisGroup is ignored here, and the answer depends only on Type, so it is the same for
        ''' every chart.
        ''' </summary>
        Public Function HasAxis(Type As XlAxisType, Optional AxisGroup As XlAxisGroup = XlAxisGroup.xlPrimary) As Boolean
            Return Type <= 2
        End Function
    End Class

    ' This stand-in's own plain text format: one field a line, nested objects and lists indented.
    Friend Module PlainFile
        Private Const Header As String = "# PowerPoint stand-in presentation"

        Friend Function Text(o As Object) As String
            Dim sb As New StringBuilder()
            WriteValue(sb, 0, "root", o)
            Return sb.ToString()
        End Function
        Friend Function Clone(Of T)(o As T) As T
            Return CType(Read(Text(o)), T)
        End Function
        Friend Sub Write(p As Presentation, file As String)
            IO.File.WriteAllText(file, Header & vbLf & Text(p))
        End Sub
        Friend Function Read(s As String) As Object
            Dim lines = s.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) Not l.StartsWith("#")).ToList()
            If lines.Count = 0 OrElse Not lines(0).StartsWith("root=") Then Return Nothing
            Dim at = 0
            Return ReadValue(lines, at, GetType(Object))
        End Function

        Private Function Fields(t As Type) As IEnumerable(Of FieldInfo)
            Return t.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Where(Function(f) Not f.IsNotSerialized AndAlso Not GetType([Delegate]).IsAssignableFrom(f.FieldType)).OrderBy(Function(f) f.Name)
        End Function
        Private Sub WriteValue(sb As StringBuilder, depth As Integer, name As String, v As Object)
            sb.Append(" "c, depth).Append(name).Append("=")
            If v Is Nothing Then
                sb.Append("~").Append(vbLf)
            ElseIf TypeOf v Is String Then
                sb.Append("""").Append(CStr(v).Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")).Append(vbLf)
            ElseIf v.GetType().IsPrimitive OrElse v.GetType().IsEnum Then
                sb.Append(Convert.ToString(If(v.GetType().IsEnum, CLng(v), v), CultureInfo.InvariantCulture)).Append(vbLf)
            ElseIf TypeOf v Is IList Then
                Dim l = CType(v, IList)
                sb.Append("[").Append(l.Count).Append(" ").Append(v.GetType().AssemblyQualifiedName).Append(vbLf)
                For Each x In l
                    WriteValue(sb, depth + 1, "-", x)
                Next
            Else
                sb.Append("{").Append(v.GetType().FullName).Append(vbLf)
                For Each f In Fields(v.GetType())
                    WriteValue(sb, depth + 1, f.Name, f.GetValue(v))
                Next
            End If
        End Sub
        Private Function ReadValue(lines As List(Of String), ByRef at As Integer, t As Type) As Object
            Dim line = lines(at).TrimStart()
            Dim depth = lines(at).Length - line.Length
            at += 1
            Dim v = line.Substring(line.IndexOf("="c) + 1)
            If v = "~" Then Return Nothing
            If v.StartsWith("""") Then Return RegularExpressions.Regex.Replace(v.Substring(1), "\\(.)", Function(m) If(m.Groups(1).Value = "r", vbCr, If(m.Groups(1).Value = "n", vbLf, m.Groups(1).Value)))
            If v.StartsWith("[") Then
                Dim n = CInt(v.Substring(1, v.IndexOf(" "c) - 1))
                If t Is GetType(Object) Then t = Type.GetType(v.Substring(v.IndexOf(" "c) + 1))
                Dim el = If(t.IsArray, t.GetElementType(), t.GetGenericArguments()(0))
                Dim items As New List(Of Object)
                For i = 1 To n
                    items.Add(ReadValue(lines, at, el))
                Next
                If t.IsArray Then
                    Dim a = Array.CreateInstance(el, n)
                    For i = 0 To n - 1
                        a.SetValue(items(i), i)
                    Next
                    Return a
                End If
                Dim l = CType(Activator.CreateInstance(t), IList)
                items.ForEach(Sub(x) l.Add(x))
                Return l
            End If
            If v.StartsWith("{") Then
                Dim ot = GetType(PlainFile).Assembly.GetType(v.Substring(1))
                If ot Is Nothing Then ot = Type.GetType(v.Substring(1))
                Dim o = System.Runtime.Serialization.FormatterServices.GetUninitializedObject(ot)
                Dim fs = Fields(ot).ToDictionary(Function(f) f.Name)
                While at < lines.Count AndAlso lines(at).Length - lines(at).TrimStart().Length > depth
                    Dim fl = lines(at).TrimStart()
                    Dim f = fs(fl.Substring(0, fl.IndexOf("="c)))
                    f.SetValue(o, ReadValue(lines, at, f.FieldType))
                End While
                Return o
            End If
            If t.IsEnum Then Return [Enum].ToObject(t, CLng(v))
            Return Convert.ChangeType(v, t, CultureInfo.InvariantCulture)
        End Function
    End Module

End Namespace
