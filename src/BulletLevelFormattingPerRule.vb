Imports Microsoft.Office.Core

''' <summary>
''' Holds the mismatched paragraphs of one shape (1-based paragraph index, its range and the indent
''' level found for it) and applies the bullet style of that level to each.
''' </summary>
Public Class BulletLevelFormattingPerRule
    Public Property ParagraphData As Dictionary(Of Integer, (TextRange2 As TextRange2, IndentLevel As Integer))

    Public Sub FixAllMismatches()
        For Each entry In ParagraphData
            FormattingTaskPane.ApplyBulletStyleToParagraph(entry.Value.IndentLevel, entry.Value.TextRange2)
        Next
    End Sub
End Class
