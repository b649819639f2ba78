' Stand-in for the host program: the Office core library (Microsoft.Office.Core) as far as the add-in calls it.
' In-memory only; enum members keep Office's documented values.
Namespace Microsoft.Office.Core
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoCTrue = 1
        msoTriStateToggle = -3
        msoTriStateMixed = -2
    End Enum
    ''' <summary>
    ''' Declares only part of Office's MsoShapeType, so a shape type not listed has no member name
    ''' here.
    ''' </summary>
    Public Enum MsoShapeType
        msoShapeTypeMixed = -2
        msoAutoShape = 1
        msoCallout = 2
        msoChart = 3
        msoComment = 4
        msoFreeform = 5
        msoGroup = 6
        msoEmbeddedOLEObject = 7
        msoLine = 9
        msoPicture = 13
        msoPlaceholder = 14
        msoMedia = 16
        msoTextBox = 17
        msoTable = 19
        msoInk = 22
        msoInkComment = 23
        msoSmartArt = 24
    End Enum
    Public Enum MsoAutoShapeType
        msoShapeMixed = -2
        msoShapeRectangle = 1
        msoShapeRoundedRectangle = 5
        msoShapeIsoscelesTriangle = 7
        msoShapeOval = 9
        msoShapeRightArrow = 33
        msoShapeNotPrimitive = 138
    End Enum
    Public Enum MsoTextOrientation
        msoTextOrientationHorizontal = 1
        msoTextOrientationUpward = 2
        msoTextOrientationDownward = 3
    End Enum
    Public Enum MsoAutoSize
        msoAutoSizeMixed = -2
        msoAutoSizeNone = 0
        msoAutoSizeShapeToFitText = 1
        msoAutoSizeTextToFitShape = 2
    End Enum
    Public Enum MsoVerticalAnchor
        msoAnchorTop = 1
        msoAnchorTopBaseline = 2
        msoAnchorMiddle = 3
        msoAnchorBottom = 4
    End Enum
    Public Enum MsoParagraphAlignment
        msoAlignMixed = -2
        msoAlignLeft = 1
        msoAlignCenter = 2
        msoAlignRight = 3
        msoAlignJustify = 4
    End Enum
    Public Enum MsoBulletType
        msoBulletMixed = -2
        msoBulletNone = 0
        msoBulletUnnumbered = 1
        msoBulletNumbered = 2
        msoBulletPicture = 3
    End Enum
    Public Enum MsoConnectorType
        msoConnectorStraight = 1
        msoConnectorElbow = 2
        msoConnectorCurve = 3
    End Enum
    Public Enum MsoThemeColorIndex
        msoThemeColorMixed = -2
        msoNotThemeColor = 0
        msoThemeColorDark1 = 1
        msoThemeColorLight1 = 2
        msoThemeColorDark2 = 3
        msoThemeColorLight2 = 4
        msoThemeColorAccent1 = 5
        msoThemeColorAccent2 = 6
        msoThemeColorAccent3 = 7
        msoThemeColorAccent4 = 8
        msoThemeColorAccent5 = 9
        msoThemeColorAccent6 = 10
        msoThemeColorHyperlink = 11
        msoThemeColorFollowedHyperlink = 12
        msoThemeColorText1 = 13
        msoThemeColorBackground1 = 14
        msoThemeColorText2 = 15
        msoThemeColorBackground2 = 16
    End Enum
    Public Enum MsoThemeColorSchemeIndex
        msoThemeDark1 = 1
        msoThemeLight1 = 2
        msoThemeDark2 = 3
        msoThemeLight2 = 4
        msoThemeAccent1 = 5
        msoThemeAccent2 = 6
        msoThemeAccent3 = 7
        msoThemeAccent4 = 8
        msoThemeAccent5 = 9
        msoThemeAccent6 = 10
        msoThemeHyperlink = 11
        msoThemeFollowedHyperlink = 12
    End Enum
    Public Enum MsoFillType
        msoFillMixed = -2
        msoFillSolid = 1
        msoFillPatterned = 2
        msoFillGradient = 3
        msoFillTextured = 4
        msoFillBackground = 5
        msoFillPicture = 6
    End Enum
    Public Enum MsoGradientStyle
        msoGradientHorizontal = 1
        msoGradientVertical = 2
        msoGradientDiagonalUp = 3
        msoGradientDiagonalDown = 4
        msoGradientFromCorner = 5
        msoGradientFromCenter = 7
    End Enum
    Public Enum MsoLineDashStyle
        msoLineDashStyleMixed = -2
        msoLineSolid = 1
        msoLineSquareDot = 2
        msoLineRoundDot = 3
        msoLineDash = 4
        msoLineDashDot = 5
        msoLineDashDotDot = 6
        msoLineLongDash = 7
        msoLineLongDashDot = 8
    End Enum
    Public Enum MsoZOrderCmd
        msoBringToFront = 0
        msoSendToBack = 1
        msoBringForward = 2
        msoSendBackward = 3
    End Enum
    Public Enum MsoColorType
        msoColorTypeMixed = -2
        msoColorTypeRGB = 1
        msoColorTypeScheme = 2
    End Enum
    Public Enum MsoLanguageID
        msoLanguageIDArabic = 1025
        msoLanguageIDBulgarian = 1026
        msoLanguageIDCzech = 1029
        msoLanguageIDDanish = 1030
        msoLanguageIDGerman = 1031
        msoLanguageIDGreek = 1032
        msoLanguageIDEnglishUS = 1033
        msoLanguageIDSpanish = 1034
        msoLanguageIDFrench = 1036
        msoLanguageIDHebrew = 1037
        msoLanguageIDHungarian = 1038
        msoLanguageIDItalian = 1040
        msoLanguageIDJapanese = 1041
        msoLanguageIDKorean = 1042
        msoLanguageIDDutch = 1043
        msoLanguageIDPolish = 1045
        msoLanguageIDRomanian = 1048
        msoLanguageIDRussian = 1049
        msoLanguageIDSwedish = 1053
        msoLanguageIDThai = 1054
        msoLanguageIDTurkish = 1055
        msoLanguageIDIndonesian = 1057
        msoLanguageIDUkrainian = 1058
        msoLanguageIDVietnamese = 1066
        msoLanguageIDHindi = 1081
        msoLanguageIDFilipino = 1124
        msoLanguageIDEnglishUK = 2057
        msoLanguageIDPortuguese = 2070
    End Enum

    ' Theme colours of a master (ThemeColorScheme.Colors(index).RGB).
    Public Class ThemeColor
        Public Property RGB As Integer
    End Class
    Public Class ThemeColorScheme
        Implements IEnumerable
        ''' <summary>
        ''' Every scheme starts from the same fixed twelve colours, and nothing here reloads them,
        ''' whereas in Office a scheme's colours come from the theme applied to the master.
        ''' </summary>
        Friend ReadOnly Items As ThemeColor() = Enumerable.Range(0, 12).Select(Function(i) New ThemeColor()).ToArray()
        Public Sub New()
            Dim defaults = {0, &HFFFFFF, &H7A3E1F, &HE1E8EE, &HC47244, &H317DED, &HA5A5A5, &H00C0FF, &HC67249, &H47AD70, &HC1630, &H7F4F95}
            For i = 0 To 11 : Items(i).RGB = defaults(i) : Next
        End Sub
        Public Function Colors(index As MsoThemeColorSchemeIndex) As ThemeColor
            Return Items(CInt(index) - 1)
        End Function
        Public ReadOnly Property Count As Integer
            Get
                Return 12
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class
    Public Class OfficeTheme
        ''' <summary>
        ''' Only the colour scheme exists here; Office's OfficeTheme also gives ThemeFontScheme and
        ''' ThemeEffectScheme.
        ''' </summary>
        Public ReadOnly Property ThemeColorScheme As New ThemeColorScheme()
    End Class
End Namespace
