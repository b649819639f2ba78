' Declares the controls of a PowerPoint ribbon as Friend WithEvents fields, reachable from
' anywhere in the assembly. The fields fall into groups: deletion controls, table and heat-map
' actions, shape tools, text tools, and status labels. None is created or assigned here, so each
' stays Nothing until set.
Imports System.Windows.Threading
Imports Microsoft.Office
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class WellelinRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    'PD-2084
    ''' <summary>
    ''' WithEvents lets handlers bind through Handles clauses; assigning a new control to one of
    ''' these fields moves those handlers to it, and setting it to Nothing detaches them.
    ''' </summary>
    Friend WithEvents BtnDelete As Microsoft.Office.Tools.Ribbon.RibbonSplitButton
    Friend WithEvents BtnDeleteAll As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnSimple As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnStandard As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnComplex As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnNoChanges As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnShowOverall As Microsoft.Office.Tools.Ribbon.RibbonButton

    'PD-1232
    Friend WithEvents BtnDecomposetable As RibbonButton
    ''' <summary>
    ''' The unqualified RibbonButton resolves through the Microsoft.Office.Tools.Ribbon import to
    ''' the same type as the fully qualified fields above.
    ''' </summary>
    Friend WithEvents BtnTableAlign As RibbonButton
    Friend WithEvents BtnTableHM As RibbonButton
    Friend WithEvents BtnMapHM As RibbonButton

    'PD-1236
    Friend WithEvents BtnArrangeCircle As RibbonButton
    Friend WithEvents BtnSelectSimilar As RibbonButton
    Friend WithEvents BtnMultiplyShapes As RibbonButton
    Friend WithEvents BtnAngleFormat As RibbonButton
    Friend WithEvents BtnShapeCount As RibbonButton
    'PD-1928 Setting an exact margin
    Friend WithEvents BtnSetMargin As RibbonButton
    Friend WithEvents BtnTopDown As RibbonButton
    Friend WithEvents BtnDownLeft As RibbonButton
    Friend WithEvents BtnReplaceText As RibbonButton
    Friend WithEvents BtnRemovedText As RibbonButton
    ''' <summary>
    ''' This is one of only two split buttons in the class, so it has a main click and its own
    ''' drop-down items.
    ''' </summary>
    Friend WithEvents BtnGuestimate As RibbonSplitButton
    Friend WithEvents BtnInstruction As RibbonButton
    Friend WithEvents BtnMergeText As RibbonButton
    Friend WithEvents BtnSplitText As RibbonButton
    ''' <summary>
    ''' These five status buttons are separate plain buttons rather than toggles, so their type
    ''' keeps no single chosen state among them.
    ''' </summary>
    Friend WithEvents BtnWIP As RibbonButton
    Friend WithEvents BtnDraft As RibbonButton
    Friend WithEvents BtnUnderReview As RibbonButton
    Friend WithEvents BtnFinalized As RibbonButton
    Friend WithEvents BtnNeedRevision As RibbonButton
    Friend WithEvents BtnPlaceholder As RibbonButton
    Friend WithEvents BtnColorCodes As RibbonButton
    ''' <summary>
    ''' A new control needs its own WithEvents field of the matching ribbon type before a Handles
    ''' clause can name it.
    ''' </summary>
    Friend WithEvents BtnSlideSize As RibbonButton
End Class
