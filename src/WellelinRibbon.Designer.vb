Imports System.Deployment.Application
Imports System.Windows
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Microsoft.Win32

Partial Public Class WellelinRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New(Globals.Factory.GetRibbonFactory())

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents CustomClientTab As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents CustomInfo As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents CustomAsset As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Separator7 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents CustomTableTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnCustomHeatMap As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents CustomShapeLayoutTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents CustomTextDataTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnCustomConnector As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents CustomSlideTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnCustomStickers As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Separator8 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Box3 As Microsoft.Office.Tools.Ribbon.RibbonBox
    Friend WithEvents Box4 As Microsoft.Office.Tools.Ribbon.RibbonBox
    Friend WithEvents CustomAITools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents CustomOtherTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Separator9 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents CustomActivation As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents WellelinHome As Microsoft.Office.Tools.Ribbon.RibbonTab
    Friend WithEvents GrpInfo As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents GrpAsset As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Separator10 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents GrpInternal As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents ManuTracker As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Separator11 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Separator12 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Separator13 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents GrpTableTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents MenuHeatmap As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents GrpShapeandLayoutTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents GrpTextandDataTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents MenuConnector As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents GrpSlideTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents MenuStickers As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents Separator14 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents Box5 As Microsoft.Office.Tools.Ribbon.RibbonBox
    Friend WithEvents Box6 As Microsoft.Office.Tools.Ribbon.RibbonBox
    Friend WithEvents GrpAITools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents GrpOtherTools As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents Separator15 As Microsoft.Office.Tools.Ribbon.RibbonSeparator
    Friend WithEvents GrpActivation As Microsoft.Office.Tools.Ribbon.RibbonGroup
    Friend WithEvents BtnCustomInfoLens As Microsoft.Office.Tools.Ribbon.RibbonMenu
    Friend WithEvents BtnInfoLens As Microsoft.Office.Tools.Ribbon.RibbonMenu

    Private _colorPalette As Color_Palette

    Private _layoutTools As Layout_Tools
    Private lastShortcutCommand As String

    Private WithEvents ShortCutTimer As New System.Windows.Forms.Timer
    Private CheckUpdates As Check_Updates = Nothing
    Private sendslide As SendSlides = Nothing
    Private Global_Check_Host As GlobalCheck_Host
    Private Taskpane_GlobalCheck As New Dictionary(Of Microsoft.Office.Interop.PowerPoint.Presentation, Microsoft.Office.Tools.CustomTaskPane)
    Private LanguageSetting As New_Language_Setting = Nothing
    Private Translate As TranslateUI = Nothing
    Private Chatbot As chatbothost
    Private chatbottaskpane As New Dictionary(Of Microsoft.Office.Interop.PowerPoint.Presentation, Microsoft.Office.Tools.CustomTaskPane)
    Private Activate_Form As Activate = Nothing
    Private graphicelements As New_GraphicElements = Nothing
    Private UIinfo As UserInfoUI = Nothing
    Private Cleanup As CleanupTool = Nothing
    Private SimilarShape As SelectShape = Nothing
    Private MultiplyWindow As Multiply = Nothing
    Private Margin As SetMargin = Nothing
    Private Guestimate As ChartGuestimator = Nothing
    Private Table As Table_Align = Nothing
    Private SkeyList As ShortcutManagerWindow = Nothing
    Private Infolens As OCRWindow = Nothing
    Private Infolenstext As OCRWindow_Text = Nothing
    Private Custom_CheckUpdates As CustomClient_CheckUpdates = Nothing

    <Runtime.InteropServices.DllImport("user32.dll")>
    Private Shared Function GetAsyncKeyState(ByVal vKey As Integer) As Short
    End Function
End Class
