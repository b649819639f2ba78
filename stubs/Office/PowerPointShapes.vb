' Stand-in for the host program (PowerPoint): shapes, shape ranges, groups and connectors, kept in memory.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    <Serializable> Partial Public Class Shapes
        Implements IEnumerable
        Friend ReadOnly Items As New List(Of Shape)
        <NonSerialized> Friend Owner As Object
        <NonSerialized> Friend Pres As Presentation
        Friend Shared NextId As Integer = 2

        Friend Sub Attach(owner As Object, pres As Presentation)
            Me.Owner = owner
            Me.Pres = pres
            For Each s In Items
                s.Attach(Me)
            Next
        End Sub
        Friend Function Adopt(s As Shape, Optional name As String = Nothing) As Shape
            s.ShapeId = NextId
            NextId += 1
            If name IsNot Nothing Then s.ShapeName = name & " " & s.ShapeId
            Items.Add(s)
            s.Attach(Me)
            Return s
        End Function
        Friend Sub AddPlaceholder(kind As PpPlaceholderType, left As Single, top As Single, width As Single, height As Single, size As Single)
            Dim s = NewShape(MsoShapeType.msoPlaceholder, left, top, width, height)
            s.PlaceholderKind = kind
            s.FrameData.Paras(0).Font.Size = size
            Adopt(s, kind.ToString().Substring(13) & " Placeholder")
        End Sub
        Private Shared Function NewShape(kind As MsoShapeType, left As Single, top As Single, width As Single, height As Single, Optional withText As Boolean = True) As Shape
            Dim s As New Shape With {.Kind = kind, .L = left, .T = top, .W = width, .H = height}
            If withText Then s.FrameData = New TextFrame()
            Return s
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Shape
            Get
                If TypeOf index Is String Then
                    Dim s = Items.FirstOrDefault(Function(x) x.Name = CStr(index))
                    ' A name that is not found raises ArgumentException in this stub. PowerPoint
                    ' reports the missing item through a COMException.
                    If s Is Nothing Then Throw New ArgumentException("The shape " & CStr(index) & " was not found.")
                    Return s
                End If
                Return Items(CInt(index) - 1)
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return Owner
            End Get
        End Property
        Public Function Range(Optional Index As Object = Nothing) As ShapeRange
            If Index Is Nothing Then Return New ShapeRange(Items)
            If TypeOf Index Is Array Then Return New ShapeRange(CType(Index, Array).Cast(Of Object).Select(Function(i) Item(i)))
            Return New ShapeRange({Item(Index)})
        End Function
        Public ReadOnly Property Placeholders As ShapeRange
            Get
                Return New ShapeRange(Items.Where(Function(s) s.PlaceholderKind <> 0))
            End Get
        End Property
        Public ReadOnly Property HasTitle As MsoTriState
            Get
                Return If(Items.Any(Function(s) s.PlaceholderKind = PpPlaceholderType.ppPlaceholderTitle), MsoTriState.msoTrue, MsoTriState.msoFalse)
            End Get
        End Property
        Public ReadOnly Property Title As Shape
            Get
                Return Items.First(Function(s) s.PlaceholderKind = PpPlaceholderType.ppPlaceholderTitle)
            End Get
        End Property

        Public Function AddShape(Type As MsoAutoShapeType, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Dim s = NewShape(MsoShapeType.msoAutoShape, Left, Top, Width, Height)
            s.AutoShapeType = Type
            ' Only rounded rectangles get an adjustment value in this stub, so every other
            ' autoshape has an empty Adjustments list. PowerPoint gives each adjustable autoshape
            ' its full set of adjustments.
            If Type = MsoAutoShapeType.msoShapeRoundedRectangle Then s.Adjustments.Values.Add(0.16667F)
            s.FillData.ForeColor.RGB = &HC47244
            s.LineData.ForeColor.RGB = &H7A3E1F
            s.FrameData.Paras(0).Format.Alignment = PpParagraphAlignment.ppAlignCenter
            s.FrameData.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
            Return Adopt(s, If(Type = MsoAutoShapeType.msoShapeOval, "Oval", If(Type = MsoAutoShapeType.msoShapeRectangle, "Rectangle", "AutoShape")))
        End Function
        Public Function AddTextbox(Orientation As MsoTextOrientation, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Dim s = NewShape(MsoShapeType.msoTextBox, Left, Top, Width, Height)
            s.FillData.Visible = MsoTriState.msoFalse
            s.LineData.Visible = MsoTriState.msoFalse
            s.FrameData.Orientation = Orientation
            s.FrameData.AutoSize = PpAutoSize.ppAutoSizeShapeToFitText
            s.FrameData.WordWrap = MsoTriState.msoTrue
            Return Adopt(s, "TextBox")
        End Function
        Public Function AddLabel(Orientation As MsoTextOrientation, Left As Single, Top As Single, Width As Single, Height As Single) As Shape
            Return AddTextbox(Orientation, Left, Top, Width, Height)
        End Function
        Public Function AddTable(NumRows As Integer, NumColumns As Integer, Optional Left As Single = -1, Optional Top As Single = -1, Optional Width As Single = -1, Optional Height As Single = -1) As Shape
            If Width <= 0 Then Width = 600
            If Height <= 0 Then Height = 40 * NumRows
            Dim s = NewShape(MsoShapeType.msoTable, If(Left < 0, 180, Left), If(Top < 0, 100, Top), Width, Height, False)
            s.TableData = New Table(NumRows, NumColumns, Width / NumColumns, Height / NumRows)
            Return Adopt(s, "Table")
        End Function
        Public Function AddConnector(Type As MsoConnectorType, BeginX As Single, BeginY As Single, EndX As Single, EndY As Single) As Shape
            Dim s = NewShape(MsoShapeType.msoAutoShape, 0, 0, 0, 0, False)
            s.IsConnector = True
            s.ConnectorKind = Type
            s.FillData.Visible = MsoTriState.msoFalse
            s.SetEnds(BeginX, BeginY, EndX, EndY)
            Return Adopt(s, If(Type = MsoConnectorType.msoConnectorElbow, "Elbow Connector", "Straight Connector"))
        End Function
        Public Function AddLine(BeginX As Single, BeginY As Single, EndX As Single, EndY As Single) As Shape
            Dim s = AddConnector(MsoConnectorType.msoConnectorStraight, BeginX, BeginY, EndX, EndY)
            s.Kind = MsoShapeType.msoLine
            s.IsConnector = False
            Return s
        End Function
        Public Function AddPicture(FileName As String, LinkToFile As MsoTriState, SaveWithDocument As MsoTriState, Left As Single, Top As Single, Optional Width As Single = -1, Optional Height As Single = -1) As Shape
            If Not IO.File.Exists(FileName) Then Throw New COMException("The specified file wasn't found: " & FileName)
            ' LinkToFile and SaveWithDocument are ignored, and an omitted size becomes 100 by 100
            ' points. PowerPoint links or embeds as asked, and it uses the picture's own size when
            ' Width or Height is -1.
            Dim s = NewShape(MsoShapeType.msoPicture, Left, Top, If(Width < 0, 100, Width), If(Height < 0, 100, Height), False)
            s.FillData.Visible = MsoTriState.msoFalse
            s.LineData.Visible = MsoTriState.msoFalse
            s.FillData.PictureFile = FileName
            Return Adopt(s, "Picture")
        End Function
        Public Function Paste() As ShapeRange
            If ClipShapes Is Nothing Then Throw New COMException("The clipboard is empty or contains data which may not be pasted here.")
            Dim added = CType(PlainFile.Read(ClipShapes), List(Of Shape)).Select(Function(s) Adopt(s)).ToList()
            If Pres IsNot Nothing Then Pres.Window.Sel.SelectShapes(added, True)
            Return New ShapeRange(added)
        End Function
        Public Function PasteSpecial(Optional DataType As PpPasteDataType = PpPasteDataType.ppPasteDefault, Optional DisplayAsIcon As MsoTriState = MsoTriState.msoFalse, Optional IconFileName As String = "", Optional IconIndex As Integer = 0, Optional IconLabel As String = "", Optional Link As MsoTriState = MsoTriState.msoFalse) As ShapeRange
            ' Every argument is ignored, and this acts as a plain Paste of copied shapes.
            ' PowerPoint pastes in the requested DataType, and as an icon or a link when asked.
            Return Paste()
        End Function
        Public Sub SelectAll()
            Range().Select()
        End Sub
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.ToList().GetEnumerator()
        End Function
    End Class

    ' The shapes inside a group.
    Public Class GroupShapes
        Implements IEnumerable
        Private ReadOnly C As Shapes
        Friend Sub New(c As Shapes)
            Me.C = c
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return C.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Shape
            Get
                Return C.Item(index)
            End Get
        End Property
        Public Function Range(Optional Index As Object = Nothing) As ShapeRange
            Return C.Range(Index)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return C.GetEnumerator()
        End Function
    End Class

    <Serializable> Public Class PlaceholderFormat
        Friend Kind As PpPlaceholderType
        Public ReadOnly Property Type As PpPlaceholderType
            Get
                Return Kind
            End Get
        End Property
    End Class

    <Serializable> Partial Public Class Shape
        Friend ShapeId As Integer
        Friend ShapeName As String = ""
        Friend L, T, W, H As Single
        Friend Kind As MsoShapeType
        Friend PlaceholderKind As PpPlaceholderType
        Friend FillData As New FillFormat()
        Friend LineData As New LineFormat()
        Friend FrameData As TextFrame
        Friend TableData As Table
        Friend ChartData As Chart
        Friend ChildShapes As Shapes
        Friend IsConnector As Boolean
        Friend ConnectorKind As MsoConnectorType
        Friend Ends As Single() = {0, 0, 0, 0}
        Friend BeginId, EndId, BeginSite, EndSite As Integer
        Public Property Rotation As Single
        Public Property AutoShapeType As MsoAutoShapeType = MsoAutoShapeType.msoShapeNotPrimitive
        Public Property Visible As MsoTriState = MsoTriState.msoTrue
        Public Property LockAspectRatio As MsoTriState = MsoTriState.msoFalse
        Public Property HorizontalFlip As MsoTriState = MsoTriState.msoFalse
        Public Property VerticalFlip As MsoTriState = MsoTriState.msoFalse
        Public Property AlternativeText As String = ""
        Public Property Title As String = ""
        Public ReadOnly Property Tags As New Tags()
        <NonSerialized> Friend Coll As Shapes
        <NonSerialized> Friend CellOf As Cell

        Friend Sub Attach(c As Shapes)
            Coll = c
            If FrameData IsNot Nothing Then FrameData.Owner = Me
            If TableData IsNot Nothing Then TableData.Attach(Me)
            If ChildShapes IsNot Nothing Then ChildShapes.Attach(Me, c.Pres)
        End Sub
        Friend ReadOnly Property Alive As Boolean
            Get
                If CellOf IsNot Nothing Then Return CellOf.Tbl.Owner.Alive
                If Coll Is Nothing OrElse Not Coll.Items.Contains(Me) Then Return False
                Return Not TypeOf Coll.Owner Is Shape OrElse DirectCast(Coll.Owner, Shape).Alive
            End Get
        End Property
        Friend ReadOnly Property Slide As Slide
            Get
                If CellOf IsNot Nothing Then Return CellOf.Tbl.Owner.Slide
                If Coll Is Nothing Then Return Nothing
                If TypeOf Coll.Owner Is Shape Then Return DirectCast(Coll.Owner, Shape).Slide
                Return TryCast(Coll.Owner, Slide)
            End Get
        End Property
        Friend ReadOnly Property TopGroup As Shape
            Get
                Dim g = Me
                While g.ParentGroup IsNot Nothing
                    g = g.ParentGroup
                End While
                Return g
            End Get
        End Property
        Friend ReadOnly Property Pres As Presentation
            Get
                If CellOf IsNot Nothing Then Return CellOf.Tbl.Owner.Pres
                Return If(Coll Is Nothing, Nothing, Coll.Pres)
            End Get
        End Property

        Public ReadOnly Property Id As Integer
            Get
                Return ShapeId
            End Get
        End Property
        Public Property Name As String
            Get
                Return ShapeName
            End Get
            Set(value As String)
                ShapeName = value
            End Set
        End Property
        Public ReadOnly Property Type As MsoShapeType
            Get
                Return Kind
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                If CellOf IsNot Nothing Then Return CellOf.Tbl.Owner.Parent
                If TypeOf Coll.Owner Is Shape Then Return DirectCast(Coll.Owner, Shape).Parent
                Return Coll.Owner
            End Get
        End Property
        Public ReadOnly Property Application As Application
            Get
                Return New Application()
            End Get
        End Property
        Public ReadOnly Property ParentGroup As Shape
            Get
                Return If(Coll Is Nothing, Nothing, TryCast(Coll.Owner, Shape))
            End Get
        End Property
        Public ReadOnly Property Connector As MsoTriState
            Get
                Return If(IsConnector, MsoTriState.msoTrue, MsoTriState.msoFalse)
            End Get
        End Property
        Public ReadOnly Property ConnectorFormat As ConnectorFormat
            Get
                If Not IsConnector Then Throw New COMException("This shape is not a connector.")
                Return New ConnectorFormat(Me)
            End Get
        End Property
        ''' <summary>
        ''' Fixed at 4 for every shape in this stub. In PowerPoint the count depends on the shape's
        ''' geometry; an oval, for instance, has more sites.
        ''' </summary>
        Public ReadOnly Property ConnectionSiteCount As Integer = 4
        Public ReadOnly Property PlaceholderFormat As PlaceholderFormat
            Get
                If PlaceholderKind = 0 Then Throw New COMException("This shape is not a placeholder.")
                Return New PlaceholderFormat With {.Kind = PlaceholderKind}
            End Get
        End Property
        Public ReadOnly Property Fill As FillFormat
            Get
                Return FillData
            End Get
        End Property
        Public ReadOnly Property Line As LineFormat
            Get
                Return LineData
            End Get
        End Property
        Public ReadOnly Property HasTextFrame As MsoTriState
            Get
                Return If(FrameData Is Nothing, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property
        Public ReadOnly Property TextFrame As TextFrame
            Get
                If FrameData Is Nothing Then Throw New COMException("This shape does not have a text frame.")
                Return FrameData
            End Get
        End Property
        Public ReadOnly Property TextFrame2 As TextFrame2
            Get
                Return New TextFrame2(TextFrame)
            End Get
        End Property
        Public ReadOnly Property HasTable As MsoTriState
            Get
                Return If(TableData Is Nothing, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property
        Public ReadOnly Property Table As Table
            Get
                If TableData Is Nothing Then Throw New COMException("This shape does not have a table.")
                Return TableData
            End Get
        End Property
        Public ReadOnly Property HasChart As MsoTriState
            Get
                Return If(ChartData Is Nothing, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property
        Public ReadOnly Property Chart As Chart
            Get
                If ChartData Is Nothing Then Throw New COMException("This shape does not have a chart.")
                Return ChartData
            End Get
        End Property
        Public ReadOnly Property GroupItems As GroupShapes
            Get
                If ChildShapes Is Nothing Then Throw New COMException("This shape is not a group.")
                Return New GroupShapes(ChildShapes)
            End Get
        End Property
        Public ReadOnly Property ZOrderPosition As Integer
            Get
                Return Coll.Items.IndexOf(Me) + 1
            End Get
        End Property

        ' Geometry: a group spans its members, a table its rows and columns, a cell its place in the table.
        Public Property Left As Single
            Get
                If CellOf IsNot Nothing Then Return CellOf.Tbl.Owner.Left + CellOf.Tbl.ColW.Take(CellOf.Col - 1).Sum()
                If ChildShapes IsNot Nothing AndAlso ChildShapes.Count > 0 Then Return ChildShapes.Items.Min(Function(s) s.Left)
                Return L
            End Get
            Set(value As Single)
                If ChildShapes IsNot Nothing Then
                    Dim d = value - Left
                    ChildShapes.Items.ForEach(Sub(s) s.Left += d)
                ElseIf IsConnector OrElse Kind = MsoShapeType.msoLine Then
                    Dim d = value - L
                    SetEnds(Ends(0) + d, Ends(1), Ends(2) + d, Ends(3))
                Else
                    L = value
                End If
            End Set
        End Property
        Public Property Top As Single
            Get
                If CellOf IsNot Nothing Then Return CellOf.Tbl.Owner.Top + CellOf.Tbl.RowH.Take(CellOf.Row - 1).Sum()
                If ChildShapes IsNot Nothing AndAlso ChildShapes.Count > 0 Then Return ChildShapes.Items.Min(Function(s) s.Top)
                Return T
            End Get
            Set(value As Single)
                If ChildShapes IsNot Nothing Then
                    Dim d = value - Top
                    ChildShapes.Items.ForEach(Sub(s) s.Top += d)
                ElseIf IsConnector OrElse Kind = MsoShapeType.msoLine Then
                    Dim d = value - T
                    SetEnds(Ends(0), Ends(1) + d, Ends(2), Ends(3) + d)
                Else
                    T = value
                End If
            End Set
        End Property
        Public Property Width As Single
            Get
                If CellOf IsNot Nothing Then Return CellOf.Tbl.ColW(CellOf.Col - 1)
                If TableData IsNot Nothing Then Return TableData.ColW.Sum()
                If ChildShapes IsNot Nothing AndAlso ChildShapes.Count > 0 Then Return ChildShapes.Items.Max(Function(s) s.Left + s.Width) - Left
                Return W
            End Get
            Set(value As Single)
                If TableData IsNot Nothing Then
                    Dim f = value / Math.Max(Width, 0.01F)
                    For i = 0 To TableData.ColW.Count - 1
                        TableData.ColW(i) *= f
                    Next
                ElseIf ChildShapes IsNot Nothing Then
                    Dim f = value / Math.Max(Width, 0.01F), x0 = Left
                    For Each s In ChildShapes.Items
                        s.Left = x0 + (s.Left - x0) * f
                        s.Width *= f
                    Next
                ElseIf IsConnector OrElse Kind = MsoShapeType.msoLine Then
                    SetEnds(Ends(0), Ends(1), If(Ends(2) >= Ends(0), Ends(0) + value, Ends(0) - value), Ends(3))
                Else
                    If LockAspectRatio = MsoTriState.msoTrue AndAlso W > 0 Then H *= value / W
                    W = value
                End If
            End Set
        End Property
        Public Property Height As Single
            Get
                If CellOf IsNot Nothing Then Return CellOf.Tbl.RowH(CellOf.Row - 1)
                If TableData IsNot Nothing Then Return TableData.RowH.Sum()
                If ChildShapes IsNot Nothing AndAlso ChildShapes.Count > 0 Then Return ChildShapes.Items.Max(Function(s) s.Top + s.Height) - Top
                Return H
            End Get
            Set(value As Single)
                If TableData IsNot Nothing Then
                    Dim f = value / Math.Max(Height, 0.01F)
                    For i = 0 To TableData.RowH.Count - 1
                        TableData.RowH(i) *= f
                    Next
                ElseIf ChildShapes IsNot Nothing Then
                    Dim f = value / Math.Max(Height, 0.01F), y0 = Top
                    For Each s In ChildShapes.Items
                        s.Top = y0 + (s.Top - y0) * f
                        s.Height *= f
                    Next
                ElseIf IsConnector OrElse Kind = MsoShapeType.msoLine Then
                    SetEnds(Ends(0), Ends(1), Ends(2), If(Ends(3) >= Ends(1), Ends(1) + value, Ends(1) - value))
                Else
                    If LockAspectRatio = MsoTriState.msoTrue AndAlso H > 0 Then W *= value / H
                    H = value
                End If
            End Set
        End Property

        Friend Sub SetEnds(bx As Single, by As Single, ex As Single, ey As Single)
            Ends = {bx, by, ex, ey}
            L = Math.Min(bx, ex) : T = Math.Min(by, ey)
            W = Math.Abs(ex - bx) : H = Math.Abs(ey - by)
        End Sub
        ' Connection sites counted anticlockwise from the top: 1 top, 2 left, 3 bottom, 4 right.
        Friend Function SitePoint(site As Integer) As Single()
            Select Case site
                Case 1 : Return {Left + Width / 2, Top}
                Case 2 : Return {Left, Top + Height / 2}
                Case 3 : Return {Left + Width / 2, Top + Height}
                Case Else : Return {Left + Width, Top + Height / 2}
            End Select
        End Function
        Friend Sub Reroute()
            Dim b = If(BeginId = 0, Nothing, Coll.Items.FirstOrDefault(Function(s) s.ShapeId = BeginId))
            Dim e = If(EndId = 0, Nothing, Coll.Items.FirstOrDefault(Function(s) s.ShapeId = EndId))
            Dim bp = If(b Is Nothing, {Ends(0), Ends(1)}, b.SitePoint(BeginSite))
            Dim ep = If(e Is Nothing, {Ends(2), Ends(3)}, e.SitePoint(EndSite))
            SetEnds(bp(0), bp(1), ep(0), ep(1))
        End Sub
        Public Sub RerouteConnections()
            If IsConnector Then Reroute()
        End Sub

        Public Sub [Select](Optional Replace As MsoTriState = MsoTriState.msoTrue)
            Pres.Window.Sel.SelectShapes({Me}, Replace <> MsoTriState.msoFalse)
        End Sub
        Public Sub Delete()
            Coll.Items.Remove(Me)
        End Sub
        Public Function Duplicate() As ShapeRange
            Dim c = Coll.Adopt(PlainFile.Clone(Me))
            c.ShapeName = ShapeName
            Return New ShapeRange({c})
        End Function
        Public Sub Copy()
            ClipShapes = PlainFile.Text(New List(Of Shape) From {Me})
        End Sub
        Public Sub Cut()
            Copy()
            Delete()
        End Sub
        Public Sub ZOrder(ZOrderCmd As MsoZOrderCmd)
            Dim i = Coll.Items.IndexOf(Me)
            Coll.Items.RemoveAt(i)
            Select Case ZOrderCmd
                Case MsoZOrderCmd.msoBringToFront : Coll.Items.Add(Me)
                Case MsoZOrderCmd.msoSendToBack : Coll.Items.Insert(0, Me)
                Case MsoZOrderCmd.msoBringForward : Coll.Items.Insert(Math.Min(i + 1, Coll.Items.Count), Me)
                Case Else : Coll.Items.Insert(Math.Max(i - 1, 0), Me)
            End Select
        End Sub
        Public Sub IncrementLeft(Increment As Single)
            Left += Increment
        End Sub
        Public Sub IncrementTop(Increment As Single)
            Top += Increment
        End Sub
        Public Sub IncrementRotation(Increment As Single)
            Rotation += Increment
        End Sub
        Public Sub Flip(FlipCmd As Integer)
            If FlipCmd = 0 Then HorizontalFlip = If(HorizontalFlip = MsoTriState.msoTrue, MsoTriState.msoFalse, MsoTriState.msoTrue) Else VerticalFlip = If(VerticalFlip = MsoTriState.msoTrue, MsoTriState.msoFalse, MsoTriState.msoTrue)
        End Sub
        Public Function Ungroup() As ShapeRange
            Return New ShapeRange({Me}).Ungroup()
        End Function
    End Class

    Public Class ConnectorFormat
        Private ReadOnly S As Shape
        Friend Sub New(s As Shape)
            Me.S = s
        End Sub
        Public ReadOnly Property Type As MsoConnectorType
            Get
                Return S.ConnectorKind
            End Get
        End Property
        Public Sub BeginConnect(ConnectedShape As Shape, ConnectionSite As Integer)
            S.BeginId = ConnectedShape.ShapeId
            S.BeginSite = ConnectionSite
            S.Reroute()
        End Sub
        Public Sub EndConnect(ConnectedShape As Shape, ConnectionSite As Integer)
            S.EndId = ConnectedShape.ShapeId
            S.EndSite = ConnectionSite
            S.Reroute()
        End Sub
        Public Sub BeginDisconnect()
            S.BeginId = 0
        End Sub
        Public Sub EndDisconnect()
            S.EndId = 0
        End Sub
        Public ReadOnly Property BeginConnected As MsoTriState
            Get
                Return If(S.BeginId = 0, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property
        Public ReadOnly Property EndConnected As MsoTriState
            Get
                Return If(S.EndId = 0, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property
        Public ReadOnly Property BeginConnectedShape As Shape
            Get
                Return S.Coll.Items.First(Function(x) x.ShapeId = S.BeginId)
            End Get
        End Property
        Public ReadOnly Property EndConnectedShape As Shape
            Get
                Return S.Coll.Items.First(Function(x) x.ShapeId = S.EndId)
            End Get
        End Property
        Public ReadOnly Property BeginConnectionSite As Integer
            Get
                Return S.BeginSite
            End Get
        End Property
        Public ReadOnly Property EndConnectionSite As Integer
            Get
                Return S.EndSite
            End Get
        End Property
    End Class

    ' Several shapes taken together: reads from the first, writes to all.
    Public Class ShapeRange
        Implements IEnumerable
        Friend ReadOnly Items As List(Of Shape)
        Friend Sub New(shapes As IEnumerable(Of Shape))
            Items = shapes.ToList()
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Object) As Shape
            Get
                If TypeOf index Is String Then Return Items.First(Function(s) s.Name = CStr(index))
                Return Items(CInt(index) - 1)
            End Get
        End Property
        Private ReadOnly Property First As Shape
            Get
                If Items.Count = 0 Then Throw New COMException("The range is empty.")
                Return Items(0)
            End Get
        End Property
        Public Property Left As Single
            Get
                Return First.Left
            End Get
            Set(value As Single)
                Items.ForEach(Sub(s) s.Left = value)
            End Set
        End Property
        Public Property Top As Single
            Get
                Return First.Top
            End Get
            Set(value As Single)
                Items.ForEach(Sub(s) s.Top = value)
            End Set
        End Property
        Public Property Width As Single
            Get
                Return First.Width
            End Get
            Set(value As Single)
                Items.ForEach(Sub(s) s.Width = value)
            End Set
        End Property
        Public Property Height As Single
            Get
                Return First.Height
            End Get
            Set(value As Single)
                Items.ForEach(Sub(s) s.Height = value)
            End Set
        End Property
        Public Property Rotation As Single
            Get
                Return First.Rotation
            End Get
            Set(value As Single)
                Items.ForEach(Sub(s) s.Rotation = value)
            End Set
        End Property
        Public Property Name As String
            Get
                Return First.Name
            End Get
            Set(value As String)
                Items.ForEach(Sub(s) s.Name = value)
            End Set
        End Property
        Public Property Visible As MsoTriState
            Get
                Return First.Visible
            End Get
            Set(value As MsoTriState)
                Items.ForEach(Sub(s) s.Visible = value)
            End Set
        End Property
        Public Property LockAspectRatio As MsoTriState
            Get
                Return First.LockAspectRatio
            End Get
            Set(value As MsoTriState)
                Items.ForEach(Sub(s) s.LockAspectRatio = value)
            End Set
        End Property
        Public ReadOnly Property Id As Integer
            Get
                Return First.Id
            End Get
        End Property
        Public ReadOnly Property Type As MsoShapeType
            Get
                Return If(Items.Select(Function(s) s.Type).Distinct().Count() = 1, First.Type, MsoShapeType.msoShapeTypeMixed)
            End Get
        End Property
        Public ReadOnly Property AutoShapeType As MsoAutoShapeType
            Get
                Return First.AutoShapeType
            End Get
        End Property
        Public ReadOnly Property Parent As Object
            Get
                Return First.Parent
            End Get
        End Property
        Public ReadOnly Property ParentGroup As Shape
            Get
                Return First.ParentGroup
            End Get
        End Property
        Public ReadOnly Property Tags As Tags
            Get
                Return First.Tags
            End Get
        End Property
        Public ReadOnly Property Fill As FillFormat
            Get
                Return FillFormat.Over(Items.Select(Function(s) s.Fill))
            End Get
        End Property
        Public ReadOnly Property Line As LineFormat
            Get
                Return LineFormat.Over(Items.Select(Function(s) s.Line))
            End Get
        End Property
        Public ReadOnly Property HasTextFrame As MsoTriState
            Get
                Return First.HasTextFrame
            End Get
        End Property
        Public ReadOnly Property TextFrame As TextFrame
            Get
                Return First.TextFrame
            End Get
        End Property
        Public ReadOnly Property TextFrame2 As TextFrame2
            Get
                Return First.TextFrame2
            End Get
        End Property
        Public ReadOnly Property HasTable As MsoTriState
            Get
                Return First.HasTable
            End Get
        End Property
        Public ReadOnly Property Table As Table
            Get
                Return First.Table
            End Get
        End Property
        Public ReadOnly Property HasChart As MsoTriState
            Get
                Return First.HasChart
            End Get
        End Property
        Public ReadOnly Property Chart As Chart
            Get
                Return First.Chart
            End Get
        End Property
        Public ReadOnly Property GroupItems As GroupShapes
            Get
                Return First.GroupItems
            End Get
        End Property
        Public ReadOnly Property PlaceholderFormat As PlaceholderFormat
            Get
                Return First.PlaceholderFormat
            End Get
        End Property
        Public ReadOnly Property Connector As MsoTriState
            Get
                Return First.Connector
            End Get
        End Property
        Public ReadOnly Property ConnectorFormat As ConnectorFormat
            Get
                Return First.ConnectorFormat
            End Get
        End Property
        Public ReadOnly Property ZOrderPosition As Integer
            Get
                Return First.ZOrderPosition
            End Get
        End Property

        Public Sub [Select](Optional Replace As MsoTriState = MsoTriState.msoTrue)
            If Items.Count > 0 Then Items(0).Pres.Window.Sel.SelectShapes(Items, Replace <> MsoTriState.msoFalse)
        End Sub
        Public Sub Delete()
            Items.ForEach(Sub(s) s.Delete())
        End Sub
        Public Sub Copy()
            ClipShapes = PlainFile.Text(Items)
        End Sub
        Public Sub Cut()
            Copy()
            Delete()
        End Sub
        Public Function Duplicate() As ShapeRange
            Return New ShapeRange(Items.Select(Function(s) s.Duplicate().Items(0)).ToList())
        End Function
        Public Sub ZOrder(ZOrderCmd As MsoZOrderCmd)
            Items.ForEach(Sub(s) s.ZOrder(ZOrderCmd))
        End Sub
        Public Sub IncrementLeft(Increment As Single)
            Items.ForEach(Sub(s) s.Left += Increment)
        End Sub
        Public Sub IncrementTop(Increment As Single)
            Items.ForEach(Sub(s) s.Top += Increment)
        End Sub
        Public Sub IncrementRotation(Increment As Single)
            Items.ForEach(Sub(s) s.Rotation += Increment)
        End Sub
        ''' <summary>
        ''' Groups a range of any size here, even a single shape. PowerPoint needs at least two
        ''' shapes to form a group and raises an error otherwise.
        ''' </summary>
        Public Function Group() As Shape
            Dim c = First.Coll
            Dim at = Items.Min(Function(s) c.Items.IndexOf(s))
            Dim g As New Shape With {.Kind = MsoShapeType.msoGroup, .ChildShapes = New Shapes()}
            For Each s In Items
                c.Items.Remove(s)
                g.ChildShapes.Items.Add(s)
            Next
            c.Adopt(g, "Group")
            c.Items.Remove(g)
            c.Items.Insert(at, g)
            Return g
        End Function
        Public Function Ungroup() As ShapeRange
            Dim out As New List(Of Shape)
            For Each g In Items
                If g.ChildShapes Is Nothing Then Throw New COMException("This shape is not a group.")
                Dim c = g.Coll
                Dim at = c.Items.IndexOf(g)
                c.Items.Remove(g)
                For Each s In g.ChildShapes.Items
                    c.Items.Insert(at, s)
                    s.Attach(c)
                    at += 1
                    out.Add(s)
                Next
            Next
            Return New ShapeRange(out)
        End Function
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

End Namespace
