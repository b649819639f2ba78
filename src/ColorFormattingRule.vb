Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint

''' <summary>
''' Holds the slide master's theme colors as RGB integers keyed by display name, and checks or
''' recolors shape fills against them.
''' </summary>
Public Class ColorFormattingRule
    ' Stores RGB values of theme colors
    Private ReadOnly themeColors As Dictionary(Of String, Integer)

    ' === Shape Type Helpers ===

    ''' <summary>
    ''' Determines whether the given shape is a table and should be ignored by color checks.
    ''' </summary>
    Private Function IsTable(shape As PowerPoint.Shape) As Boolean
        Return shape.Type = MsoShapeType.msoTable
    End Function

    ' === Color Comparison Utilities ===

    ''' <summary>
    ''' Checks if the shape's fill color matches any theme color (by RGB).
    ''' </summary>
    Public Function IsThemeColor(shape As PowerPoint.Shape) As Boolean
        Try
            ' The match is exact, so a color one step off a theme color counts as outside the
            ' palette. Any error reading the fill returns False here.
            Return themeColors.Values.Contains(shape.Fill.ForeColor.RGB)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks if given RGB value is a known theme color.
    ''' </summary>
    Public Function IsThemeColorRGB(rgb As Integer) As Boolean
        Return themeColors IsNot Nothing AndAlso themeColors.Values.Contains(rgb)
    End Function

    ''' <summary>
    ''' Determines if a shape is not part of any group.
    ''' </summary>
    Public Function IsTopLevelShape(shape As PowerPoint.Shape, allShapes As PowerPoint.Shapes) As Boolean
        ' Returns False as soon as any group in allShapes lists a member with the same Id. With no
        ' groups in allShapes, every shape counts as top-level.
        For Each containerShape In allShapes
            If containerShape.Type = MsoShapeType.msoGroup Then
                For i = 1 To containerShape.GroupItems.Count
                    If containerShape.GroupItems(i).Id = shape.Id Then
                        Return False
                    End If
                Next
            End If
        Next
        Return True
    End Function


    ''' <summary>
    ''' Retrieves all shapes (recursively) that have solid fills and are not theme colors.
    ''' </summary>
    Public Function GetNonThemeFilledShapes(shape As PowerPoint.Shape) As List(Of PowerPoint.Shape)
        Dim nonThemeFilled As New List(Of PowerPoint.Shape)

        ' A group is never flagged itself. Only its members are added, so one group can contribute
        ' several shapes.
        If shape.Type = MsoShapeType.msoGroup Then
            For Each subShape As PowerPoint.Shape In shape.GroupItems
                nonThemeFilled.AddRange(GetNonThemeFilledShapes(subShape))
            Next
        Else
            If IsTable(shape) Then Return nonThemeFilled

            ' Only visible solid fills are checked. Gradient, picture, pattern and hidden fills
            ' are never returned.
            If shape.Fill.Visible = MsoTriState.msoTrue AndAlso shape.Fill.Type = MsoFillType.msoFillSolid Then
                If Not IsColorInPalette(shape) Then
                    nonThemeFilled.Add(shape)
                End If
            End If
        End If
        Return nonThemeFilled
    End Function


    ''' <summary>
    ''' Recursively sets the fill color of the shape or its children to the selected theme color.
    ''' </summary>
    Public Sub FixColorRecursive(shape As PowerPoint.Shape, selectedColorName As String)
        ' Group members are recolored first, and then the group itself is tried. Unlike FixColor,
        ' tables are not skipped here.
        If shape.Type = MsoShapeType.msoGroup Then
            For i = 1 To shape.GroupItems.Count
                FixColorRecursive(shape.GroupItems(i), selectedColorName)
            Next
        End If

        If themeColors.ContainsKey(selectedColorName) Then
            Try
                ' The fill is made visible and solid before the RGB is set, so a hidden or
                ' gradient fill ends up as a plain fill of the chosen color.
                shape.Fill.Visible = MsoTriState.msoTrue
                shape.Fill.Solid()
                shape.Fill.ForeColor.RGB = themeColors(selectedColorName)
            Catch
                ' Handle edge case: shape doesn't allow fill
            End Try
        End If
    End Sub


    ' === Theme Color Setup ===

    ''' <summary>
    ''' Constructor: Loads the theme colors from the slide master.
    ''' </summary>
    Public Sub New(slideMaster As PowerPoint.Master)
        ' Twelve entries are stored. These key names are the only ones FixColor, GetColor and
        ' GetColorBrush accept, so renaming a key changes the accepted input.
        themeColors = New Dictionary(Of String, Integer)()
        Dim theme = slideMaster.Theme
        Dim schemeColors As ThemeColorScheme = theme.ThemeColorScheme

        ' Use RGB values, not OLE
        themeColors("Text 1") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeDark1).RGB
        themeColors("Background 1") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeLight1).RGB
        themeColors("Text 2") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeDark2).RGB
        themeColors("Background 2") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeLight2).RGB
        themeColors("Accent1") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeAccent1).RGB
        themeColors("Accent2") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeAccent2).RGB
        themeColors("Accent3") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeAccent3).RGB
        themeColors("Accent4") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeAccent4).RGB
        themeColors("Accent5") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeAccent5).RGB
        themeColors("Accent6") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeAccent6).RGB
        themeColors("Hyperlink") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeHyperlink).RGB
        themeColors("FollowedHyperlink") = schemeColors.Colors(MsoThemeColorSchemeIndex.msoThemeFollowedHyperlink).RGB
    End Sub

    ''' <summary>
    ''' Returns the RGB value of a theme color by name.
    ''' </summary>
    Public Function GetColor(name As String) As Integer
        ' An unknown name returns 0, which is the same value as a black theme color.
        Return If(themeColors.ContainsKey(name), themeColors(name), 0)
    End Function

    ''' <summary>
    ''' Returns all theme colors with their RGB values.
    ''' </summary>
    Public Function GetAllColors() As Dictionary(Of String, Integer)
        ' This returns the live dictionary, so a caller that changes it changes the palette used
        ' by every check.
        Return themeColors
    End Function

    ''' <summary>
    ''' Confirms if the shape's fill color matches a theme color or is a table.
    ''' </summary>
    Public Function IsColorInPalette(shape As PowerPoint.Shape) As Boolean
        If IsTable(shape) Then
            Return True
        End If
        If shape.Fill.Visible = MsoTriState.msoTrue AndAlso shape.Fill.Type = MsoFillType.msoFillSolid Then
            Try
                Return themeColors.Values.Contains(shape.Fill.ForeColor.RGB)
            Catch
                ' If the fill can't be read, the shape counts as in the palette, so it is never
                ' flagged.
                Return True ' Assume ok if RGB check fails
            End Try
        End If
        Return True ' No fill or non-solid fill, nothing to flag
    End Function

    ''' <summary>
    ''' Returns a list of the names of all theme colors.
    ''' </summary>
    Public Function GetThemeColorNames() As List(Of String)
        Return themeColors.Keys.ToList()
    End Function

    ''' <summary>
    ''' Sets the shape's fill to match a named theme color.
    ''' </summary>
    Public Sub FixColor(shape As PowerPoint.Shape, selectedColorName As String)
        If IsTable(shape) Then Exit Sub
        If themeColors.ContainsKey(selectedColorName) Then
            Try
                shape.Fill.Visible = MsoTriState.msoTrue
                shape.Fill.Solid()
                shape.Fill.ForeColor.RGB = themeColors(selectedColorName)
            Catch
                ' Handle edge case where shape doesn't allow fill
            End Try
        End If
    End Sub

    ' === WPF Color Utility ===

    ''' <summary>
    ''' Converts a named theme color to a WPF Color.
    ''' </summary>
    Public Function GetColorBrush(themeColorName As String) As System.Windows.Media.Color
        Dim rgbValue As Integer = GetColorRGB(themeColorName)

        ' Red is stored in the low byte. For example, &H0080FF (33023) gives red 255, green 128,
        ' blue 0.
        Dim red As Byte = CByte(rgbValue And &HFF)
        Dim green As Byte = CByte((rgbValue >> 8) And &HFF)
        Dim blue As Byte = CByte((rgbValue >> 16) And &HFF)

        Return System.Windows.Media.Color.FromRgb(red, green, blue)
    End Function
    Private Function GetColorRGB(themeColorName As String) As Integer
        If themeColors.ContainsKey(themeColorName) Then
            Return themeColors(themeColorName)
        Else
            ' An unknown name gives gray here, while GetColor returns 0 for the same name.
            Return RGB(200, 200, 200) ' Default gray
        End If
    End Function


End Class
