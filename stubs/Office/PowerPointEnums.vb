' Stand-in for the host program (PowerPoint): enums with Office's documented values.
Namespace Microsoft.Office.Interop.PowerPoint
    Public Enum PpSelectionType
        ppSelectionNone = 0
        ppSelectionSlides = 1
        ppSelectionShapes = 2
        ppSelectionText = 3
    End Enum
    Public Enum PpBorderType
        ppBorderTop = 1
        ppBorderLeft = 2
        ppBorderBottom = 3
        ppBorderRight = 4
        ppBorderDiagonalDown = 5
        ppBorderDiagonalUp = 6
    End Enum
    Public Enum PpPlaceholderType
        ppPlaceholderMixed = -2
        ppPlaceholderTitle = 1
        ppPlaceholderBody = 2
        ppPlaceholderCenterTitle = 3
        ppPlaceholderSubtitle = 4
        ppPlaceholderObject = 7
        ppPlaceholderChart = 8
        ppPlaceholderPicture = 18
        ppPlaceholderTable = 12
        ppPlaceholderSlideNumber = 13
        ppPlaceholderHeader = 14
        ppPlaceholderFooter = 15
        ppPlaceholderDate = 16
    End Enum
    Public Enum PpAutoSize
        ppAutoSizeMixed = -2
        ppAutoSizeNone = 0
        ppAutoSizeShapeToFitText = 1
    End Enum
    Public Enum PpBulletType
        ppBulletMixed = -2
        ppBulletNone = 0
        ppBulletUnnumbered = 1
        ppBulletNumbered = 2
        ppBulletPicture = 3
    End Enum
    Public Enum PpParagraphAlignment
        ppAlignmentMixed = -2
        ppAlignLeft = 1
        ppAlignCenter = 2
        ppAlignRight = 3
        ppAlignJustify = 4
        ppAlignDistribute = 5
    End Enum
    Public Enum PpPasteDataType
        ppPasteDefault = 0
        ppPasteBitmap = 1
        ppPastePNG = 6
        ppPasteText = 7
        ppPasteShape = 11
    End Enum
    Public Enum PpSlideLayout
        ppLayoutMixed = -2
        ppLayoutTitle = 1
        ppLayoutText = 2
        ppLayoutTitleOnly = 11
        ppLayoutBlank = 12
        ppLayoutCustom = 32
    End Enum
    Public Enum PpViewType
        ppViewSlide = 1
        ppViewSlideMaster = 2
        ppViewNotesPage = 3
        ppViewOutline = 6
        ppViewSlideSorter = 7
        ppViewNormal = 9
    End Enum
    Public Enum PpSaveAsFileType
        ppSaveAsPresentation = 1
        ppSaveAsDefault = 11
        ppSaveAsPNG = 18
        ppSaveAsOpenXMLPresentation = 24
        ppSaveAsPDF = 32
    End Enum
    ''' <summary>
    ''' This stub names only the none effect, and several other enums here hold just a subset of
    ''' Office's members, so values not listed show as bare numbers.
    ''' </summary>
    Public Enum PpEntryEffect
        ppEffectNone = 0
    End Enum
    Public Enum PpChangeCase
        ppCaseSentence = 1
        ppCaseLower = 2
        ppCaseUpper = 3
        ppCaseTitle = 4
        ppCaseToggle = 5
    End Enum
    Public Enum XlAxisGroup
        xlPrimary = 1
        xlSecondary = 2
    End Enum
    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
        xlSeriesAxis = 3
    End Enum
End Namespace
