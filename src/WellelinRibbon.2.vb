Imports System.Drawing
Imports System.Net.Http
Imports System.Net.Mail
Imports System.Windows
Imports System.Windows.Forms
Imports Amazon.S3
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools.Ribbon

Partial Public Class WellelinRibbon
    Inherits Microsoft.Office.Tools.Ribbon.RibbonBase

    ''' <summary>
    ''' Maps a setting name to a ribbon button. A name that matches no Case is ignored without an
    ''' error.
    ''' </summary>
    Private Sub SetBtnVisibility(btnName As String, visible As Boolean)
        Select Case btnName
            Case "CustomTemplate" : BtnCustomLayoutTools.Visible = visible
            Case "CustomLayoutTools" : BtnCustomTemplate.Visible = visible
            Case "CustomColorPalette" : BtnCustomColorPalette.Visible = visible
            Case "CustomGraphicElements" : BtnCustomGraphicElements.Visible = visible
            Case "CustomDecomposeTable" : BtnCustomDecomposeTable.Visible = visible
            Case "CustomTableAlign" : BtnCustomTableAlign.Visible = visible
            Case "CustomHeatmap" : BtnCustomHeatMap.Visible = visible
            Case "CustomArrangeCircle" : BtnCustomArrangeCircle.Visible = visible
            Case "CustomSelectSimilar" : BtnCustomSelectSimilar.Visible = visible
            Case "CustomMultiplyShapes" : BtnCustomMultiplyShapes.Visible = visible
            Case "CustomAngleFormat" : BtnCustomAngleFormat.Visible = visible
            Case "CustomShapeCount" : BtnCustomShapeCount.Visible = visible
            Case "CustomSetMargin" : BtnCustomSetMargin.Visible = visible
            ' This key has no "Custom" prefix, so callers must pass exactly "Connector".
            Case "Connector" : BtnCustomConnector.Visible = visible
            Case "CustomReplaceText" : BtnCustomReplaceText.Visible = visible
            Case "CustomRemovedText" : BtnCustomRemoveText.Visible = visible
            Case "CustomGuestimate" : BtnCustomGuestimate.Visible = visible
            Case "CustomMergeText" : BtnCustomMergeText.Visible = visible
            Case "CustomSplitText" : BtnCustomSplitText.Visible = visible
            Case "CustomSticker" : BtnCustomStickers.Visible = visible
            Case "CustomColorCodes" : BtnCustomColorCodes.Visible = visible
            Case "CustomSlideSize" : BtnCustomSlideSize.Visible = visible
            Case "CustomFirst" : BtnCustomFirst.Visible = visible
            Case "CustomLast" : BtnCustomLast.Visible = visible
            Case "CustomBack" : BtnCustomBack.Visible = visible
            Case "CustomNext" : BtnCustomNext.Visible = visible
            Case "CustomLanguageSetting" : BtnCustomLanguageSetting.Visible = visible
            Case "CustomTranslation" : BtnCustomTranslation.Visible = visible
            Case "CustomWellelinAI" : BtnCustomWellelinAI.Visible = visible
            Case "CustomSendToWellelin" : BtnCustomSendtoWellelin.Visible = visible
            Case "CustomCheckforUpdates" : BtnCustomCheckUpdates.Visible = visible
            Case "CustomSkeylist" : BtnCustomSkeyList.Visible = visible
            Case "CustomCleanupTools" : BtnCustomCleanupTools.Visible = visible
            Case "CustomGlobalCheck" : BtnCustomGlobalCheck.Visible = visible
            Case "CustomInfoLens" : BtnCustomInfoLens.Visible = visible
            Case "CustomSendBug" : BtnCustomSendBug.Visible = visible
        End Select
    End Sub

    'Send_Bug
    Private Sub BtnSendBug_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSendBug.Click
        Other_Tools.SendBug()
    End Sub

    'Check_updates
    Private Sub BtnCheckUpdates_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnCheckUpdates.Click
        ' Reuses an open window and brings it to the front. A window that was closed or hidden
        ' reports IsVisible as False, so a new instance replaces it.
        If CheckUpdates Is Nothing OrElse Not CheckUpdates.IsVisible Then
            CheckUpdates = New Check_Updates()
            CheckUpdates.Show()
        Else
            CheckUpdates.Activate()
        End If
    End Sub

    'Send_To_Wellelin
    Private Sub BtnSendtoWellelin_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSendtoWellelin.Click
        If sendslide Is Nothing OrElse Not sendslide.IsVisible Then
            sendslide = New SendSlides()
            sendslide.Show()
        Else
            sendslide.Activate()
        End If
    End Sub

    'Global_Check
    Private Sub BtnGlobalCheck_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnGlobalCheck.Click
        ' Panes are tracked per active presentation, so this handler needs a presentation to be
        ' open.
        Dim currentPresentation = Globals.ThisAddIn.Application.ActivePresentation
        ' Keeps one Global Check pane per presentation, keyed by the presentation object. A second
        ' click for the same presentation toggles the existing pane instead of adding another one.
        If Taskpane_GlobalCheck.ContainsKey(currentPresentation) Then
            Dim ctp = Taskpane_GlobalCheck(currentPresentation)
            ctp.Visible = Not ctp.Visible
            ' The width is set back to the scaled value each time the pane is shown, so a width
            ' the user dragged is lost after hiding and showing again.
            If ctp.Visible Then ctp.Width = GetScaledWidth()
        Else
            ' This field is overwritten with each new host, so it only refers to the host made for
            ' the most recent presentation.
            Global_Check_Host = New GlobalCheck_Host()
            Dim GlobalTaskPane = Globals.ThisAddIn.CustomTaskPanes.Add(Global_Check_Host, " ")
            Taskpane_GlobalCheck.Add(currentPresentation, GlobalTaskPane)
            GlobalTaskPane.Width = GetScaledWidth()
            ' Stops the user from moving the pane to another dock position.
            GlobalTaskPane.DockPositionRestrict = MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoChange
            ' The handler is attached before Visible is set to True, so it also receives the first
            ' show.
            AddHandler GlobalTaskPane.VisibleChanged, AddressOf GlobalTaskPane_VisibleChanged
            GlobalTaskPane.Visible = True
        End If
    End Sub

    'Get Dimension size
    Private Function GetScaledWidth() As Integer
        Dim ScaledPercentage As Integer = GetScreenScalingPercentage()
        Dim BaseWidth As Integer = 330
        ' Scales the 330 base width by the DPI percentage. At 150% this gives 495. At 125% the
        ' product is 412.5, and CInt rounds it to 412.
        Dim ScaledWidth = CInt(BaseWidth * (ScaledPercentage / 100.0F))
        Return ScaledWidth
    End Function
    'Layouttools Get Dimension size
    Private Function GetScaledWidthLayoutTools() As Integer
        Dim ScaledPercentage As Integer = GetScreenScalingPercentage()
        Dim BaseWidth As Integer = 280
        ' Same scaling with a 280 base width. For example, 125% gives 350 and 150% gives 420.
        Dim ScaledWidth = CInt(BaseWidth * (ScaledPercentage / 100.0F))
        Return ScaledWidth
    End Function

    ''' <summary>
    ''' DPI of the desktop device context (a null window handle), turned into a percentage where 96
    ''' DPI counts as 100. For example, 120 DPI gives 125 and 144 DPI gives 150.
    ''' </summary>
    Private Function GetScreenScalingPercentage() As Integer
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Dim dpiX As Single = g.DpiX
            ' CInt rounds half to even, so a DPI that lands exactly between two whole percentages
            ' goes to the even one.
            Return CInt(dpiX / 96.0F * 100.0F)
        End Using
    End Function

    ' New_Language_Setting
    Private Sub BtnLanguageSetting_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnLanguageSetting.Click
        If LanguageSetting Is Nothing OrElse Not LanguageSetting.IsVisible Then
            LanguageSetting = New New_Language_Setting()
            LanguageSetting.Show()
        Else
            LanguageSetting.Activate()
        End If
    End Sub

    'Translate
    Private Sub BtnTranslate_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTranslate.Click
        If Translate Is Nothing OrElse Not Translate.IsVisible Then
            Translate = New TranslateUI()
            Translate.Show()
        Else
            Translate.Activate()
        End If
    End Sub

    'Chatbot_Data_Water
    Private Sub BtnWellelinAI_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnWellelinAI.Click
        ' Chatbot panes are tracked per presentation, the same way as the Global Check panes.
        Dim currentPresentation = Globals.ThisAddIn.Application.ActivePresentation
        ' Toggles the existing chatbot pane for this presentation. Unlike Global Check, its width
        ' is not reapplied here.
        If chatbottaskpane.ContainsKey(currentPresentation) Then
            Dim ctp = chatbottaskpane(currentPresentation)
            ctp.Visible = Not ctp.Visible
            Exit Sub
        End If

        ' Overwritten on each new pane, so this field only refers to the most recent chatbot host.
        Chatbot = New chatbothost
        Dim ctp_ As Microsoft.Office.Tools.CustomTaskPane = Globals.ThisAddIn.CustomTaskPanes.Add(Chatbot, " ")
        chatbottaskpane(currentPresentation) = ctp_
        ' A fixed width that is not scaled by DPI, unlike the Global Check pane.
        ctp_.Width = 350
        ctp_.Visible = True
        ' The handler is attached after Visible is set to True, so it does not see the first show,
        ' only later changes.
        AddHandler ctp_.VisibleChanged, AddressOf w_VisibleChanged

    End Sub

    'Activate_form
    Private Sub BtnActivation_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnActivation.Click
        If Activate_Form Is Nothing OrElse Not Activate_Form.IsVisible Then
            Activate_Form = New Activate()
            Activate_Form.Show()
        Else
            Activate_Form.Activate()
        End If
    End Sub

    'WIP
    Private Sub BtnWIP_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnWIP.Click
        Slide_Tools.Sticker("wip")
    End Sub

    'Draft
    Private Sub BtnDraft_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnDraft.Click
        Slide_Tools.Sticker("draft")
    End Sub

    'Under_Review
    Private Sub BtnUnderReview_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnUnderReview.Click
        Slide_Tools.Sticker("underreview")
    End Sub

    'Finalized
    Private Sub BtnFinalized_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnFinalized.Click
        Slide_Tools.Sticker("finalized")
    End Sub

    'Need_Revision
    Private Sub BtnNeedRevision_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnNeedRevision.Click
        Slide_Tools.Sticker("needrevision")
    End Sub
    'Placerholder
    Private Sub BtnPlaceholder_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnPlaceholder.Click
        Slide_Tools.Sticker("placeholder")
    End Sub

    'First slide
    Private Sub BtnFirst_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnFirst.Click
        Slide_Tools.First_Slide()
    End Sub
    'Last slide
    Private Sub BtnLast_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnLast.Click
        Slide_Tools.Last_Slide()
    End Sub
    'Backslide
    Private Sub BtnBack_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnBack.Click
        Slide_Tools.Previous_Slide()
    End Sub
    'Nextslide
    Private Sub BtnNext_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnNext.Click
        Slide_Tools.Next_Slide()
    End Sub

    'Graphic_Elements
    Private Sub BtnGraphicElements_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnGraphicElements.Click
        If graphicelements Is Nothing OrElse Not graphicelements.IsVisible Then
            graphicelements = New New_GraphicElements()
            graphicelements.Show()
        Else
            graphicelements.Activate()
        End If
    End Sub

    'User_Info
    Private Sub BtnInfo_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnInfo.Click
        If UIinfo Is Nothing OrElse Not UIinfo.IsVisible Then
            UIinfo = New UserInfoUI()
            UIinfo.Show()
        Else
            UIinfo.Activate()
        End If
    End Sub

    'CleanupTool Window
    Private Sub BtnCleanupTools_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnCleanupTools.Click
        If Cleanup Is Nothing OrElse Not Cleanup.IsVisible Then
            Cleanup = New CleanupTool()
            Cleanup.Show()
        Else
            Cleanup.Activate()
        End If
    End Sub

    'User_Manual_Link
    Private Sub BtnUserManual_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnUserManual.Click
        Other_Tools.UserManualAsync()
    End Sub

    'Template_Link
    Private Sub BtnTemplate_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTemplate.Click
        Other_Tools.TemplateAsync()
    End Sub

    'Layout_Tools
    Private Sub BtnLayoutTools_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnLayoutTools.Click
        Asset_Group.OpenLayout_Tools()
    End Sub

    'ColorPalette
    Private Sub BtnColorPalette_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnColorPalette.Click
        Asset_Group.OpenColor_Pallete()
    End Sub
    'Arrange_Circular
    Private Sub BtnArrangeCircle_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnArrangeCircle.Click
        Slide_Layout.Circular_Arrange()
    End Sub

    'Select_Similar_Shape
    Private Sub BtnSelectSimilar_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSelectSimilar.Click
        If SimilarShape Is Nothing OrElse Not SimilarShape.IsVisible Then
            SimilarShape = New SelectShape()
            SimilarShape.Show()
        Else
            SimilarShape.Activate()
        End If
    End Sub

    'Multiply_Shapes
    Private Sub BtnMultiplyShapes_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnMultiplyShapes.Click
        If MDS Is Nothing OrElse Not MDS.IsVisible Then
            MDS = New Multiply()
            MDS.Show()
        Else
            MDS.Activate()
        End If
    End Sub

    'Angle_Format
    Private Sub BtnAngleFormat_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnAngleFormat.Click
        Slide_Layout.Anglecontrol()
    End Sub

    'Shape_Count
    Private Sub BtnShapeCount_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnShapeCount.Click
        Slide_Layout.Shape_Count
    End Sub

    'Set_Margin
    Private Sub BtnSetMargin_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSetMargin.Click
        If Margin Is Nothing OrElse Not Margin.IsVisible Then
            Margin = New SetMargin()
            Margin.Show()
        Else
            Margin.Activate()
        End If
    End Sub

    'Top_down
    Private Sub BtnTopDown_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTopDown.Click
        TextAndDataTools.Top_Down
    End Sub

    'Down_Left
    Private Sub BtnDownLeft_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnDownLeft.Click
        TextAndDataTools.Down_Left
    End Sub

    'Replace_Text
    Private Sub BtnReplaceText_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnReplaceText.Click
        TextAndDataTools.ReplaceText
    End Sub

    'Remove_Text
    Private Sub BtnRemovedText_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnRemovedText.Click
        TextAndDataTools.Remove_Text
    End Sub

    'Guestimate
    Private Sub BtnGuestimate_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnGuestimate.Click
        If Guestimate Is Nothing OrElse Not Guestimate.IsVisible Then
            Guestimate = New ChartGuestimator
            ' Stays above all other windows for as long as it is open.
            Guestimate.Topmost = True
            Guestimate.Show()
        Else
            Guestimate.Activate()
        End If
    End Sub

    'Instruction
    Private Sub BtnInstruction_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnInstruction.Click
        TextAndDataTools.InstructionAsync
    End Sub

    'Merge_Text
    Private Sub BtnMergeText_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnMergeText.Click
        TextAndDataTools.Mergetext
    End Sub

    'Split_Text
    Private Sub BtnSplitText_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSplitText.Click
        TextAndDataTools.SplitText
    End Sub

    'Decompose_Table
    Private Sub BtnDecomposetable_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnDecomposetable.Click
        Other_Tools.DecomposedTable
    End Sub

    'Tablet_Align
    Private Sub BtnTableAlign_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTableAlign.Click
        If Table Is Nothing OrElse Not Table.IsVisible Then
            Table = New Table_Align()
            Table.Show()
        Else
            Table.Activate()
        End If
    End Sub

    'ShortcutManagerButton
    Private Sub BtnSKeylist_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSKeylist.Click
        If SkeyList Is Nothing OrElse Not SkeyList.IsVisible Then
            SkeyList = New ShortcutManagerWindow()
            SkeyList.Show()
        Else
            SkeyList.Activate()
        End If
    End Sub

    'Color_Codes
    Private Sub BtnColorCodes_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnColorCodes.Click
        Slide_Tools.Display_RGB_Hex
    End Sub

    'SC_Group
    Private Sub BtnSC_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSC.Click
        InternalModule.SCGroupTracker
    End Sub

    'Octa_Group
    Private Sub BtnOcta_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnOcta.Click
        InternalModule.OctaTracker
    End Sub

    'SGPT_Group
    Private Sub BtnLorvavex_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnLorvavex.Click
        InternalModule.SGPTTracker
    End Sub

    'Nonsub_Group
    Private Sub BtnNonsub_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnNonsub.Click
        InternalModule.NonsubTracker
    End Sub

    'Sticker_Notes
    Private Sub BtnStickerNotes_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnStickerNotes.Click
        ' The text passed here is the prefix given to the sticker.
        InternalModule.Wellelin_Stickers("@Wellelin:")
    End Sub

    'Done_Stickers
    Private Sub BtnDone_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnDone.Click
        InternalModule.Done_Stickers
    End Sub

    'Version_Stickers
    Private Sub BtnVersion_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnVersion.Click
        InternalModule.Version_Stickers
    End Sub

    'Slide_No_Stickers
    Private Sub BtnSlideNumber_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSlideNumber.Click
        InternalModule.Slide_No_Stickers
    End Sub

    'Slide_No_Stickers_Same
    Private Sub BtnSlidenumberall_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSlidenumberall.Click
        InternalModule.Same_Slide_No_Stickers
    End Sub

    'Delete_Stickers
    Private Sub BtnDelete_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnDelete.Click
        InternalModule.Delete_Stickers
    End Sub

    'Delete_Stickers_All
    Private Sub BtnDeleteAll_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnDeleteAll.Click
        InternalModule.DeleteAll_Stickers
    End Sub

    'Simple_Stickers
    Private Sub BtnSimple_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSimple.Click
        InternalModule.AddSticker("simple")
    End Sub

    'Standard_Stickers
    Private Sub BtnStandard_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnStandard.Click
        InternalModule.AddSticker("standard")
    End Sub

    'Complex_Stickers
    Private Sub BtnComplex_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnComplex.Click
        InternalModule.AddSticker("complex")
    End Sub

    'No_Changes_Stickers
    Private Sub BtnNoChanges_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnNoChanges.Click
        InternalModule.AddSticker("nochanges")
    End Sub

    'Articles_Stickers
    Private Sub BtnShowOverall_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnShowOverall.Click
        ' Creates a new window on every click, so several can be open at the same time.
        Dim Overall = New OverAllSlides()
        Overall.Show()
    End Sub

    Private Sub BtnLensTable_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnLensTable.Click
        Try
            ' IsLoaded is False once the window has been closed, and a closed WPF window cannot be
            ' shown again, so a new one is created.
            If Infolens Is Nothing OrElse Not Infolens.IsLoaded Then
                Infolens = New OCRWindow()
                Infolens.Show()
            Else
                ' A minimized window has to be restored, or Activate would leave it on the
                ' taskbar.
                If Infolens.WindowState = WindowState.Minimized Then
                    Infolens.WindowState = WindowState.Normal
                End If
                Infolens.Activate()
                ' Setting Topmost on and then off brings the window above PowerPoint without
                ' keeping it pinned on top.
                Infolens.Topmost = True
                Infolens.Topmost = False
            End If
        Catch ex As Exception
            ' Show errors are reported to the user and not passed on to the ribbon click handler.
            MsgBox("Error showing InfoLens window: " & ex.Message)
        End Try
    End Sub

    Private Sub BtnLensText_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnLensText.Click
        Try
            ' Same reuse rules as the table InfoLens window, applied to the text window.
            If Infolenstext Is Nothing OrElse Not Infolenstext.IsLoaded Then
                Infolenstext = New OCRWindow_Text()
                Infolenstext.Show()
            Else
                If Infolenstext.WindowState = WindowState.Minimized Then
                    Infolenstext.WindowState = WindowState.Normal
                End If
                Infolenstext.Activate()
                ' Brings the window to the front without leaving it always on top.
                Infolenstext.Topmost = True
                Infolenstext.Topmost = False
            End If
        Catch ex As Exception
            MsgBox("Error showing InfoLens window: " & ex.Message)
        End Try
    End Sub

    'Create Heatmap with Table

    Private Sub BtnTableHM_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTableHM.Click
        ' Creates a new generator window on every click, with no reuse.
        Dim hm As New TableHeatMap_Generator()
        hm.Show()
    End Sub

    'Create a Heatmap with map

    Private Sub BtnMapHM_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnMapHM.Click
        ' Creates a new generator window on every click, with no reuse.
        Dim Mhm As New MapHeatMap_Generator()
        Mhm.Show()
    End Sub

    Private Function Key_LeftAlign() As Boolean
        ' GetAsyncKeyState returns a negative value while a key is down. This is True only when X
        ' and Q are both held at the moment of the call.
        Return ((GetAsyncKeyState(Keys.X) < 0) AndAlso (GetAsyncKeyState(Keys.Q) < 0))
    End Function


End Class
