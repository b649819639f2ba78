Imports System.Windows
Imports System.Windows.Media.Animation
Imports System.Windows.Media
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Tools

''' <summary>
''' Holds one layout tools pane and one colour palette pane per presentation, so each open
''' presentation has its own panes instead of sharing one.
''' </summary>
Module Asset_Group

    ''' <summary>
    ''' Keyed by presentation, so each presentation has at most one entry; later calls toggle
    ''' that pane instead of adding another.
    ''' </summary>
    Public TaskPane_LayoutTools As New Dictionary(Of PowerPoint.Presentation, Microsoft.Office.Tools.CustomTaskPane)
    Private Layout_Tools_Host As Layout_Host
    Public ColorPaletteTaskPane As New Dictionary(Of PowerPoint.Presentation, Microsoft.Office.Tools.CustomTaskPane)
    Private C_Palette As Color_PaletteHost

    Sub PowerPoint_WV_Template()
        ' This New PowerPoint file incorporates the custom Wellelin template.
        Try
            ' A manifest resource name is the root namespace plus the file name; if either
            ' changes, the stream is Nothing and the sub returns.
            Dim resourceName As String = "SelroTro.Wellelin_New_Template.potx"

            ' Get the embedded resource stream
            Dim resourceStream As IO.Stream = System.Reflection.Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName)

            ' Without the embedded template nothing is opened and no message is shown.
            If resourceStream IsNot Nothing Then
                ' Save the embedded resource to a temporary file
                Dim tempFilePath As String = IO.Path.GetTempFileName()

                ' FileMode.Create overwrites the empty file GetTempFileName made, and the
                ' Using closes it before PowerPoint opens it.
                Using fileStream As New IO.FileStream(tempFilePath, IO.FileMode.Create)
                    resourceStream.CopyTo(fileStream)
                End Using
                Dim powerPointApp As Microsoft.Office.Interop.PowerPoint.Application
                powerPointApp = New Microsoft.Office.Interop.PowerPoint.Application()

                ' Open the presentation as a template application
                Dim newPresentation As Microsoft.Office.Interop.PowerPoint.Presentation
                newPresentation = powerPointApp.Presentations.Open(tempFilePath)
            Else
                Return
            End If

        Catch ex As Exception
            MsgBox("Failed to open the template: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Function GetScreenScalingPercentage() As Integer
        Using g As System.Drawing.Graphics = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
            Dim dpiX As Single = g.DpiX
            ' Scaling relative to the 96 DPI baseline, e.g. 144 DPI gives 150. Only the
            ' horizontal desktop DPI is read.
            Return CInt((dpiX / 96) * 100) ' Convert the DPI to percentage
        End Using
    End Function

    Private Function GetScaledWidth() As Integer
        Dim scalingPercentage As Integer = GetScreenScalingPercentage()
        Dim baseWidth As Integer = 330 ' Base width at 100% scaling
        ' E.g. at 150 percent this is 330 * 1.5 = 495.
        Return CInt(baseWidth * (scalingPercentage / 100.0F)) ' Adjust width based on scaling
    End Function

    Private Function GetScaledWidthLayoutTools() As Integer
        Dim scalingPercentage As Integer = GetScreenScalingPercentage()
        Dim baseWidth As Integer = 280 ' Base width at 100% scaling
        ' E.g. at 125 percent this is 280 * 1.25 = 350.
        Return CInt(baseWidth * (scalingPercentage / 100.0F)) ' Adjust width based on scaling
    End Function


    Sub OpenLayout_Tools()


        ' Open the Layout tools.
        Dim activePresentation As Presentation = Globals.ThisAddIn.Application.ActivePresentation

        ' Later calls for the same presentation only flip visibility; the pane and its host
        ' are created once.
        If TaskPane_LayoutTools.ContainsKey(activePresentation) Then
            'Toggle visibility of the existing task pane for the active presentation
            Dim taskPane = TaskPane_LayoutTools(activePresentation)
            taskPane.Visible = Not taskPane.Visible

            If taskPane.Visible Then
                'Restore the width to the desired value if needed
                taskPane.Width = GetScaledWidthLayoutTools() ' Adjust width based on scaling
            End If
        Else
            'Create a NewObject CustomTaskPane for the active presentation
            Layout_Tools_Host = New Layout_Host()
            ' The title is a single space, so the pane header shows no visible text.
            Dim layoutPane As Microsoft.Office.Tools.CustomTaskPane = Globals.ThisAddIn.CustomTaskPanes.Add(Layout_Tools_Host, " ")

            'Store the CustomTaskPane in the dictionary
            TaskPane_LayoutTools.Add(activePresentation, layoutPane)

            'Set Task Pane Width
            layoutPane.Width = GetScaledWidthLayoutTools() ' Adjust width based on scaling
            ' The user cannot move the pane to another dock position.
            layoutPane.DockPositionRestrict = MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoChange

            AddHandler layoutPane.VisibleChanged, Sub(customSender As System.Object, customEventArgs As System.EventArgs)
                                              If layoutPane.Visible Then
                                              End If
                                          End Sub
            ' Make the TaskPane visible
            layoutPane.Visible = True

        End If

    End Sub

    Public Sub OpenColor_Palette()

        ' Open the Color palette.
        Dim activePresentation As Presentation = Globals.ThisAddIn.Application.ActivePresentation

        ' Same toggle rule as the layout tools: one pane per presentation, created on the
        ' first call.
        If ColorPaletteTaskPane.ContainsKey(activePresentation) Then
            'Toggle visibility of the existing task pane for the active presentation
            ColorPaletteTaskPane(activePresentation).Visible = Not ColorPaletteTaskPane(activePresentation).Visible
        Else
            'Create a NewObject CustomTaskPane for the active presentation
            C_Palette = New Color_PaletteHost()
            ' Unlike the layout tools pane, this width is a fixed 165 and is not scaled for
            ' DPI.
            Dim palettePane As Microsoft.Office.Tools.CustomTaskPane = Globals.ThisAddIn.CustomTaskPanes.Add(C_Palette, " ")

            'Store the CustomTaskPane in the dictionary
            ColorPaletteTaskPane.Add(activePresentation, palettePane)

            ' Set Task Pane Width
            palettePane.Width = 165

            ' Make the TaskPane visible
            palettePane.Visible = True


        End If
    End Sub


    ''' <summary>
    ''' The path must be set and the file must exist; otherwise only an error message is shown.
    ''' </summary>
    Public Sub OpenCustomTemplate()
        ' Open the custom Wellelin template
        If Not String.IsNullOrWhiteSpace(GlobalData.CustomTemplatePath) AndAlso IO.File.Exists(GlobalData.CustomTemplatePath) Then
            Try

                Dim powerPointApp As Microsoft.Office.Interop.PowerPoint.Application
                powerPointApp = New Microsoft.Office.Interop.PowerPoint.Application()
                powerPointApp.Visible = MsoTriState.msoTrue
                ' Opens read-only, untitled and with a window, so the user works on an
                ' untitled copy rather than the template file.
                powerPointApp.Presentations.Open(GlobalData.CustomTemplatePath, MsoTriState.msoTrue, MsoTriState.msoTrue, MsoTriState.msoTrue)

            Catch ex As Exception
                MessageBox.Show("Failed to open custom template: " & ex.Message, "Error", MessageBoxButton.OK, MessageBoxImage.Error)
            End Try
        Else
            MessageBox.Show("Custom template file not found.", "Error", MessageBoxButton.OK, MessageBoxImage.Error)
        End If
    End Sub


    '------------------------------------------ End Presentation File Template --------------------------------------------

End Module
