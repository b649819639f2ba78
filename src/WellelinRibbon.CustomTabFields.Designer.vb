Partial Class WellelinRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Friend WithEvents CustomInfoClient As Microsoft.Office.Tools.Ribbon.RibbonSplitButton
    Friend WithEvents BtnCustomUserManual As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomTemplate As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomLayoutTools As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomColorPalette As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomGraphicElements As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomDecomposeTable As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomTableAlign As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomTableHeatmap As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomMapHeatmap As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomArrangeCircle As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomSelectSimilar As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomMultiplyShapes As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomAngleFormat As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomShapeCount As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomSetMargin As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomTopDown As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomDownLeft As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomReplaceText As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomRemoveText As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomGuestimate As Microsoft.Office.Tools.Ribbon.RibbonSplitButton
    Friend WithEvents BtnCustomInstruction As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomMergeText As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomSplitText As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomWIP As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomDraft As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomUnderReview As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomFinalized As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomNeedRevision As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomPlaceholder As Microsoft.Office.Tools.Ribbon.RibbonButton
End Class
