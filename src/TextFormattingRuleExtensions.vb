Imports System.Runtime.CompilerServices
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>
''' The Global Check rows' fix (FixSpaceMatch, FixCellFont, FixChartFonts) and show (ShowSpaceMatch)
''' actions for spacing and fonts, carried out by TextFormattingRule.
''' </summary>
Module TextFormattingRuleExtensions
    Private ReadOnly Rule As New TextFormattingRule(Nothing)

    ''' <summary>
    ''' A table cell's matches start at a 1-based index that points at a space: start 1 is leading
    ''' spaces, a later start a double-space run. A text box's leading-space match starts at the
    ''' 0-based paragraph start, which points at the paragraph break before it (or nothing).
    ''' </summary>
    Private Function SpaceMatchKind(sh As Shape, start As Integer) As String
        Dim text As String = sh.TextFrame.TextRange.Text
        If start < 1 OrElse start > text.Length OrElse text(start - 1) <> " "c Then Return "leading"
        Return If(start = 1, "cell leading", "cell double")
    End Function

    ' Double space in a text box; start is the 0-based match start, Characters counts from 1.
    <Extension()>
    Public Sub FixSpaceMatch(sh As Shape, start As Integer)
        Rule.FixDoubleSpaceAt(sh, start + 1)
    End Sub

    <Extension()>
    Public Sub FixSpaceMatch(sh As Shape, start As Integer, length As Integer)
        Select Case SpaceMatchKind(sh, start)
            Case "cell double" : Rule.FixDoubleSpaceAt(sh)
            Case "cell leading" : Rule.FixLeadingSpacesInTable(sh)
            Case Else : Rule.FixLeadingSpaces(sh)
        End Select
    End Sub

    <Extension()>
    Public Sub ShowSpaceMatch(sh As Shape, start As Integer, length As Integer)
        Select Case SpaceMatchKind(sh, start)
            Case "cell double" : Rule.ShowDoubleSpaceBoxForTableCell(sh, start, length)
            Case "cell leading" : Rule.ShowLeadingSpaceBoxForTableCell(sh, start, length)
            Case Else : Rule.ShowLeadingSpaceBox(sh, start + 1, length)
        End Select
    End Sub

    ' Font of a table cell
    <Extension()>
    Public Sub FixCellFont(sh As Shape, fontName As String)
        Rule.FixFontInTableCell(sh, fontName)
    End Sub

    <Extension()>
    Public Sub FixChartFonts(sh As Shape, fontName As String)
        Rule.FixChartFonts(sh, fontName)
    End Sub
End Module
