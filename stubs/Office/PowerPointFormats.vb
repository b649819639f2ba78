' Stand-in for the host program (PowerPoint): format objects. A format taken over several paragraphs or shapes
' reads from the first and writes to all (generated from a short list of properties).
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint
    <Serializable> Partial Public Class Font
        <NonSerialized> Friend Links As List(Of Font)
        ''' <summary>
        ''' A single item is returned as it is, and several items become a new Font that keeps them
        ''' as Links. Reading such a combined format gives the first item's value even where the
        ''' items differ, whereas PowerPoint reports a mixed value in that case, such as
        ''' msoTriStateMixed for Bold or ppAlignmentMixed for Alignment. The other Over functions in
        ''' this file work the same way.
        ''' </summary>
        Friend Shared Function Over(items As IEnumerable(Of Font)) As Font
            Dim l = items.ToList()
            Return If(l.Count = 1, l(0), New Font With {.Links = l})
        End Function
        ''' <summary>
        ''' Every new Font starts as Calibri 18 here, whereas PowerPoint takes a text's font from
        ''' its placeholder, master and theme.
        ''' </summary>
        Private _Name As String = "Calibri"
        Public Property Name As String
            Get
                If Links IsNot Nothing Then Return Links(0).Name
                Return _Name
            End Get
            Set(value As String)
                If Links Is Nothing Then _Name = value Else Links.ForEach(Sub(l) l.Name = value)
            End Set
        End Property
        Private _Size As Single = 18
        Public Property Size As Single
            Get
                If Links IsNot Nothing Then Return Links(0).Size
                Return _Size
            End Get
            Set(value As Single)
                If Links Is Nothing Then _Size = value Else Links.ForEach(Sub(l) l.Size = value)
            End Set
        End Property
        Private _Bold As MsoTriState = MsoTriState.msoFalse
        Public Property Bold As MsoTriState
            Get
                If Links IsNot Nothing Then Return Links(0).Bold
                Return _Bold
            End Get
            Set(value As MsoTriState)
                If Links Is Nothing Then _Bold = value Else Links.ForEach(Sub(l) l.Bold = value)
            End Set
        End Property
        Private _Italic As MsoTriState = MsoTriState.msoFalse
        Public Property Italic As MsoTriState
            Get
                If Links IsNot Nothing Then Return Links(0).Italic
                Return _Italic
            End Get
            Set(value As MsoTriState)
                If Links Is Nothing Then _Italic = value Else Links.ForEach(Sub(l) l.Italic = value)
            End Set
        End Property
        Private _Underline As MsoTriState = MsoTriState.msoFalse
        Public Property Underline As MsoTriState
            Get
                If Links IsNot Nothing Then Return Links(0).Underline
                Return _Underline
            End Get
            Set(value As MsoTriState)
                If Links Is Nothing Then _Underline = value Else Links.ForEach(Sub(l) l.Underline = value)
            End Set
        End Property
        Private _Color As New ColorFormat()
        Public ReadOnly Property Color As ColorFormat
            Get
                If Links IsNot Nothing Then Return ColorFormat.Over(Links.Select(Function(l) l.Color))
                Return _Color
            End Get
        End Property
    End Class
    <Serializable> Partial Public Class FillFormat
        <NonSerialized> Friend Links As List(Of FillFormat)
        Friend Shared Function Over(items As IEnumerable(Of FillFormat)) As FillFormat
            Dim l = items.ToList()
            Return If(l.Count = 1, l(0), New FillFormat With {.Links = l})
        End Function
        Private _Visible As MsoTriState = MsoTriState.msoTrue
        Public Property Visible As MsoTriState
            Get
                If Links IsNot Nothing Then Return Links(0).Visible
                Return _Visible
            End Get
            Set(value As MsoTriState)
                If Links Is Nothing Then _Visible = value Else Links.ForEach(Sub(l) l.Visible = value)
            End Set
        End Property
        Private _Transparency As Single = 0
        Public Property Transparency As Single
            Get
                If Links IsNot Nothing Then Return Links(0).Transparency
                Return _Transparency
            End Get
            Set(value As Single)
                If Links Is Nothing Then _Transparency = value Else Links.ForEach(Sub(l) l.Transparency = value)
            End Set
        End Property
        ''' <summary>
        ''' This can be set in this stub, but in PowerPoint FillFormat.Type is read-only and changes
        ''' only through methods such as Solid or UserPicture.
        ''' </summary>
        Private _Type As MsoFillType = MsoFillType.msoFillSolid
        Public Property Type As MsoFillType
            Get
                If Links IsNot Nothing Then Return Links(0).Type
                Return _Type
            End Get
            Set(value As MsoFillType)
                If Links Is Nothing Then _Type = value Else Links.ForEach(Sub(l) l.Type = value)
            End Set
        End Property
        ''' <summary>
        ''' This is also read-only in PowerPoint, where a gradient style is chosen by methods such
        ''' as TwoColorGradient, but this stub lets it be assigned directly.
        ''' </summary>
        Private _GradientStyle As MsoGradientStyle = MsoGradientStyle.msoGradientHorizontal
        Public Property GradientStyle As MsoGradientStyle
            Get
                If Links IsNot Nothing Then Return Links(0).GradientStyle
                Return _GradientStyle
            End Get
            Set(value As MsoGradientStyle)
                If Links Is Nothing Then _GradientStyle = value Else Links.ForEach(Sub(l) l.GradientStyle = value)
            End Set
        End Property
        Private _PictureFile As String = Nothing
        Public Property PictureFile As String
            Get
                If Links IsNot Nothing Then Return Links(0).PictureFile
                Return _PictureFile
            End Get
            Set(value As String)
                If Links Is Nothing Then _PictureFile = value Else Links.ForEach(Sub(l) l.PictureFile = value)
            End Set
        End Property
        Private _ForeColor As New ColorFormat()
        Public ReadOnly Property ForeColor As ColorFormat
            Get
                If Links IsNot Nothing Then Return ColorFormat.Over(Links.Select(Function(l) l.ForeColor))
                Return _ForeColor
            End Get
        End Property
        Private _BackColor As New ColorFormat()
        Public ReadOnly Property BackColor As ColorFormat
            Get
                If Links IsNot Nothing Then Return ColorFormat.Over(Links.Select(Function(l) l.BackColor))
                Return _BackColor
            End Get
        End Property
    End Class
    <Serializable> Partial Public Class LineFormat
        <NonSerialized> Friend Links As List(Of LineFormat)
        Friend Shared Function Over(items As IEnumerable(Of LineFormat)) As LineFormat
            Dim l = items.ToList()
            Return If(l.Count = 1, l(0), New LineFormat With {.Links = l})
        End Function
        Private _Visible As MsoTriState = MsoTriState.msoTrue
        Public Property Visible As MsoTriState
            Get
                If Links IsNot Nothing Then Return Links(0).Visible
                Return _Visible
            End Get
            Set(value As MsoTriState)
                If Links Is Nothing Then _Visible = value Else Links.ForEach(Sub(l) l.Visible = value)
            End Set
        End Property
        Private _Weight As Single = 0.75
        Public Property Weight As Single
            Get
                If Links IsNot Nothing Then Return Links(0).Weight
                Return _Weight
            End Get
            Set(value As Single)
                If Links Is Nothing Then _Weight = value Else Links.ForEach(Sub(l) l.Weight = value)
            End Set
        End Property
        Private _DashStyle As MsoLineDashStyle = MsoLineDashStyle.msoLineSolid
        Public Property DashStyle As MsoLineDashStyle
            Get
                If Links IsNot Nothing Then Return Links(0).DashStyle
                Return _DashStyle
            End Get
            Set(value As MsoLineDashStyle)
                If Links Is Nothing Then _DashStyle = value Else Links.ForEach(Sub(l) l.DashStyle = value)
            End Set
        End Property
        Private _Transparency As Single = 0
        Public Property Transparency As Single
            Get
                If Links IsNot Nothing Then Return Links(0).Transparency
                Return _Transparency
            End Get
            Set(value As Single)
                If Links Is Nothing Then _Transparency = value Else Links.ForEach(Sub(l) l.Transparency = value)
            End Set
        End Property
        Private _ForeColor As New ColorFormat()
        Public ReadOnly Property ForeColor As ColorFormat
            Get
                If Links IsNot Nothing Then Return ColorFormat.Over(Links.Select(Function(l) l.ForeColor))
                Return _ForeColor
            End Get
        End Property
        Private _BackColor As New ColorFormat()
        Public ReadOnly Property BackColor As ColorFormat
            Get
                If Links IsNot Nothing Then Return ColorFormat.Over(Links.Select(Function(l) l.BackColor))
                Return _BackColor
            End Get
        End Property
    End Class
    <Serializable> Partial Public Class ParagraphFormat
        <NonSerialized> Friend Links As List(Of ParagraphFormat)
        Friend Shared Function Over(items As IEnumerable(Of ParagraphFormat)) As ParagraphFormat
            Dim l = items.ToList()
            Return If(l.Count = 1, l(0), New ParagraphFormat With {.Links = l})
        End Function
        Private _Alignment As PpParagraphAlignment = PpParagraphAlignment.ppAlignLeft
        Public Property Alignment As PpParagraphAlignment
            Get
                If Links IsNot Nothing Then Return Links(0).Alignment
                Return _Alignment
            End Get
            Set(value As PpParagraphAlignment)
                If Links Is Nothing Then _Alignment = value Else Links.ForEach(Sub(l) l.Alignment = value)
            End Set
        End Property
        ''' <summary>
        ''' PowerPoint's ParagraphFormat has no IndentLevel, FirstLineIndent or LeftIndent. There,
        ''' IndentLevel belongs to TextRange, and the indents belong to ParagraphFormat2 or the
        ''' ruler.
        ''' </summary>
        Private _IndentLevel As Integer = 1
        Public Property IndentLevel As Integer
            Get
                If Links IsNot Nothing Then Return Links(0).IndentLevel
                Return _IndentLevel
            End Get
            Set(value As Integer)
                If Links Is Nothing Then _IndentLevel = value Else Links.ForEach(Sub(l) l.IndentLevel = value)
            End Set
        End Property
        Private _SpaceBefore As Single = 0
        Public Property SpaceBefore As Single
            Get
                If Links IsNot Nothing Then Return Links(0).SpaceBefore
                Return _SpaceBefore
            End Get
            Set(value As Single)
                If Links Is Nothing Then _SpaceBefore = value Else Links.ForEach(Sub(l) l.SpaceBefore = value)
            End Set
        End Property
        Private _SpaceAfter As Single = 0
        Public Property SpaceAfter As Single
            Get
                If Links IsNot Nothing Then Return Links(0).SpaceAfter
                Return _SpaceAfter
            End Get
            Set(value As Single)
                If Links Is Nothing Then _SpaceAfter = value Else Links.ForEach(Sub(l) l.SpaceAfter = value)
            End Set
        End Property
        Private _SpaceWithin As Single = 1
        Public Property SpaceWithin As Single
            Get
                If Links IsNot Nothing Then Return Links(0).SpaceWithin
                Return _SpaceWithin
            End Get
            Set(value As Single)
                If Links Is Nothing Then _SpaceWithin = value Else Links.ForEach(Sub(l) l.SpaceWithin = value)
            End Set
        End Property
        Private _FirstLineIndent As Single = 0
        Public Property FirstLineIndent As Single
            Get
                If Links IsNot Nothing Then Return Links(0).FirstLineIndent
                Return _FirstLineIndent
            End Get
            Set(value As Single)
                If Links Is Nothing Then _FirstLineIndent = value Else Links.ForEach(Sub(l) l.FirstLineIndent = value)
            End Set
        End Property
        Private _LeftIndent As Single = 0
        Public Property LeftIndent As Single
            Get
                If Links IsNot Nothing Then Return Links(0).LeftIndent
                Return _LeftIndent
            End Get
            Set(value As Single)
                If Links Is Nothing Then _LeftIndent = value Else Links.ForEach(Sub(l) l.LeftIndent = value)
            End Set
        End Property
        Private _Bullet As New BulletFormat()
        Public ReadOnly Property Bullet As BulletFormat
            Get
                If Links IsNot Nothing Then Return BulletFormat.Over(Links.Select(Function(l) l.Bullet))
                Return _Bullet
            End Get
        End Property
    End Class
    <Serializable> Partial Public Class BulletFormat
        <NonSerialized> Friend Links As List(Of BulletFormat)
        Friend Shared Function Over(items As IEnumerable(Of BulletFormat)) As BulletFormat
            Dim l = items.ToList()
            Return If(l.Count = 1, l(0), New BulletFormat With {.Links = l})
        End Function
        Private _Visible As MsoTriState = MsoTriState.msoFalse
        Public Property Visible As MsoTriState
            Get
                If Links IsNot Nothing Then Return Links(0).Visible
                Return _Visible
            End Get
            Set(value As MsoTriState)
                If Links Is Nothing Then _Visible = value Else Links.ForEach(Sub(l) l.Visible = value)
            End Set
        End Property
        Private _Type As PpBulletType = PpBulletType.ppBulletNone
        Public Property Type As PpBulletType
            Get
                If Links IsNot Nothing Then Return Links(0).Type
                Return _Type
            End Get
            Set(value As PpBulletType)
                If Links Is Nothing Then _Type = value Else Links.ForEach(Sub(l) l.Type = value)
            End Set
        End Property
        Private _Character As Integer = 8226
        Public Property Character As Integer
            Get
                If Links IsNot Nothing Then Return Links(0).Character
                Return _Character
            End Get
            Set(value As Integer)
                If Links Is Nothing Then _Character = value Else Links.ForEach(Sub(l) l.Character = value)
            End Set
        End Property
        Private _RelativeSize As Single = 1
        Public Property RelativeSize As Single
            Get
                If Links IsNot Nothing Then Return Links(0).RelativeSize
                Return _RelativeSize
            End Get
            Set(value As Single)
                If Links Is Nothing Then _RelativeSize = value Else Links.ForEach(Sub(l) l.RelativeSize = value)
            End Set
        End Property
        ''' <summary>
        ''' This is a plain Integer here, so any number is accepted, whereas PowerPoint types
        ''' BulletFormat.Style as the PpNumberedBulletStyle enum.
        ''' </summary>
        Private _Style As Integer = 0
        Public Property Style As Integer
            Get
                If Links IsNot Nothing Then Return Links(0).Style
                Return _Style
            End Get
            Set(value As Integer)
                If Links Is Nothing Then _Style = value Else Links.ForEach(Sub(l) l.Style = value)
            End Set
        End Property
        Private _Font As New Font()
        Public ReadOnly Property Font As Font
            Get
                If Links IsNot Nothing Then Return Font.Over(Links.Select(Function(l) l.Font))
                Return _Font
            End Get
        End Property
    End Class
End Namespace
