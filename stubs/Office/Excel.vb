' Stand-in for the host program: Microsoft Excel, in memory. One running Excel: every Application sees the same workbooks.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel
    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
        xlSeriesAxis = 3
    End Enum

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Private Shared ReadOnly RunningWorkbooks As New Workbooks()
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return RunningWorkbooks
            End Get
        End Property
    End Class

    Public Class Workbooks
        Inherits List(Of Workbook)

        Default Public Shadows ReadOnly Property Item(Index As Integer) As Workbook
            Get
                Return MyBase.Item(Index - 1)
            End Get
        End Property

        Public Overloads Function Add() As Workbook
            Dim book As New Workbook()
            book.Worksheets.Add(New Worksheet())
            Add(book)
            Return book
        End Function

        ''' <summary>The stand-in reads no workbook file: the file must exist, the workbook opens with one empty sheet.</summary>
        Public Function Open(Filename As String) As Workbook
            If Not IO.File.Exists(Filename) Then Throw New IO.FileNotFoundException("Excel cannot find the file.", Filename)
            Dim book = Add()
            book.FullName = Filename
            Return book
        End Function
    End Class

    Public Class Workbook
        Public Property FullName As String
        Public ReadOnly Property Worksheets As New Sheets()

        Public ReadOnly Property Sheets As Sheets
            Get
                Return Worksheets
            End Get
        End Property

        ''' <summary>
        ''' Only records the new name and writes no file, unlike Excel's SaveAs, which saves the
        ''' workbook to disk.
        ''' </summary>
        Public Sub SaveAs(Filename As String)
            FullName = Filename
        End Sub
    End Class

    Public Class Sheets
        Inherits List(Of Worksheet)

        Default Public Shadows ReadOnly Property Item(Index As Integer) As Worksheet
            Get
                Return MyBase.Item(Index - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend ReadOnly Values As New Dictionary(Of (Integer, Integer), Object)

        ''' <summary>All cells; Cells(row, column) is one cell.</summary>
        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Cells
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly Sheet As Worksheet
        Private ReadOnly Row, Column As Integer

        Friend Sub New(sheet As Worksheet, row As Integer, column As Integer)
            Me.Sheet = sheet : Me.Row = row : Me.Column = column
        End Sub

        ''' <summary>Cells(row, column) gives that cell; one argument (Columns("A:C")) gives the same range.</summary>
        Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Range
            Get
                If ColumnIndex Is Nothing Then Return Me
                Return New Range(Sheet, Row + CInt(RowIndex) - 1, Column + CInt(ColumnIndex) - 1)
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes one cell only, so Value of Cells or of Columns("A:C") reaches just cell
        ''' A1, where Excel gives a two-dimensional array or sets every cell of the range.
        ''' </summary>
        Public Property Value As Object
            Get
                Dim v As Object = Nothing
                Sheet.Values.TryGetValue((Row, Column), v)
                Return v
            End Get
            Set(v As Object)
                Sheet.Values((Row, Column)) = v
            End Set
        End Property

        ''' <summary>
        ''' Does nothing and returns Nothing, where Excel resizes the columns or rows to fit their
        ''' contents.
        ''' </summary>
        Public Function AutoFit() As Object
            Return Nothing
        End Function
    End Class
End Namespace
