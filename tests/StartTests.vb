Imports PowerPoint = Microsoft.Office.Interop.PowerPoint

' The start: the host hands the add-in its running PowerPoint, as VSTO does.
Public Class StartTests
    <Fact>
    Public Sub Start_GivesTheAddInTheRunningApplication()
        Dim host As New PowerPoint.Application()
        Dim pres = host.Presentations.Add()
        Dim addIn As New ThisAddIn()
        addIn.Start(host)
        Assert.Same(addIn, Globals.ThisAddIn)
        Assert.Same(host, Globals.ThisAddIn.Application)
        Assert.Same(pres, Globals.ThisAddIn.Application.ActivePresentation)
    End Sub
End Class
