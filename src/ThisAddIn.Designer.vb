' What Visual Studio generates for a VSTO add-in: the add-in's globals.
Friend NotInheritable Class Globals
    Friend Shared ThisAddIn As ThisAddIn
    Friend Shared ReadOnly Factory As New Microsoft.Office.Tools.Factory()
    Friend Shared ReadOnly Ribbons As New ThisRibbonCollection()
End Class

Friend NotInheritable Class ThisRibbonCollection
    ' Typed as the base class so that Globals loads even where the ribbon class cannot.
    Friend Ribbon As Microsoft.Office.Tools.Ribbon.RibbonBase

    Friend ReadOnly Property WellelinRibbon As WellelinRibbon
        Get
            Return Ribbon
        End Get
    End Property
End Class
