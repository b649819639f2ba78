Partial Class WellelinRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WellelinRibbon))
        Me.CustomClientTab = Me.Factory.CreateRibbonTab()
        Me.CustomInfo = Me.Factory.CreateRibbonGroup()
        Me.CustomAsset = Me.Factory.CreateRibbonGroup()
        Me.Separator7 = Me.Factory.CreateRibbonSeparator()
        Me.CustomTableTools = Me.Factory.CreateRibbonGroup()
        Me.CustomShapeLayoutTools = Me.Factory.CreateRibbonGroup()
        Me.CustomTextDataTools = Me.Factory.CreateRibbonGroup()
        Me.CustomSlideTools = Me.Factory.CreateRibbonGroup()
        Me.Separator8 = Me.Factory.CreateRibbonSeparator()
        Me.Box3 = Me.Factory.CreateRibbonBox()
        Me.Box4 = Me.Factory.CreateRibbonBox()
        Me.CustomAITools = Me.Factory.CreateRibbonGroup()
        Me.CustomOtherTools = Me.Factory.CreateRibbonGroup()
        Me.Separator9 = Me.Factory.CreateRibbonSeparator()
        Me.CustomActivation = Me.Factory.CreateRibbonGroup()
        Me.WellelinHome = Me.Factory.CreateRibbonTab()
        Me.GrpInfo = Me.Factory.CreateRibbonGroup()
        Me.GrpAsset = Me.Factory.CreateRibbonGroup()
        Me.Separator10 = Me.Factory.CreateRibbonSeparator()
        Me.GrpInternal = Me.Factory.CreateRibbonGroup()
        Me.Separator11 = Me.Factory.CreateRibbonSeparator()
        Me.Separator12 = Me.Factory.CreateRibbonSeparator()
        Me.Separator13 = Me.Factory.CreateRibbonSeparator()
        Me.GrpTableTools = Me.Factory.CreateRibbonGroup()
        Me.GrpShapeandLayoutTools = Me.Factory.CreateRibbonGroup()
        Me.GrpTextandDataTools = Me.Factory.CreateRibbonGroup()
        Me.GrpSlideTools = Me.Factory.CreateRibbonGroup()
        Me.Separator14 = Me.Factory.CreateRibbonSeparator()
        Me.Box5 = Me.Factory.CreateRibbonBox()
        Me.Box6 = Me.Factory.CreateRibbonBox()
        Me.GrpAITools = Me.Factory.CreateRibbonGroup()
        Me.GrpOtherTools = Me.Factory.CreateRibbonGroup()
        Me.Separator15 = Me.Factory.CreateRibbonSeparator()
        Me.GrpActivation = Me.Factory.CreateRibbonGroup()
        Me.CustomInfoClient = Me.Factory.CreateRibbonSplitButton()
        Me.BtnCustomUserManual = Me.Factory.CreateRibbonButton()
        Me.BtnCustomTemplate = Me.Factory.CreateRibbonButton()
        Me.BtnCustomLayoutTools = Me.Factory.CreateRibbonButton()
        Me.BtnCustomColorPalette = Me.Factory.CreateRibbonButton()
        Me.BtnCustomGraphicElements = Me.Factory.CreateRibbonButton()
        Me.BtnCustomDecomposeTable = Me.Factory.CreateRibbonButton()
        Me.BtnCustomTableAlign = Me.Factory.CreateRibbonButton()
        Me.BtnCustomHeatMap = Me.Factory.CreateRibbonMenu()
        Me.BtnCustomTableHeatmap = Me.Factory.CreateRibbonButton()
        Me.BtnCustomMapHeatmap = Me.Factory.CreateRibbonButton()
        Me.BtnCustomArrangeCircle = Me.Factory.CreateRibbonButton()
        Me.BtnCustomSelectSimilar = Me.Factory.CreateRibbonButton()
        Me.BtnCustomMultiplyShapes = Me.Factory.CreateRibbonButton()
        Me.BtnCustomAngleFormat = Me.Factory.CreateRibbonButton()
        Me.BtnCustomShapeCount = Me.Factory.CreateRibbonButton()
        Me.BtnCustomSetMargin = Me.Factory.CreateRibbonButton()
        Me.BtnCustomConnector = Me.Factory.CreateRibbonMenu()
        Me.BtnCustomTopDown = Me.Factory.CreateRibbonButton()
        Me.BtnCustomDownLeft = Me.Factory.CreateRibbonButton()
        Me.BtnCustomReplaceText = Me.Factory.CreateRibbonButton()
        Me.BtnCustomRemoveText = Me.Factory.CreateRibbonButton()
        Me.BtnCustomGuestimate = Me.Factory.CreateRibbonSplitButton()
        Me.BtnCustomInstruction = Me.Factory.CreateRibbonButton()
        Me.BtnCustomMergeText = Me.Factory.CreateRibbonButton()
        Me.BtnCustomSplitText = Me.Factory.CreateRibbonButton()
        Me.BtnCustomStickers = Me.Factory.CreateRibbonMenu()
        Me.BtnCustomWIP = Me.Factory.CreateRibbonButton()
        Me.BtnCustomDraft = Me.Factory.CreateRibbonButton()
        Me.BtnCustomUnderReview = Me.Factory.CreateRibbonButton()
        Me.BtnCustomFinalized = Me.Factory.CreateRibbonButton()
        Me.BtnCustomNeedRevision = Me.Factory.CreateRibbonButton()
        Me.BtnCustomPlaceholder = Me.Factory.CreateRibbonButton()
        Me.BtnCustomColorCodes = Me.Factory.CreateRibbonButton()
        Me.BtnCustomSlideSize = Me.Factory.CreateRibbonButton()
        Me.BtnCustomFirst = Me.Factory.CreateRibbonButton()
        Me.BtnCustomLast = Me.Factory.CreateRibbonButton()
        Me.BtnCustomBack = Me.Factory.CreateRibbonButton()
        Me.BtnCustomNext = Me.Factory.CreateRibbonButton()
        Me.BtnCustomLanguageSetting = Me.Factory.CreateRibbonButton()
        Me.BtnCustomTranslation = Me.Factory.CreateRibbonButton()
        Me.BtnCustomWellelinAI = Me.Factory.CreateRibbonButton()
        Me.BtnCustomSendtoWellelin = Me.Factory.CreateRibbonButton()
        Me.BtnCustomSendBug = Me.Factory.CreateRibbonButton()
        Me.BtnCustomCheckUpdates = Me.Factory.CreateRibbonButton()
        Me.BtnCustomSkeyList = Me.Factory.CreateRibbonButton()
        Me.BtnCustomCleanupTools = Me.Factory.CreateRibbonButton()
        Me.BtnCustomGlobalCheck = Me.Factory.CreateRibbonButton()
        Me.BtnCustomInfoLens = Me.Factory.CreateRibbonMenu()
        Me.BtnCustomLensTable = Me.Factory.CreateRibbonButton()
        Me.BtnCustomLensText = Me.Factory.CreateRibbonButton()
        Me.BtnCustomActivation = Me.Factory.CreateRibbonButton()
        Me.BtnInfo = Me.Factory.CreateRibbonSplitButton()
        Me.BtnUserManual = Me.Factory.CreateRibbonButton()
        Me.BtnTemplate = Me.Factory.CreateRibbonButton()
        Me.BtnLayoutTools = Me.Factory.CreateRibbonButton()
        Me.BtnColorPalette = Me.Factory.CreateRibbonButton()
        Me.BtnGraphicElements = Me.Factory.CreateRibbonButton()
        Me.ManuTracker = Me.Factory.CreateRibbonMenu()
        Me.BtnSC = Me.Factory.CreateRibbonButton()
        Me.BtnOcta = Me.Factory.CreateRibbonButton()
        Me.BtnLorvavex = Me.Factory.CreateRibbonButton()
        Me.BtnNonsub = Me.Factory.CreateRibbonButton()
        Me.BtnStickerNotes = Me.Factory.CreateRibbonButton()
        Me.BtnDone = Me.Factory.CreateRibbonButton()
        Me.BtnVersion = Me.Factory.CreateRibbonButton()
        Me.BtnSlideNumber = Me.Factory.CreateRibbonSplitButton()
        Me.BtnSlidenumberall = Me.Factory.CreateRibbonButton()
        Me.BtnDelete = Me.Factory.CreateRibbonSplitButton()
        Me.BtnDeleteAll = Me.Factory.CreateRibbonButton()
        Me.BtnSimple = Me.Factory.CreateRibbonButton()
        Me.BtnStandard = Me.Factory.CreateRibbonButton()
        Me.BtnComplex = Me.Factory.CreateRibbonButton()
        Me.BtnNoChanges = Me.Factory.CreateRibbonButton()
        Me.BtnShowOverall = Me.Factory.CreateRibbonButton()
        Me.BtnDecomposetable = Me.Factory.CreateRibbonButton()
        Me.BtnTableAlign = Me.Factory.CreateRibbonButton()
        Me.MenuHeatmap = Me.Factory.CreateRibbonMenu()
        Me.BtnTableHM = Me.Factory.CreateRibbonButton()
        Me.BtnMapHM = Me.Factory.CreateRibbonButton()
        Me.BtnArrangeCircle = Me.Factory.CreateRibbonButton()
        Me.BtnSelectSimilar = Me.Factory.CreateRibbonButton()
        Me.BtnMultiplyShapes = Me.Factory.CreateRibbonButton()
        Me.BtnAngleFormat = Me.Factory.CreateRibbonButton()
        Me.BtnShapeCount = Me.Factory.CreateRibbonButton()
        Me.BtnSetMargin = Me.Factory.CreateRibbonButton()
        Me.MenuConnector = Me.Factory.CreateRibbonMenu()
        Me.BtnTopDown = Me.Factory.CreateRibbonButton()
        Me.BtnDownLeft = Me.Factory.CreateRibbonButton()
        Me.BtnReplaceText = Me.Factory.CreateRibbonButton()
        Me.BtnRemovedText = Me.Factory.CreateRibbonButton()
        Me.BtnGuestimate = Me.Factory.CreateRibbonSplitButton()
        Me.BtnInstruction = Me.Factory.CreateRibbonButton()
        Me.BtnMergeText = Me.Factory.CreateRibbonButton()
        Me.BtnSplitText = Me.Factory.CreateRibbonButton()
        Me.MenuStickers = Me.Factory.CreateRibbonMenu()
        Me.BtnWIP = Me.Factory.CreateRibbonButton()
        Me.BtnDraft = Me.Factory.CreateRibbonButton()
        Me.BtnUnderReview = Me.Factory.CreateRibbonButton()
        Me.BtnFinalized = Me.Factory.CreateRibbonButton()
        Me.BtnNeedRevision = Me.Factory.CreateRibbonButton()
        Me.BtnPlaceholder = Me.Factory.CreateRibbonButton()
        Me.BtnColorCodes = Me.Factory.CreateRibbonButton()
        Me.BtnSlideSize = Me.Factory.CreateRibbonButton()
        Me.BtnFirst = Me.Factory.CreateRibbonButton()
        Me.BtnLast = Me.Factory.CreateRibbonButton()
        Me.BtnBack = Me.Factory.CreateRibbonButton()
        Me.BtnNext = Me.Factory.CreateRibbonButton()
        Me.BtnLanguageSetting = Me.Factory.CreateRibbonButton()
        Me.BtnTranslate = Me.Factory.CreateRibbonButton()
        Me.BtnWellelinAI = Me.Factory.CreateRibbonButton()
        Me.BtnSendtoWellelin = Me.Factory.CreateRibbonButton()
        Me.BtnSendBug = Me.Factory.CreateRibbonButton()
        Me.BtnCheckUpdates = Me.Factory.CreateRibbonButton()
        Me.BtnSKeylist = Me.Factory.CreateRibbonButton()
        Me.BtnCleanupTools = Me.Factory.CreateRibbonButton()
        Me.BtnGlobalCheck = Me.Factory.CreateRibbonButton()
        Me.BtnInfoLens = Me.Factory.CreateRibbonMenu()
        Me.BtnLensTable = Me.Factory.CreateRibbonButton()
        Me.BtnLensText = Me.Factory.CreateRibbonButton()
        Me.BtnActivation = Me.Factory.CreateRibbonButton()
        Me.CustomClientTab.SuspendLayout()
        Me.CustomInfo.SuspendLayout()
        Me.CustomAsset.SuspendLayout()
        Me.CustomTableTools.SuspendLayout()
        Me.CustomShapeLayoutTools.SuspendLayout()
        Me.CustomTextDataTools.SuspendLayout()
        Me.CustomSlideTools.SuspendLayout()
        Me.Box3.SuspendLayout()
        Me.Box4.SuspendLayout()
        Me.CustomAITools.SuspendLayout()
        Me.CustomOtherTools.SuspendLayout()
        Me.CustomActivation.SuspendLayout()
        Me.WellelinHome.SuspendLayout()
        Me.GrpInfo.SuspendLayout()
        Me.GrpAsset.SuspendLayout()
        Me.GrpInternal.SuspendLayout()
        Me.GrpTableTools.SuspendLayout()
        Me.GrpShapeandLayoutTools.SuspendLayout()
        Me.GrpTextandDataTools.SuspendLayout()
        Me.GrpSlideTools.SuspendLayout()
        Me.Box5.SuspendLayout()
        Me.Box6.SuspendLayout()
        Me.GrpAITools.SuspendLayout()
        Me.GrpOtherTools.SuspendLayout()
        Me.GrpActivation.SuspendLayout()
        Me.SuspendLayout()
        '
        'CustomClientTab
        '
        Me.CustomClientTab.Groups.Add(Me.CustomInfo)
        Me.CustomClientTab.Groups.Add(Me.CustomAsset)
        Me.CustomClientTab.Groups.Add(Me.CustomTableTools)
        Me.CustomClientTab.Groups.Add(Me.CustomShapeLayoutTools)
        Me.CustomClientTab.Groups.Add(Me.CustomTextDataTools)
        Me.CustomClientTab.Groups.Add(Me.CustomSlideTools)
        Me.CustomClientTab.Groups.Add(Me.CustomAITools)
        Me.CustomClientTab.Groups.Add(Me.CustomOtherTools)
        Me.CustomClientTab.Groups.Add(Me.CustomActivation)
        Me.CustomClientTab.Label = "Custom Client"
        Me.CustomClientTab.Name = "CustomClientTab"
        '
        'CustomInfo
        '
        Me.CustomInfo.Items.Add(Me.CustomInfoClient)
        Me.CustomInfo.Label = "Information"
        Me.CustomInfo.Name = "CustomInfo"
        '
        'CustomAsset
        '
        Me.CustomAsset.Items.Add(Me.BtnCustomTemplate)
        Me.CustomAsset.Items.Add(Me.BtnCustomLayoutTools)
        Me.CustomAsset.Items.Add(Me.BtnCustomColorPalette)
        Me.CustomAsset.Items.Add(Me.Separator7)
        Me.CustomAsset.Items.Add(Me.BtnCustomGraphicElements)
        Me.CustomAsset.Label = "Asset"
        Me.CustomAsset.Name = "CustomAsset"
        '
        'Separator7
        '
        Me.Separator7.Name = "Separator7"
        '
        'CustomTableTools
        '
        Me.CustomTableTools.Items.Add(Me.BtnCustomDecomposeTable)
        Me.CustomTableTools.Items.Add(Me.BtnCustomTableAlign)
        Me.CustomTableTools.Items.Add(Me.BtnCustomHeatMap)
        Me.CustomTableTools.Label = "Table Tools"
        Me.CustomTableTools.Name = "CustomTableTools"
        '
        'CustomShapeLayoutTools
        '
        Me.CustomShapeLayoutTools.Items.Add(Me.BtnCustomArrangeCircle)
        Me.CustomShapeLayoutTools.Items.Add(Me.BtnCustomSelectSimilar)
        Me.CustomShapeLayoutTools.Items.Add(Me.BtnCustomMultiplyShapes)
        Me.CustomShapeLayoutTools.Items.Add(Me.BtnCustomAngleFormat)
        Me.CustomShapeLayoutTools.Items.Add(Me.BtnCustomShapeCount)
        Me.CustomShapeLayoutTools.Items.Add(Me.BtnCustomSetMargin)
        Me.CustomShapeLayoutTools.Label = "Shape and Layout Tools"
        Me.CustomShapeLayoutTools.Name = "CustomShapeLayoutTools"
        '
        'CustomTextDataTools
        '
        Me.CustomTextDataTools.Items.Add(Me.BtnCustomConnector)
        Me.CustomTextDataTools.Items.Add(Me.BtnCustomReplaceText)
        Me.CustomTextDataTools.Items.Add(Me.BtnCustomRemoveText)
        Me.CustomTextDataTools.Items.Add(Me.BtnCustomGuestimate)
        Me.CustomTextDataTools.Items.Add(Me.BtnCustomMergeText)
        Me.CustomTextDataTools.Items.Add(Me.BtnCustomSplitText)
        Me.CustomTextDataTools.Label = "Text and Data Tools"
        Me.CustomTextDataTools.Name = "CustomTextDataTools"
        '
        'CustomSlideTools
        '
        Me.CustomSlideTools.Items.Add(Me.BtnCustomStickers)
        Me.CustomSlideTools.Items.Add(Me.BtnCustomColorCodes)
        Me.CustomSlideTools.Items.Add(Me.BtnCustomSlideSize)
        Me.CustomSlideTools.Items.Add(Me.Separator8)
        Me.CustomSlideTools.Items.Add(Me.Box3)
        Me.CustomSlideTools.Items.Add(Me.Box4)
        Me.CustomSlideTools.Label = "Slide Tools"
        Me.CustomSlideTools.Name = "CustomSlideTools"
        '
        'Separator8
        '
        Me.Separator8.Name = "Separator8"
        '
        'Box3
        '
        Me.Box3.Items.Add(Me.BtnCustomFirst)
        Me.Box3.Items.Add(Me.BtnCustomLast)
        Me.Box3.Name = "Box3"
        '
        'Box4
        '
        Me.Box4.Items.Add(Me.BtnCustomBack)
        Me.Box4.Items.Add(Me.BtnCustomNext)
        Me.Box4.Name = "Box4"
        '
        'CustomAITools
        '
        Me.CustomAITools.Items.Add(Me.BtnCustomLanguageSetting)
        Me.CustomAITools.Items.Add(Me.BtnCustomTranslation)
        Me.CustomAITools.Items.Add(Me.BtnCustomWellelinAI)
        Me.CustomAITools.Label = "AI Tools"
        Me.CustomAITools.Name = "CustomAITools"
        '
        'CustomOtherTools
        '
        Me.CustomOtherTools.Items.Add(Me.BtnCustomSendtoWellelin)
        Me.CustomOtherTools.Items.Add(Me.Separator9)
        Me.CustomOtherTools.Items.Add(Me.BtnCustomSendBug)
        Me.CustomOtherTools.Items.Add(Me.BtnCustomCheckUpdates)
        Me.CustomOtherTools.Items.Add(Me.BtnCustomSkeyList)
        Me.CustomOtherTools.Items.Add(Me.BtnCustomCleanupTools)
        Me.CustomOtherTools.Items.Add(Me.BtnCustomGlobalCheck)
        Me.CustomOtherTools.Items.Add(Me.BtnCustomInfoLens)
        Me.CustomOtherTools.Label = "Other Tools"
        Me.CustomOtherTools.Name = "CustomOtherTools"
        '
        'Separator9
        '
        Me.Separator9.Name = "Separator9"
        '
        'CustomActivation
        '
        Me.CustomActivation.Items.Add(Me.BtnCustomActivation)
        Me.CustomActivation.Label = "Activation"
        Me.CustomActivation.Name = "CustomActivation"
        '
        'WellelinHome
        '
        Me.WellelinHome.Groups.Add(Me.GrpInfo)
        Me.WellelinHome.Groups.Add(Me.GrpAsset)
        Me.WellelinHome.Groups.Add(Me.GrpInternal)
        Me.WellelinHome.Groups.Add(Me.GrpTableTools)
        Me.WellelinHome.Groups.Add(Me.GrpShapeandLayoutTools)
        Me.WellelinHome.Groups.Add(Me.GrpTextandDataTools)
        Me.WellelinHome.Groups.Add(Me.GrpSlideTools)
        Me.WellelinHome.Groups.Add(Me.GrpAITools)
        Me.WellelinHome.Groups.Add(Me.GrpOtherTools)
        Me.WellelinHome.Groups.Add(Me.GrpActivation)
        Me.WellelinHome.Label = "Wellelin Home"
        Me.WellelinHome.Name = "WellelinHome"
        '
        'GrpInfo
        '
        Me.GrpInfo.Items.Add(Me.BtnInfo)
        Me.GrpInfo.Label = "Information"
        Me.GrpInfo.Name = "GrpInfo"
        '
        'GrpAsset
        '
        Me.GrpAsset.Items.Add(Me.BtnTemplate)
        Me.GrpAsset.Items.Add(Me.BtnLayoutTools)
        Me.GrpAsset.Items.Add(Me.BtnColorPalette)
        Me.GrpAsset.Items.Add(Me.Separator10)
        Me.GrpAsset.Items.Add(Me.BtnGraphicElements)
        Me.GrpAsset.Label = "Asset"
        Me.GrpAsset.Name = "GrpAsset"
        '
        'Separator10
        '
        Me.Separator10.Name = "Separator10"
        '
        'GrpInternal
        '
        Me.GrpInternal.Items.Add(Me.ManuTracker)
        Me.GrpInternal.Items.Add(Me.BtnStickerNotes)
        Me.GrpInternal.Items.Add(Me.Separator11)
        Me.GrpInternal.Items.Add(Me.BtnDone)
        Me.GrpInternal.Items.Add(Me.BtnVersion)
        Me.GrpInternal.Items.Add(Me.BtnSlideNumber)
        Me.GrpInternal.Items.Add(Me.Separator12)
        Me.GrpInternal.Items.Add(Me.BtnDelete)
        Me.GrpInternal.Items.Add(Me.Separator13)
        Me.GrpInternal.Items.Add(Me.BtnSimple)
        Me.GrpInternal.Items.Add(Me.BtnStandard)
        Me.GrpInternal.Items.Add(Me.BtnComplex)
        Me.GrpInternal.Items.Add(Me.BtnNoChanges)
        Me.GrpInternal.Items.Add(Me.BtnShowOverall)
        Me.GrpInternal.Label = "Internal"
        Me.GrpInternal.Name = "GrpInternal"
        '
        'Separator11
        '
        Me.Separator11.Name = "Separator11"
        '
        'Separator12
        '
        Me.Separator12.Name = "Separator12"
        '
        'Separator13
        '
        Me.Separator13.Name = "Separator13"
        '
        'GrpTableTools
        '
        Me.GrpTableTools.Items.Add(Me.BtnDecomposetable)
        Me.GrpTableTools.Items.Add(Me.BtnTableAlign)
        Me.GrpTableTools.Items.Add(Me.MenuHeatmap)
        Me.GrpTableTools.Label = "Table Tools"
        Me.GrpTableTools.Name = "GrpTableTools"
        '
        'GrpShapeandLayoutTools
        '
        Me.GrpShapeandLayoutTools.Items.Add(Me.BtnArrangeCircle)
        Me.GrpShapeandLayoutTools.Items.Add(Me.BtnSelectSimilar)
        Me.GrpShapeandLayoutTools.Items.Add(Me.BtnMultiplyShapes)
        Me.GrpShapeandLayoutTools.Items.Add(Me.BtnAngleFormat)
        Me.GrpShapeandLayoutTools.Items.Add(Me.BtnShapeCount)
        Me.GrpShapeandLayoutTools.Items.Add(Me.BtnSetMargin)
        Me.GrpShapeandLayoutTools.Label = "Shape and Layout Tools"
        Me.GrpShapeandLayoutTools.Name = "GrpShapeandLayoutTools"
        '
        'GrpTextandDataTools
        '
        Me.GrpTextandDataTools.Items.Add(Me.MenuConnector)
        Me.GrpTextandDataTools.Items.Add(Me.BtnReplaceText)
        Me.GrpTextandDataTools.Items.Add(Me.BtnRemovedText)
        Me.GrpTextandDataTools.Items.Add(Me.BtnGuestimate)
        Me.GrpTextandDataTools.Items.Add(Me.BtnMergeText)
        Me.GrpTextandDataTools.Items.Add(Me.BtnSplitText)
        Me.GrpTextandDataTools.Label = "Text and Data Tools"
        Me.GrpTextandDataTools.Name = "GrpTextandDataTools"
        '
        'GrpSlideTools
        '
        Me.GrpSlideTools.Items.Add(Me.MenuStickers)
        Me.GrpSlideTools.Items.Add(Me.BtnColorCodes)
        Me.GrpSlideTools.Items.Add(Me.BtnSlideSize)
        Me.GrpSlideTools.Items.Add(Me.Separator14)
        Me.GrpSlideTools.Items.Add(Me.Box5)
        Me.GrpSlideTools.Items.Add(Me.Box6)
        Me.GrpSlideTools.Label = "Slide Tools"
        Me.GrpSlideTools.Name = "GrpSlideTools"
        '
        'Separator14
        '
        Me.Separator14.Name = "Separator14"
        '
        'Box5
        '
        Me.Box5.Items.Add(Me.BtnFirst)
        Me.Box5.Items.Add(Me.BtnLast)
        Me.Box5.Name = "Box5"
        '
        'Box6
        '
        Me.Box6.Items.Add(Me.BtnBack)
        Me.Box6.Items.Add(Me.BtnNext)
        Me.Box6.Name = "Box6"
        '
        'GrpAITools
        '
        Me.GrpAITools.Items.Add(Me.BtnLanguageSetting)
        Me.GrpAITools.Items.Add(Me.BtnTranslate)
        Me.GrpAITools.Items.Add(Me.BtnWellelinAI)
        Me.GrpAITools.Label = "AI Tools"
        Me.GrpAITools.Name = "GrpAITools"
        '
        'GrpOtherTools
        '
        Me.GrpOtherTools.Items.Add(Me.BtnSendtoWellelin)
        Me.GrpOtherTools.Items.Add(Me.Separator15)
        Me.GrpOtherTools.Items.Add(Me.BtnSendBug)
        Me.GrpOtherTools.Items.Add(Me.BtnCheckUpdates)
        Me.GrpOtherTools.Items.Add(Me.BtnSKeylist)
        Me.GrpOtherTools.Items.Add(Me.BtnCleanupTools)
        Me.GrpOtherTools.Items.Add(Me.BtnGlobalCheck)
        Me.GrpOtherTools.Items.Add(Me.BtnInfoLens)
        Me.GrpOtherTools.Label = "Other Tools"
        Me.GrpOtherTools.Name = "GrpOtherTools"
        '
        'Separator15
        '
        Me.Separator15.Name = "Separator15"
        '
        'GrpActivation
        '
        Me.GrpActivation.Items.Add(Me.BtnActivation)
        Me.GrpActivation.Label = "Activation"
        Me.GrpActivation.Name = "GrpActivation"
        '
        'CustomInfoClient
        '
        Me.CustomInfoClient.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.CustomInfoClient.Image = CType(resources.GetObject("CustomInfoClient.Image"), System.Drawing.Image)
        Me.CustomInfoClient.Items.Add(Me.BtnCustomUserManual)
        Me.CustomInfoClient.Label = " "
        Me.CustomInfoClient.Name = "CustomInfoClient"
        '
        'BtnCustomUserManual
        '
        Me.BtnCustomUserManual.Image = CType(resources.GetObject("BtnCustomUserManual.Image"), System.Drawing.Image)
        Me.BtnCustomUserManual.Label = "User Manual"
        Me.BtnCustomUserManual.Name = "BtnCustomUserManual"
        Me.BtnCustomUserManual.ShowImage = True
        '
        'BtnCustomTemplate
        '
        Me.BtnCustomTemplate.Image = CType(resources.GetObject("BtnCustomTemplate.Image"), System.Drawing.Image)
        Me.BtnCustomTemplate.Label = " "
        Me.BtnCustomTemplate.Name = "BtnCustomTemplate"
        Me.BtnCustomTemplate.ShowImage = True
        Me.BtnCustomTemplate.ShowLabel = False
        '
        'BtnCustomLayoutTools
        '
        Me.BtnCustomLayoutTools.Image = CType(resources.GetObject("BtnCustomLayoutTools.Image"), System.Drawing.Image)
        Me.BtnCustomLayoutTools.Label = " "
        Me.BtnCustomLayoutTools.Name = "BtnCustomLayoutTools"
        Me.BtnCustomLayoutTools.ShowImage = True
        Me.BtnCustomLayoutTools.ShowLabel = False
        '
        'BtnCustomColorPalette
        '
        Me.BtnCustomColorPalette.Image = CType(resources.GetObject("BtnCustomColorPalette.Image"), System.Drawing.Image)
        Me.BtnCustomColorPalette.Label = " "
        Me.BtnCustomColorPalette.Name = "BtnCustomColorPalette"
        Me.BtnCustomColorPalette.ShowImage = True
        Me.BtnCustomColorPalette.ShowLabel = False
        '
        'BtnCustomGraphicElements
        '
        Me.BtnCustomGraphicElements.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnCustomGraphicElements.Image = CType(resources.GetObject("BtnCustomGraphicElements.Image"), System.Drawing.Image)
        Me.BtnCustomGraphicElements.Label = "Graphic Elements"
        Me.BtnCustomGraphicElements.Name = "BtnCustomGraphicElements"
        Me.BtnCustomGraphicElements.ShowImage = True
        '
        'BtnCustomDecomposeTable
        '
        Me.BtnCustomDecomposeTable.Image = CType(resources.GetObject("BtnCustomDecomposeTable.Image"), System.Drawing.Image)
        Me.BtnCustomDecomposeTable.Label = "Decompose Table"
        Me.BtnCustomDecomposeTable.Name = "BtnCustomDecomposeTable"
        Me.BtnCustomDecomposeTable.ShowImage = True
        '
        'BtnCustomTableAlign
        '
        Me.BtnCustomTableAlign.Image = CType(resources.GetObject("BtnCustomTableAlign.Image"), System.Drawing.Image)
        Me.BtnCustomTableAlign.Label = "Table Align"
        Me.BtnCustomTableAlign.Name = "BtnCustomTableAlign"
        Me.BtnCustomTableAlign.ShowImage = True
        '
        'BtnCustomHeatMap
        '
        Me.BtnCustomHeatMap.Image = CType(resources.GetObject("BtnCustomHeatMap.Image"), System.Drawing.Image)
        Me.BtnCustomHeatMap.Items.Add(Me.BtnCustomTableHeatmap)
        Me.BtnCustomHeatMap.Items.Add(Me.BtnCustomMapHeatmap)
        Me.BtnCustomHeatMap.Label = "Heatmap"
        Me.BtnCustomHeatMap.Name = "BtnCustomHeatMap"
        Me.BtnCustomHeatMap.ShowImage = True
        '
        'BtnCustomTableHeatmap
        '
        Me.BtnCustomTableHeatmap.Label = "Table"
        Me.BtnCustomTableHeatmap.Name = "BtnCustomTableHeatmap"
        Me.BtnCustomTableHeatmap.ShowImage = True
        '
        'BtnCustomMapHeatmap
        '
        Me.BtnCustomMapHeatmap.Label = "Map"
        Me.BtnCustomMapHeatmap.Name = "BtnCustomMapHeatmap"
        Me.BtnCustomMapHeatmap.ShowImage = True
        '
        'BtnCustomArrangeCircle
        '
        Me.BtnCustomArrangeCircle.Image = CType(resources.GetObject("BtnCustomArrangeCircle.Image"), System.Drawing.Image)
        Me.BtnCustomArrangeCircle.Label = "Arrange Circle"
        Me.BtnCustomArrangeCircle.Name = "BtnCustomArrangeCircle"
        Me.BtnCustomArrangeCircle.ShowImage = True
        '
        'BtnCustomSelectSimilar
        '
        Me.BtnCustomSelectSimilar.Image = CType(resources.GetObject("BtnCustomSelectSimilar.Image"), System.Drawing.Image)
        Me.BtnCustomSelectSimilar.Label = "Select Similar"
        Me.BtnCustomSelectSimilar.Name = "BtnCustomSelectSimilar"
        Me.BtnCustomSelectSimilar.ShowImage = True
        '
        'BtnCustomMultiplyShapes
        '
        Me.BtnCustomMultiplyShapes.Image = CType(resources.GetObject("BtnCustomMultiplyShapes.Image"), System.Drawing.Image)
        Me.BtnCustomMultiplyShapes.Label = "Multiply Shapes"
        Me.BtnCustomMultiplyShapes.Name = "BtnCustomMultiplyShapes"
        Me.BtnCustomMultiplyShapes.ShowImage = True
        '
        'BtnCustomAngleFormat
        '
        Me.BtnCustomAngleFormat.Image = CType(resources.GetObject("BtnCustomAngleFormat.Image"), System.Drawing.Image)
        Me.BtnCustomAngleFormat.Label = "Angle Format"
        Me.BtnCustomAngleFormat.Name = "BtnCustomAngleFormat"
        Me.BtnCustomAngleFormat.ShowImage = True
        '
        'BtnCustomShapeCount
        '
        Me.BtnCustomShapeCount.Image = CType(resources.GetObject("BtnCustomShapeCount.Image"), System.Drawing.Image)
        Me.BtnCustomShapeCount.Label = "Shape Count"
        Me.BtnCustomShapeCount.Name = "BtnCustomShapeCount"
        Me.BtnCustomShapeCount.ShowImage = True
        '
        'BtnCustomSetMargin
        '
        Me.BtnCustomSetMargin.Image = CType(resources.GetObject("BtnCustomSetMargin.Image"), System.Drawing.Image)
        Me.BtnCustomSetMargin.Label = "Set Margin"
        Me.BtnCustomSetMargin.Name = "BtnCustomSetMargin"
        Me.BtnCustomSetMargin.ShowImage = True
        '
        'BtnCustomConnector
        '
        Me.BtnCustomConnector.Image = CType(resources.GetObject("BtnCustomConnector.Image"), System.Drawing.Image)
        Me.BtnCustomConnector.Items.Add(Me.BtnCustomTopDown)
        Me.BtnCustomConnector.Items.Add(Me.BtnCustomDownLeft)
        Me.BtnCustomConnector.Label = "Connector"
        Me.BtnCustomConnector.Name = "BtnCustomConnector"
        Me.BtnCustomConnector.ShowImage = True
        '
        'BtnCustomTopDown
        '
        Me.BtnCustomTopDown.Image = CType(resources.GetObject("BtnCustomTopDown.Image"), System.Drawing.Image)
        Me.BtnCustomTopDown.Label = "Top Down"
        Me.BtnCustomTopDown.Name = "BtnCustomTopDown"
        Me.BtnCustomTopDown.ShowImage = True
        '
        'BtnCustomDownLeft
        '
        Me.BtnCustomDownLeft.Image = CType(resources.GetObject("BtnCustomDownLeft.Image"), System.Drawing.Image)
        Me.BtnCustomDownLeft.Label = "Down Left"
        Me.BtnCustomDownLeft.Name = "BtnCustomDownLeft"
        Me.BtnCustomDownLeft.ShowImage = True
        '
        'BtnCustomReplaceText
        '
        Me.BtnCustomReplaceText.Image = CType(resources.GetObject("BtnCustomReplaceText.Image"), System.Drawing.Image)
        Me.BtnCustomReplaceText.Label = "Replace Text"
        Me.BtnCustomReplaceText.Name = "BtnCustomReplaceText"
        Me.BtnCustomReplaceText.ShowImage = True
        '
        'BtnCustomRemoveText
        '
        Me.BtnCustomRemoveText.Image = CType(resources.GetObject("BtnCustomRemoveText.Image"), System.Drawing.Image)
        Me.BtnCustomRemoveText.Label = "Remove Text"
        Me.BtnCustomRemoveText.Name = "BtnCustomRemoveText"
        Me.BtnCustomRemoveText.ShowImage = True
        '
        'BtnCustomGuestimate
        '
        Me.BtnCustomGuestimate.Image = CType(resources.GetObject("BtnCustomGuestimate.Image"), System.Drawing.Image)
        Me.BtnCustomGuestimate.Items.Add(Me.BtnCustomInstruction)
        Me.BtnCustomGuestimate.Label = "Guestimate"
        Me.BtnCustomGuestimate.Name = "BtnCustomGuestimate"
        '
        'BtnCustomInstruction
        '
        Me.BtnCustomInstruction.Image = CType(resources.GetObject("BtnCustomInstruction.Image"), System.Drawing.Image)
        Me.BtnCustomInstruction.Label = "Instruction"
        Me.BtnCustomInstruction.Name = "BtnCustomInstruction"
        Me.BtnCustomInstruction.ShowImage = True
        '
        'BtnCustomMergeText
        '
        Me.BtnCustomMergeText.Image = CType(resources.GetObject("BtnCustomMergeText.Image"), System.Drawing.Image)
        Me.BtnCustomMergeText.Label = "Merge Text"
        Me.BtnCustomMergeText.Name = "BtnCustomMergeText"
        Me.BtnCustomMergeText.ShowImage = True
        '
        'BtnCustomSplitText
        '
        Me.BtnCustomSplitText.Image = CType(resources.GetObject("BtnCustomSplitText.Image"), System.Drawing.Image)
        Me.BtnCustomSplitText.Label = "Split Text"
        Me.BtnCustomSplitText.Name = "BtnCustomSplitText"
        Me.BtnCustomSplitText.ShowImage = True
        '
        'BtnCustomStickers
        '
        Me.BtnCustomStickers.Image = CType(resources.GetObject("BtnCustomStickers.Image"), System.Drawing.Image)
        Me.BtnCustomStickers.Items.Add(Me.BtnCustomWIP)
        Me.BtnCustomStickers.Items.Add(Me.BtnCustomDraft)
        Me.BtnCustomStickers.Items.Add(Me.BtnCustomUnderReview)
        Me.BtnCustomStickers.Items.Add(Me.BtnCustomFinalized)
        Me.BtnCustomStickers.Items.Add(Me.BtnCustomNeedRevision)
        Me.BtnCustomStickers.Items.Add(Me.BtnCustomPlaceholder)
        Me.BtnCustomStickers.Label = "Stickers"
        Me.BtnCustomStickers.Name = "BtnCustomStickers"
        Me.BtnCustomStickers.ShowImage = True
        '
        'BtnCustomWIP
        '
        Me.BtnCustomWIP.Label = "WIP"
        Me.BtnCustomWIP.Name = "BtnCustomWIP"
        Me.BtnCustomWIP.ShowImage = True
        '
        'BtnCustomDraft
        '
        Me.BtnCustomDraft.Label = "Draft"
        Me.BtnCustomDraft.Name = "BtnCustomDraft"
        Me.BtnCustomDraft.ShowImage = True
        '
        'BtnCustomUnderReview
        '
        Me.BtnCustomUnderReview.Label = "Under Review"
        Me.BtnCustomUnderReview.Name = "BtnCustomUnderReview"
        Me.BtnCustomUnderReview.ShowImage = True
        '
        'BtnCustomFinalized
        '
        Me.BtnCustomFinalized.Label = "Finalized"
        Me.BtnCustomFinalized.Name = "BtnCustomFinalized"
        Me.BtnCustomFinalized.ShowImage = True
        '
        'BtnCustomNeedRevision
        '
        Me.BtnCustomNeedRevision.Label = "Need Revision"
        Me.BtnCustomNeedRevision.Name = "BtnCustomNeedRevision"
        Me.BtnCustomNeedRevision.ShowImage = True
        '
        'BtnCustomPlaceholder
        '
        Me.BtnCustomPlaceholder.Label = "Placeholder"
        Me.BtnCustomPlaceholder.Name = "BtnCustomPlaceholder"
        Me.BtnCustomPlaceholder.ShowImage = True
        '
        'BtnCustomColorCodes
        '
        Me.BtnCustomColorCodes.Image = CType(resources.GetObject("BtnCustomColorCodes.Image"), System.Drawing.Image)
        Me.BtnCustomColorCodes.Label = "Color Codes"
        Me.BtnCustomColorCodes.Name = "BtnCustomColorCodes"
        Me.BtnCustomColorCodes.ShowImage = True
        '
        'BtnCustomSlideSize
        '
        Me.BtnCustomSlideSize.Image = CType(resources.GetObject("BtnCustomSlideSize.Image"), System.Drawing.Image)
        Me.BtnCustomSlideSize.Label = "Slide Size"
        Me.BtnCustomSlideSize.Name = "BtnCustomSlideSize"
        Me.BtnCustomSlideSize.ShowImage = True
        Me.BtnCustomSlideSize.Visible = False
        '
        'BtnCustomFirst
        '
        Me.BtnCustomFirst.Label = "First"
        Me.BtnCustomFirst.Name = "BtnCustomFirst"
        '
        'BtnCustomLast
        '
        Me.BtnCustomLast.Label = "Last"
        Me.BtnCustomLast.Name = "BtnCustomLast"
        '
        'BtnCustomBack
        '
        Me.BtnCustomBack.Image = CType(resources.GetObject("BtnCustomBack.Image"), System.Drawing.Image)
        Me.BtnCustomBack.Label = " "
        Me.BtnCustomBack.Name = "BtnCustomBack"
        Me.BtnCustomBack.ShowImage = True
        Me.BtnCustomBack.ShowLabel = False
        '
        'BtnCustomNext
        '
        Me.BtnCustomNext.Image = CType(resources.GetObject("BtnCustomNext.Image"), System.Drawing.Image)
        Me.BtnCustomNext.Label = " "
        Me.BtnCustomNext.Name = "BtnCustomNext"
        Me.BtnCustomNext.ShowImage = True
        Me.BtnCustomNext.ShowLabel = False
        '
        'BtnCustomLanguageSetting
        '
        Me.BtnCustomLanguageSetting.Image = CType(resources.GetObject("BtnCustomLanguageSetting.Image"), System.Drawing.Image)
        Me.BtnCustomLanguageSetting.Label = "Language Setting"
        Me.BtnCustomLanguageSetting.Name = "BtnCustomLanguageSetting"
        Me.BtnCustomLanguageSetting.ShowImage = True
        '
        'BtnCustomTranslation
        '
        Me.BtnCustomTranslation.Image = CType(resources.GetObject("BtnCustomTranslation.Image"), System.Drawing.Image)
        Me.BtnCustomTranslation.Label = "Translation"
        Me.BtnCustomTranslation.Name = "BtnCustomTranslation"
        Me.BtnCustomTranslation.ShowImage = True
        '
        'BtnCustomWellelinAI
        '
        Me.BtnCustomWellelinAI.Image = CType(resources.GetObject("BtnCustomWellelinAI.Image"), System.Drawing.Image)
        Me.BtnCustomWellelinAI.Label = "Wellelin AI"
        Me.BtnCustomWellelinAI.Name = "BtnCustomWellelinAI"
        Me.BtnCustomWellelinAI.ShowImage = True
        '
        'BtnCustomSendtoWellelin
        '
        Me.BtnCustomSendtoWellelin.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnCustomSendtoWellelin.Image = CType(resources.GetObject("BtnCustomSendtoWellelin.Image"), System.Drawing.Image)
        Me.BtnCustomSendtoWellelin.Label = "Send to Wellelin"
        Me.BtnCustomSendtoWellelin.Name = "BtnCustomSendtoWellelin"
        Me.BtnCustomSendtoWellelin.ShowImage = True
        '
        'BtnCustomSendBug
        '
        Me.BtnCustomSendBug.Image = CType(resources.GetObject("BtnCustomSendBug.Image"), System.Drawing.Image)
        Me.BtnCustomSendBug.Label = "Send Bug"
        Me.BtnCustomSendBug.Name = "BtnCustomSendBug"
        Me.BtnCustomSendBug.ShowImage = True
        '
        'BtnCustomCheckUpdates
        '
        Me.BtnCustomCheckUpdates.Image = CType(resources.GetObject("BtnCustomCheckUpdates.Image"), System.Drawing.Image)
        Me.BtnCustomCheckUpdates.Label = "Check for Updates"
        Me.BtnCustomCheckUpdates.Name = "BtnCustomCheckUpdates"
        Me.BtnCustomCheckUpdates.ShowImage = True
        '
        'BtnCustomSkeyList
        '
        Me.BtnCustomSkeyList.Image = CType(resources.GetObject("BtnCustomSkeyList.Image"), System.Drawing.Image)
        Me.BtnCustomSkeyList.Label = "S-Key List"
        Me.BtnCustomSkeyList.Name = "BtnCustomSkeyList"
        Me.BtnCustomSkeyList.ShowImage = True
        '
        'BtnCustomCleanupTools
        '
        Me.BtnCustomCleanupTools.Image = CType(resources.GetObject("BtnCustomCleanupTools.Image"), System.Drawing.Image)
        Me.BtnCustomCleanupTools.Label = "Cleanup Tools"
        Me.BtnCustomCleanupTools.Name = "BtnCustomCleanupTools"
        Me.BtnCustomCleanupTools.ShowImage = True
        '
        'BtnCustomGlobalCheck
        '
        Me.BtnCustomGlobalCheck.Image = CType(resources.GetObject("BtnCustomGlobalCheck.Image"), System.Drawing.Image)
        Me.BtnCustomGlobalCheck.Label = "Global Check"
        Me.BtnCustomGlobalCheck.Name = "BtnCustomGlobalCheck"
        Me.BtnCustomGlobalCheck.ShowImage = True
        '
        'BtnCustomInfoLens
        '
        Me.BtnCustomInfoLens.Image = CType(resources.GetObject("BtnCustomInfoLens.Image"), System.Drawing.Image)
        Me.BtnCustomInfoLens.Items.Add(Me.BtnCustomLensTable)
        Me.BtnCustomInfoLens.Items.Add(Me.BtnCustomLensText)
        Me.BtnCustomInfoLens.Label = "Info Lens"
        Me.BtnCustomInfoLens.Name = "BtnCustomInfoLens"
        Me.BtnCustomInfoLens.ShowImage = True
        '
        'BtnCustomLensTable
        '
        Me.BtnCustomLensTable.Label = "Table"
        Me.BtnCustomLensTable.Name = "BtnCustomLensTable"
        Me.BtnCustomLensTable.ShowImage = True
        '
        'BtnCustomLensText
        '
        Me.BtnCustomLensText.Label = "Text"
        Me.BtnCustomLensText.Name = "BtnCustomLensText"
        Me.BtnCustomLensText.ShowImage = True
        '
        'BtnCustomActivation
        '
        Me.BtnCustomActivation.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnCustomActivation.Image = CType(resources.GetObject("BtnCustomActivation.Image"), System.Drawing.Image)
        Me.BtnCustomActivation.Label = "Activate License"
        Me.BtnCustomActivation.Name = "BtnCustomActivation"
        Me.BtnCustomActivation.ShowImage = True
        '
        'BtnInfo
        '
        Me.BtnInfo.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnInfo.Image = CType(resources.GetObject("BtnInfo.Image"), System.Drawing.Image)
        Me.BtnInfo.Items.Add(Me.BtnUserManual)
        Me.BtnInfo.Label = " "
        Me.BtnInfo.Name = "BtnInfo"
        '
        'BtnUserManual
        '
        Me.BtnUserManual.Image = CType(resources.GetObject("BtnUserManual.Image"), System.Drawing.Image)
        Me.BtnUserManual.Label = "User Manual"
        Me.BtnUserManual.Name = "BtnUserManual"
        Me.BtnUserManual.ShowImage = True
        '
        'BtnTemplate
        '
        Me.BtnTemplate.Image = CType(resources.GetObject("BtnTemplate.Image"), System.Drawing.Image)
        Me.BtnTemplate.Label = " "
        Me.BtnTemplate.Name = "BtnTemplate"
        Me.BtnTemplate.ShowImage = True
        Me.BtnTemplate.ShowLabel = False
        '
        'BtnLayoutTools
        '
        Me.BtnLayoutTools.Image = CType(resources.GetObject("BtnLayoutTools.Image"), System.Drawing.Image)
        Me.BtnLayoutTools.Label = " "
        Me.BtnLayoutTools.Name = "BtnLayoutTools"
        Me.BtnLayoutTools.ShowImage = True
        Me.BtnLayoutTools.ShowLabel = False
        '
        'BtnColorPalette
        '
        Me.BtnColorPalette.Image = CType(resources.GetObject("BtnColorPalette.Image"), System.Drawing.Image)
        Me.BtnColorPalette.Label = " "
        Me.BtnColorPalette.Name = "BtnColorPalette"
        Me.BtnColorPalette.ShowImage = True
        Me.BtnColorPalette.ShowLabel = False
        '
        'BtnGraphicElements
        '
        Me.BtnGraphicElements.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnGraphicElements.Image = CType(resources.GetObject("BtnGraphicElements.Image"), System.Drawing.Image)
        Me.BtnGraphicElements.Label = "Graphic Elements"
        Me.BtnGraphicElements.Name = "BtnGraphicElements"
        Me.BtnGraphicElements.ShowImage = True
        '
        'ManuTracker
        '
        Me.ManuTracker.Image = CType(resources.GetObject("ManuTracker.Image"), System.Drawing.Image)
        Me.ManuTracker.Items.Add(Me.BtnSC)
        Me.ManuTracker.Items.Add(Me.BtnOcta)
        Me.ManuTracker.Items.Add(Me.BtnLorvavex)
        Me.ManuTracker.Items.Add(Me.BtnNonsub)
        Me.ManuTracker.Label = "Tracker"
        Me.ManuTracker.Name = "ManuTracker"
        Me.ManuTracker.ShowImage = True
        '
        'BtnSC
        '
        Me.BtnSC.Label = "Northwind Partners"
        Me.BtnSC.Name = "BtnSC"
        Me.BtnSC.ShowImage = True
        '
        'BtnOcta
        '
        Me.BtnOcta.Label = "Contoso Bio"
        Me.BtnOcta.Name = "BtnOcta"
        Me.BtnOcta.ShowImage = True
        '
        'BtnLorvavex
        '
        Me.BtnLorvavex.Label = "Fabrikam"
        Me.BtnLorvavex.Name = "BtnLorvavex"
        Me.BtnLorvavex.ShowImage = True
        '
        'BtnNonsub
        '
        Me.BtnNonsub.Label = "Non-Sub"
        Me.BtnNonsub.Name = "BtnNonsub"
        Me.BtnNonsub.ShowImage = True
        '
        'BtnStickerNotes
        '
        Me.BtnStickerNotes.Image = CType(resources.GetObject("BtnStickerNotes.Image"), System.Drawing.Image)
        Me.BtnStickerNotes.Label = "Sticker Note"
        Me.BtnStickerNotes.Name = "BtnStickerNotes"
        Me.BtnStickerNotes.ShowImage = True
        '
        'BtnDone
        '
        Me.BtnDone.Image = CType(resources.GetObject("BtnDone.Image"), System.Drawing.Image)
        Me.BtnDone.Label = "Done"
        Me.BtnDone.Name = "BtnDone"
        Me.BtnDone.ShowImage = True
        '
        'BtnVersion
        '
        Me.BtnVersion.Image = CType(resources.GetObject("BtnVersion.Image"), System.Drawing.Image)
        Me.BtnVersion.Label = "Version"
        Me.BtnVersion.Name = "BtnVersion"
        Me.BtnVersion.ShowImage = True
        '
        'BtnSlideNumber
        '
        Me.BtnSlideNumber.Image = CType(resources.GetObject("BtnSlideNumber.Image"), System.Drawing.Image)
        Me.BtnSlideNumber.Items.Add(Me.BtnSlidenumberall)
        Me.BtnSlideNumber.Label = "Slide No."
        Me.BtnSlideNumber.Name = "BtnSlideNumber"
        '
        'BtnSlidenumberall
        '
        Me.BtnSlidenumberall.Label = "Same Slide No."
        Me.BtnSlidenumberall.Name = "BtnSlidenumberall"
        Me.BtnSlidenumberall.ShowImage = True
        '
        'BtnDelete
        '
        Me.BtnDelete.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnDelete.Image = CType(resources.GetObject("BtnDelete.Image"), System.Drawing.Image)
        Me.BtnDelete.Items.Add(Me.BtnDeleteAll)
        Me.BtnDelete.Label = "Delete"
        Me.BtnDelete.Name = "BtnDelete"
        '
        'BtnDeleteAll
        '
        Me.BtnDeleteAll.Label = "Delete All Stickers"
        Me.BtnDeleteAll.Name = "BtnDeleteAll"
        Me.BtnDeleteAll.ShowImage = True
        '
        'BtnSimple
        '
        Me.BtnSimple.Label = "Simple"
        Me.BtnSimple.Name = "BtnSimple"
        '
        'BtnStandard
        '
        Me.BtnStandard.Label = "Standard"
        Me.BtnStandard.Name = "BtnStandard"
        '
        'BtnComplex
        '
        Me.BtnComplex.Label = "Complex"
        Me.BtnComplex.Name = "BtnComplex"
        '
        'BtnNoChanges
        '
        Me.BtnNoChanges.Label = "No Changes"
        Me.BtnNoChanges.Name = "BtnNoChanges"
        '
        'BtnShowOverall
        '
        Me.BtnShowOverall.Label = "Show Overall"
        Me.BtnShowOverall.Name = "BtnShowOverall"
        '
        'BtnDecomposetable
        '
        Me.BtnDecomposetable.Image = CType(resources.GetObject("BtnDecomposetable.Image"), System.Drawing.Image)
        Me.BtnDecomposetable.Label = "Decompose Table"
        Me.BtnDecomposetable.Name = "BtnDecomposetable"
        Me.BtnDecomposetable.ShowImage = True
        '
        'BtnTableAlign
        '
        Me.BtnTableAlign.Image = CType(resources.GetObject("BtnTableAlign.Image"), System.Drawing.Image)
        Me.BtnTableAlign.Label = "Table Align"
        Me.BtnTableAlign.Name = "BtnTableAlign"
        Me.BtnTableAlign.ShowImage = True
        '
        'MenuHeatmap
        '
        Me.MenuHeatmap.Image = CType(resources.GetObject("MenuHeatmap.Image"), System.Drawing.Image)
        Me.MenuHeatmap.Items.Add(Me.BtnTableHM)
        Me.MenuHeatmap.Items.Add(Me.BtnMapHM)
        Me.MenuHeatmap.Label = "Heatmap"
        Me.MenuHeatmap.Name = "MenuHeatmap"
        Me.MenuHeatmap.ShowImage = True
        '
        'BtnTableHM
        '
        Me.BtnTableHM.Label = "Table"
        Me.BtnTableHM.Name = "BtnTableHM"
        Me.BtnTableHM.ShowImage = True
        '
        'BtnMapHM
        '
        Me.BtnMapHM.Label = "Map"
        Me.BtnMapHM.Name = "BtnMapHM"
        Me.BtnMapHM.ShowImage = True
        '
        'BtnArrangeCircle
        '
        Me.BtnArrangeCircle.Image = CType(resources.GetObject("BtnArrangeCircle.Image"), System.Drawing.Image)
        Me.BtnArrangeCircle.Label = "Arrange Circle"
        Me.BtnArrangeCircle.Name = "BtnArrangeCircle"
        Me.BtnArrangeCircle.ShowImage = True
        '
        'BtnSelectSimilar
        '
        Me.BtnSelectSimilar.Image = CType(resources.GetObject("BtnSelectSimilar.Image"), System.Drawing.Image)
        Me.BtnSelectSimilar.Label = "Select Similar"
        Me.BtnSelectSimilar.Name = "BtnSelectSimilar"
        Me.BtnSelectSimilar.ShowImage = True
        '
        'BtnMultiplyShapes
        '
        Me.BtnMultiplyShapes.Image = CType(resources.GetObject("BtnMultiplyShapes.Image"), System.Drawing.Image)
        Me.BtnMultiplyShapes.Label = "Multiply Shapes"
        Me.BtnMultiplyShapes.Name = "BtnMultiplyShapes"
        Me.BtnMultiplyShapes.ShowImage = True
        '
        'BtnAngleFormat
        '
        Me.BtnAngleFormat.Image = CType(resources.GetObject("BtnAngleFormat.Image"), System.Drawing.Image)
        Me.BtnAngleFormat.Label = "Angle Format"
        Me.BtnAngleFormat.Name = "BtnAngleFormat"
        Me.BtnAngleFormat.ShowImage = True
        '
        'BtnShapeCount
        '
        Me.BtnShapeCount.Image = CType(resources.GetObject("BtnShapeCount.Image"), System.Drawing.Image)
        Me.BtnShapeCount.Label = "Shape Count"
        Me.BtnShapeCount.Name = "BtnShapeCount"
        Me.BtnShapeCount.ShowImage = True
        '
        'BtnSetMargin
        '
        Me.BtnSetMargin.Image = CType(resources.GetObject("BtnSetMargin.Image"), System.Drawing.Image)
        Me.BtnSetMargin.Label = "Set Margin"
        Me.BtnSetMargin.Name = "BtnSetMargin"
        Me.BtnSetMargin.ShowImage = True
        '
        'MenuConnector
        '
        Me.MenuConnector.Image = CType(resources.GetObject("MenuConnector.Image"), System.Drawing.Image)
        Me.MenuConnector.Items.Add(Me.BtnTopDown)
        Me.MenuConnector.Items.Add(Me.BtnDownLeft)
        Me.MenuConnector.Label = "Connector"
        Me.MenuConnector.Name = "MenuConnector"
        Me.MenuConnector.ShowImage = True
        '
        'BtnTopDown
        '
        Me.BtnTopDown.Image = CType(resources.GetObject("BtnTopDown.Image"), System.Drawing.Image)
        Me.BtnTopDown.Label = "Top Down"
        Me.BtnTopDown.Name = "BtnTopDown"
        Me.BtnTopDown.ShowImage = True
        '
        'BtnDownLeft
        '
        Me.BtnDownLeft.Image = CType(resources.GetObject("BtnDownLeft.Image"), System.Drawing.Image)
        Me.BtnDownLeft.Label = "Down Left"
        Me.BtnDownLeft.Name = "BtnDownLeft"
        Me.BtnDownLeft.ShowImage = True
        '
        'BtnReplaceText
        '
        Me.BtnReplaceText.Image = CType(resources.GetObject("BtnReplaceText.Image"), System.Drawing.Image)
        Me.BtnReplaceText.Label = "Replace Text"
        Me.BtnReplaceText.Name = "BtnReplaceText"
        Me.BtnReplaceText.ShowImage = True
        '
        'BtnRemovedText
        '
        Me.BtnRemovedText.Image = CType(resources.GetObject("BtnRemovedText.Image"), System.Drawing.Image)
        Me.BtnRemovedText.Label = "Remove Text"
        Me.BtnRemovedText.Name = "BtnRemovedText"
        Me.BtnRemovedText.ShowImage = True
        '
        'BtnGuestimate
        '
        Me.BtnGuestimate.Image = CType(resources.GetObject("BtnGuestimate.Image"), System.Drawing.Image)
        Me.BtnGuestimate.Items.Add(Me.BtnInstruction)
        Me.BtnGuestimate.Label = "Guestimate"
        Me.BtnGuestimate.Name = "BtnGuestimate"
        '
        'BtnInstruction
        '
        Me.BtnInstruction.Image = CType(resources.GetObject("BtnInstruction.Image"), System.Drawing.Image)
        Me.BtnInstruction.Label = "Instruction"
        Me.BtnInstruction.Name = "BtnInstruction"
        Me.BtnInstruction.ShowImage = True
        '
        'BtnMergeText
        '
        Me.BtnMergeText.Image = CType(resources.GetObject("BtnMergeText.Image"), System.Drawing.Image)
        Me.BtnMergeText.Label = "Merge Text"
        Me.BtnMergeText.Name = "BtnMergeText"
        Me.BtnMergeText.ShowImage = True
        '
        'BtnSplitText
        '
        Me.BtnSplitText.Image = CType(resources.GetObject("BtnSplitText.Image"), System.Drawing.Image)
        Me.BtnSplitText.Label = "Split Text"
        Me.BtnSplitText.Name = "BtnSplitText"
        Me.BtnSplitText.ShowImage = True
        '
        'MenuStickers
        '
        Me.MenuStickers.Image = CType(resources.GetObject("MenuStickers.Image"), System.Drawing.Image)
        Me.MenuStickers.Items.Add(Me.BtnWIP)
        Me.MenuStickers.Items.Add(Me.BtnDraft)
        Me.MenuStickers.Items.Add(Me.BtnUnderReview)
        Me.MenuStickers.Items.Add(Me.BtnFinalized)
        Me.MenuStickers.Items.Add(Me.BtnNeedRevision)
        Me.MenuStickers.Items.Add(Me.BtnPlaceholder)
        Me.MenuStickers.Label = "Stickers"
        Me.MenuStickers.Name = "MenuStickers"
        Me.MenuStickers.ShowImage = True
        '
        'BtnWIP
        '
        Me.BtnWIP.Label = "WIP"
        Me.BtnWIP.Name = "BtnWIP"
        Me.BtnWIP.ShowImage = True
        '
        'BtnDraft
        '
        Me.BtnDraft.Label = "Draft"
        Me.BtnDraft.Name = "BtnDraft"
        Me.BtnDraft.ShowImage = True
        '
        'BtnUnderReview
        '
        Me.BtnUnderReview.Label = "Under Review"
        Me.BtnUnderReview.Name = "BtnUnderReview"
        Me.BtnUnderReview.ShowImage = True
        '
        'BtnFinalized
        '
        Me.BtnFinalized.Label = "Finalized"
        Me.BtnFinalized.Name = "BtnFinalized"
        Me.BtnFinalized.ShowImage = True
        '
        'BtnNeedRevision
        '
        Me.BtnNeedRevision.Label = "Need Revision"
        Me.BtnNeedRevision.Name = "BtnNeedRevision"
        Me.BtnNeedRevision.ShowImage = True
        '
        'BtnPlaceholder
        '
        Me.BtnPlaceholder.Label = "Placeholder"
        Me.BtnPlaceholder.Name = "BtnPlaceholder"
        Me.BtnPlaceholder.ShowImage = True
        '
        'BtnColorCodes
        '
        Me.BtnColorCodes.Image = CType(resources.GetObject("BtnColorCodes.Image"), System.Drawing.Image)
        Me.BtnColorCodes.Label = "Color Codes"
        Me.BtnColorCodes.Name = "BtnColorCodes"
        Me.BtnColorCodes.ShowImage = True
        '
        'BtnSlideSize
        '
        Me.BtnSlideSize.Image = CType(resources.GetObject("BtnSlideSize.Image"), System.Drawing.Image)
        Me.BtnSlideSize.Label = "Slide Size"
        Me.BtnSlideSize.Name = "BtnSlideSize"
        Me.BtnSlideSize.ShowImage = True
        Me.BtnSlideSize.Visible = False
        '
        'BtnFirst
        '
        Me.BtnFirst.Label = "First"
        Me.BtnFirst.Name = "BtnFirst"
        '
        'BtnLast
        '
        Me.BtnLast.Label = "Last"
        Me.BtnLast.Name = "BtnLast"
        '
        'BtnBack
        '
        Me.BtnBack.Image = CType(resources.GetObject("BtnBack.Image"), System.Drawing.Image)
        Me.BtnBack.Label = " "
        Me.BtnBack.Name = "BtnBack"
        Me.BtnBack.ShowImage = True
        Me.BtnBack.ShowLabel = False
        '
        'BtnNext
        '
        Me.BtnNext.Image = CType(resources.GetObject("BtnNext.Image"), System.Drawing.Image)
        Me.BtnNext.Label = " "
        Me.BtnNext.Name = "BtnNext"
        Me.BtnNext.ShowImage = True
        Me.BtnNext.ShowLabel = False
        '
        'BtnLanguageSetting
        '
        Me.BtnLanguageSetting.Image = CType(resources.GetObject("BtnLanguageSetting.Image"), System.Drawing.Image)
        Me.BtnLanguageSetting.Label = "Language Setting"
        Me.BtnLanguageSetting.Name = "BtnLanguageSetting"
        Me.BtnLanguageSetting.ShowImage = True
        '
        'BtnTranslate
        '
        Me.BtnTranslate.Image = CType(resources.GetObject("BtnTranslate.Image"), System.Drawing.Image)
        Me.BtnTranslate.Label = "Translation"
        Me.BtnTranslate.Name = "BtnTranslate"
        Me.BtnTranslate.ShowImage = True
        '
        'BtnWellelinAI
        '
        Me.BtnWellelinAI.Image = CType(resources.GetObject("BtnWellelinAI.Image"), System.Drawing.Image)
        Me.BtnWellelinAI.Label = "Wellelin AI"
        Me.BtnWellelinAI.Name = "BtnWellelinAI"
        Me.BtnWellelinAI.ShowImage = True
        '
        'BtnSendtoWellelin
        '
        Me.BtnSendtoWellelin.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnSendtoWellelin.Image = CType(resources.GetObject("BtnSendtoWellelin.Image"), System.Drawing.Image)
        Me.BtnSendtoWellelin.Label = "Send to Wellelin"
        Me.BtnSendtoWellelin.Name = "BtnSendtoWellelin"
        Me.BtnSendtoWellelin.ShowImage = True
        '
        'BtnSendBug
        '
        Me.BtnSendBug.Image = CType(resources.GetObject("BtnSendBug.Image"), System.Drawing.Image)
        Me.BtnSendBug.Label = "Send Bug"
        Me.BtnSendBug.Name = "BtnSendBug"
        Me.BtnSendBug.ShowImage = True
        '
        'BtnCheckUpdates
        '
        Me.BtnCheckUpdates.Image = CType(resources.GetObject("BtnCheckUpdates.Image"), System.Drawing.Image)
        Me.BtnCheckUpdates.Label = "Check for Updates"
        Me.BtnCheckUpdates.Name = "BtnCheckUpdates"
        Me.BtnCheckUpdates.ShowImage = True
        '
        'BtnSKeylist
        '
        Me.BtnSKeylist.Image = CType(resources.GetObject("BtnSKeylist.Image"), System.Drawing.Image)
        Me.BtnSKeylist.Label = "S-Key List"
        Me.BtnSKeylist.Name = "BtnSKeylist"
        Me.BtnSKeylist.ShowImage = True
        '
        'BtnCleanupTools
        '
        Me.BtnCleanupTools.Image = CType(resources.GetObject("BtnCleanupTools.Image"), System.Drawing.Image)
        Me.BtnCleanupTools.Label = "Cleanup Tools"
        Me.BtnCleanupTools.Name = "BtnCleanupTools"
        Me.BtnCleanupTools.ShowImage = True
        '
        'BtnGlobalCheck
        '
        Me.BtnGlobalCheck.Image = CType(resources.GetObject("BtnGlobalCheck.Image"), System.Drawing.Image)
        Me.BtnGlobalCheck.Label = "Global Check"
        Me.BtnGlobalCheck.Name = "BtnGlobalCheck"
        Me.BtnGlobalCheck.ShowImage = True
        '
        'BtnInfoLens
        '
        Me.BtnInfoLens.Image = CType(resources.GetObject("BtnInfoLens.Image"), System.Drawing.Image)
        Me.BtnInfoLens.Items.Add(Me.BtnLensTable)
        Me.BtnInfoLens.Items.Add(Me.BtnLensText)
        Me.BtnInfoLens.Label = "Info Lens"
        Me.BtnInfoLens.Name = "BtnInfoLens"
        Me.BtnInfoLens.ShowImage = True
        '
        'BtnLensTable
        '
        Me.BtnLensTable.Label = "Table"
        Me.BtnLensTable.Name = "BtnLensTable"
        Me.BtnLensTable.ShowImage = True
        '
        'BtnLensText
        '
        Me.BtnLensText.Label = "Text"
        Me.BtnLensText.Name = "BtnLensText"
        Me.BtnLensText.ShowImage = True
        '
        'BtnActivation
        '
        Me.BtnActivation.ControlSize = Microsoft.Office.Core.RibbonControlSize.RibbonControlSizeLarge
        Me.BtnActivation.Image = CType(resources.GetObject("BtnActivation.Image"), System.Drawing.Image)
        Me.BtnActivation.Label = "Activate License"
        Me.BtnActivation.Name = "BtnActivation"
        Me.BtnActivation.ShowImage = True
        '
        'WellelinRibbon
        '
        Me.Name = "WellelinRibbon"
        Me.RibbonType = "Microsoft.PowerPoint.Presentation"
        Me.Tabs.Add(Me.CustomClientTab)
        Me.Tabs.Add(Me.WellelinHome)
        Me.CustomClientTab.ResumeLayout(False)
        Me.CustomClientTab.PerformLayout()
        Me.CustomInfo.ResumeLayout(False)
        Me.CustomInfo.PerformLayout()
        Me.CustomAsset.ResumeLayout(False)
        Me.CustomAsset.PerformLayout()
        Me.CustomTableTools.ResumeLayout(False)
        Me.CustomTableTools.PerformLayout()
        Me.CustomShapeLayoutTools.ResumeLayout(False)
        Me.CustomShapeLayoutTools.PerformLayout()
        Me.CustomTextDataTools.ResumeLayout(False)
        Me.CustomTextDataTools.PerformLayout()
        Me.CustomSlideTools.ResumeLayout(False)
        Me.CustomSlideTools.PerformLayout()
        Me.Box3.ResumeLayout(False)
        Me.Box3.PerformLayout()
        Me.Box4.ResumeLayout(False)
        Me.Box4.PerformLayout()
        Me.CustomAITools.ResumeLayout(False)
        Me.CustomAITools.PerformLayout()
        Me.CustomOtherTools.ResumeLayout(False)
        Me.CustomOtherTools.PerformLayout()
        Me.CustomActivation.ResumeLayout(False)
        Me.CustomActivation.PerformLayout()
        Me.WellelinHome.ResumeLayout(False)
        Me.WellelinHome.PerformLayout()
        Me.GrpInfo.ResumeLayout(False)
        Me.GrpInfo.PerformLayout()
        Me.GrpAsset.ResumeLayout(False)
        Me.GrpAsset.PerformLayout()
        Me.GrpInternal.ResumeLayout(False)
        Me.GrpInternal.PerformLayout()
        Me.GrpTableTools.ResumeLayout(False)
        Me.GrpTableTools.PerformLayout()
        Me.GrpShapeandLayoutTools.ResumeLayout(False)
        Me.GrpShapeandLayoutTools.PerformLayout()
        Me.GrpTextandDataTools.ResumeLayout(False)
        Me.GrpTextandDataTools.PerformLayout()
        Me.GrpSlideTools.ResumeLayout(False)
        Me.GrpSlideTools.PerformLayout()
        Me.Box5.ResumeLayout(False)
        Me.Box5.PerformLayout()
        Me.Box6.ResumeLayout(False)
        Me.Box6.PerformLayout()
        Me.GrpAITools.ResumeLayout(False)
        Me.GrpAITools.PerformLayout()
        Me.GrpOtherTools.ResumeLayout(False)
        Me.GrpOtherTools.PerformLayout()
        Me.GrpActivation.ResumeLayout(False)
        Me.GrpActivation.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
