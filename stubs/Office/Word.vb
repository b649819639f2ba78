' Stand-in for the host program: Microsoft Word, in memory. One running Word: every Application sees the same documents.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Word
    <ComVisible(True), ProgId("Word.Application")>
    Public Class Application
        Private Shared ReadOnly RunningDocuments As New Documents()
        Public Property Visible As Boolean

        Public ReadOnly Property Documents As Documents
            Get
                Return RunningDocuments
            End Get
        End Property
    End Class

    Public Class Documents
        Inherits List(Of Document)

        Default Public Shadows ReadOnly Property Item(Index As Integer) As Document
            Get
                Return MyBase.Item(Index - 1)
            End Get
        End Property

        Public Overloads Function Add() As Document
            Dim doc As New Document()
            Add(doc)
            Return doc
        End Function
    End Class

    Public Class Document
        ''' <summary>The document's text (tables are kept apart, in Tables).</summary>
        Public ReadOnly Property Content As New Range()
        Public ReadOnly Property Tables As New Tables()

        ''' <summary>A place in the document, where a table can be added.</summary>
        Public Function Range(Optional Start As Object = Nothing, Optional [End] As Object = Nothing) As Range
            ' Gives a new empty Range tied to neither Content nor Tables, unlike Word, where
            ' Range() without arguments spans the whole text of the document.
            Return New Range()
        End Function
    End Class

    Public Class Range
        Public Property Text As String = ""

        Public Sub InsertAfter(Text As String)
            Me.Text &= Text
        End Sub
    End Class

    Public Class Tables
        Inherits List(Of Table)

        Default Public Shadows ReadOnly Property Item(Index As Integer) As Table
            Get
                Return MyBase.Item(Index - 1)
            End Get
        End Property

        ''' <summary>
        ''' Range is ignored here, while Word places the new table at that range.
        ''' </summary>
        Public Overloads Function Add(Range As Range, NumRows As Integer, NumColumns As Integer) As Table
            Dim tbl As New Table(NumRows, NumColumns)
            Add(tbl)
            Return tbl
        End Function
    End Class

    Public Class Table
        Private ReadOnly Cells(,) As Cell

        Friend Sub New(rows As Integer, columns As Integer)
            ReDim Cells(rows - 1, columns - 1)
            For r = 0 To rows - 1
                For c = 0 To columns - 1
                    Cells(r, c) = New Cell()
                Next
            Next
        End Sub

        Public Function Cell(Row As Integer, Column As Integer) As Cell
            Return Cells(Row - 1, Column - 1)
        End Function
    End Class

    Public Class Cell
        Public ReadOnly Property Range As New Range()
    End Class
End Namespace
