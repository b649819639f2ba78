''' <summary>
''' The add-in. The host starts it as VSTO does: Start with the running application, then
''' CreateRibbonExtensibilityObject, then it raises the ribbon's Load.
''' </summary>
Public Class ThisAddIn
    Friend Application As PowerPoint.Application
    Friend ReadOnly CustomTaskPanes As New Microsoft.Office.Tools.CustomTaskPaneCollection()

    Public Sub Start(application As PowerPoint.Application)
        Me.Application = application
        Globals.ThisAddIn = Me
    End Sub

    Public Function CreateRibbonExtensibilityObject() As Microsoft.Office.Tools.Ribbon.RibbonBase
        Globals.Ribbons.Ribbon = New WellelinRibbon()
        Return Globals.Ribbons.Ribbon
    End Function
End Class
