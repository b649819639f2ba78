Imports Microsoft.Office.Tools.Ribbon

Partial Public Class WellelinRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    Friend WithEvents BtnCustomColorCodes As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomSlideSize As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomFirst As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomLast As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomBack As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomNext As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomLanguageSetting As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomTranslation As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomWellelinAI As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomSendtoWellelin As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomSendBug As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomCheckUpdates As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomSkeyList As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomCleanupTools As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomGlobalCheck As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomActivation As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnInfo As Microsoft.Office.Tools.Ribbon.RibbonSplitButton
    Friend WithEvents BtnUserManual As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnTemplate As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnLayoutTools As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnColorPalette As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnGraphicElements As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnSC As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnOcta As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnLorvavex As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnNonsub As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnStickerNotes As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnDone As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnVersion As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnSlideNumber As Microsoft.Office.Tools.Ribbon.RibbonSplitButton
    Friend WithEvents BtnSlidenumberall As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnFirst As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnLast As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnBack As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnNext As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnLanguageSetting As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnTranslate As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnWellelinAI As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnSendtoWellelin As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnSendBug As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCheckUpdates As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnSKeylist As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCleanupTools As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnGlobalCheck As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnLensTable As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnLensText As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnActivation As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomLensTable As Microsoft.Office.Tools.Ribbon.RibbonButton
    Friend WithEvents BtnCustomLensText As Microsoft.Office.Tools.Ribbon.RibbonButton

End Class
