' Wires the ribbon's buttons to the add-in's tools and sets up the ribbon when it loads. Most
' handlers either call a module routine or keep one window per field: they create a new window
' when none exists or the old one is no longer visible, and otherwise bring the old one forward.
' The Global Check and chatbot task panes are kept in dictionaries keyed by presentation, so each
' open presentation gets its own pane, which later clicks toggle. Load decides from the licence
' and client group which tab and groups appear, compares versions, and starts the shortcut timer
' only for a licensed add-in. LoadCustomConfigFromDictionary sets Custom Client button visibility
' through SetBtnVisibility, and each timer tick polls the keyboard against the saved shortcut
' bindings.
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
    ''' Turns a button name from the client configuration into the matching Custom Client tab
    ''' button. The names are the ones in LoadCustomConfigFromDictionary's group lists and the text
    ''' after "cf_" in flag keys, and some differ from the control name ("Connector" sets
    ''' BtnCustomConnector, "CustomRemovedText" sets BtnCustomRemoveText). A name that matches no
    ''' case does nothing, so a misspelt flag is ignored without any error.
    ''' </summary>
    Private Sub SetBtnVisibility(btnName As String, visible As Boolean)
        Select Case btnName
            Case "CustomTemplate" : BtnCustomTemplate.Visible = visible
            Case "CustomLayoutTools" : BtnCustomLayoutTools.Visible = visible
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
    Private Sub BtnSendBug_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSendBug.Click, BtnCustomSendBug.Click
        ' The Home and Custom Client bug buttons run the same routine.
        Other_Tools.SendBug()
    End Sub

    'Check_updates
    Private Sub BtnCheckUpdates_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnCheckUpdates.Click
        ' A closed window reports IsVisible as False, so closing the window and clicking again
        ' builds a fresh instance. A hidden window that was never closed is also replaced rather
        ' than shown again.
        If CheckUpdates Is Nothing OrElse Not CheckUpdates.IsVisible Then
            CheckUpdates = New Check_Updates()
            CheckUpdates.Show()
        Else
            CheckUpdates.Activate()
        End If
    End Sub

    'Custom_Check_updates
    Private Sub BtnCustomCheckUpdates_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnCustomCheckUpdates.Click
        ' The Custom Client tab uses its own field and window type, so its update window is
        ' independent of the Home tab's one.
        If Custom_CheckUpdates Is Nothing OrElse Not Custom_CheckUpdates.IsVisible Then
            Custom_CheckUpdates = New CustomClient_CheckUpdates()
            Custom_CheckUpdates.Show()
        Else
            Custom_CheckUpdates.Activate()
        End If
    End Sub

    'Send_To_Wellelin
    Private Sub BtnSendtoWellelin_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSendtoWellelin.Click, BtnCustomSendtoWellelin.Click
        ' Both tabs' buttons share the sendslide field, so clicking either one reuses the same
        ' open window.
        If sendslide Is Nothing OrElse Not sendslide.IsVisible Then
            sendslide = New SendSlides()
            sendslide.Show()
        Else
            sendslide.Activate()
        End If
    End Sub

    'Global_Check
    Private Sub BtnGlobalCheck_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnGlobalCheck.Click, BtnCustomGlobalCheck.Click
        ' Office shows custom task panes per document window, so panes are tracked per
        ' presentation object. Switching presentations and clicking creates a second pane instead
        ' of toggling the first.
        Dim currentPresentation = Globals.ThisAddIn.Application.ActivePresentation
        ' When this presentation already has a pane, the click only toggles it. The width is
        ' recomputed each time it is shown, so a scaling change between clicks is applied (at 144
        ' DPI: 330 × 1.5 = 495).
        If Taskpane_GlobalCheck.ContainsKey(currentPresentation) Then
            Dim ctp = Taskpane_GlobalCheck(currentPresentation)
            ctp.Visible = Not ctp.Visible
            If ctp.Visible Then ctp.Width = GetScaledWidth()
        Else
            ' The field always refers to the most recently created host. Hosts created for earlier
            ' presentations are still held by their own panes in the dictionary.
            Global_Check_Host = New GlobalCheck_Host()
            ' A one-space title is passed so the pane's header shows no text.
            Dim GlobalTaskPane = Globals.ThisAddIn.CustomTaskPanes.Add(Global_Check_Host, " ")
            Taskpane_GlobalCheck.Add(currentPresentation, GlobalTaskPane)
            GlobalTaskPane.Width = GetScaledWidth()
            ' Fixes the pane at its default dock position so the user cannot move it elsewhere.
            GlobalTaskPane.DockPositionRestrict = MsoCTPDockPositionRestrict.msoCTPDockPositionRestrictNoChange
            AddHandler GlobalTaskPane.VisibleChanged, AddressOf GlobalTaskPane_VisibleChanged
            GlobalTaskPane.Visible = True
        End If
    End Sub

    Private Sub GlobalTaskPane_VisibleChanged(sender As Object, e As EventArgs)
    End Sub

    'Get Dimension size
    Private Function GetScaledWidth() As Integer
        ' Width for the Global Check pane: 330 pixels at 100% scaling, scaled linearly. At 120 DPI
        ' the percentage is 125, giving CInt(330 × 1.25) = 412.5, which rounds to the even value
        ' 412.
        Dim ScaledPercentage As Integer = GetScreenScalingPercentage()
        Dim BaseWidth As Integer = 330
        Return CInt(BaseWidth * (ScaledPercentage / 100.0F))
    End Function
    'Layouttools Get Dimension size
    Private Function GetScaledWidthLayoutTools() As Integer
        ' Same scaling with a 280-pixel base. At 150% this gives 420 and at 100% it gives 280.
        Dim ScaledPercentage As Integer = GetScreenScalingPercentage()
        Dim BaseWidth As Integer = 280
        Return CInt(BaseWidth * (ScaledPercentage / 100.0F))
    End Function

    Private Function GetScreenScalingPercentage() As Integer
        ' Graphics.FromHwnd(IntPtr.Zero) reads the desktop's drawing surface. Using disposes the
        ' Graphics object even though the Return leaves the block early.
        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            Dim dpiX As Single = g.DpiX
            ' 96 DPI is the Windows 100% baseline, so 96 gives 100, 120 gives 125 and 144 gives
            ' 150. Only the horizontal DPI is used.
            Return CInt(dpiX / 96.0F * 100.0F)
        End Using
    End Function

    ' New_Language_Setting
    Private Sub BtnLanguageSetting_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnLanguageSetting.Click, BtnCustomLanguageSetting.Click
        ' Both tabs share one language-setting window through this field.
        If LanguageSetting Is Nothing OrElse Not LanguageSetting.IsVisible Then
            LanguageSetting = New New_Language_Setting()
            LanguageSetting.Show()
        Else
            LanguageSetting.Activate()
        End If
    End Sub

    'Translate
    Private Sub BtnTranslate_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTranslate.Click, BtnCustomTranslation.Click
        ' Same single-window pattern for the translation window, shared by the Home and Custom
        ' Client buttons.
        If Translate Is Nothing OrElse Not Translate.IsVisible Then
            Translate = New TranslateUI()
            Translate.Show()
        Else
            Translate.Activate()
        End If
    End Sub

    'Chatbot_Data_Water
    Private Sub BtnWellelinAI_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnWellelinAI.Click, BtnCustomWellelinAI.Click
        ' The chatbot pane is tracked per presentation like the Global Check pane. Unlike that
        ' pane, its width is a fixed 350 pixels that is not DPI-scaled and is not reset when the
        ' pane is toggled back on.
        Dim currentPresentation = Globals.ThisAddIn.Application.ActivePresentation
        If chatbottaskpane.ContainsKey(currentPresentation) Then
            Dim ctp = chatbottaskpane(currentPresentation)
            ctp.Visible = Not ctp.Visible
            Exit Sub
        End If

        ' Chatbot is overwritten for each new presentation, so it refers only to the host created
        ' last.
        Chatbot = New chatbothost
        Dim chatbotPane As Microsoft.Office.Tools.CustomTaskPane = Globals.ThisAddIn.CustomTaskPanes.Add(Chatbot, " ")
        ' ContainsKey returned False above, so this indexer assignment always adds a new entry
        ' here.
        chatbottaskpane(currentPresentation) = chatbotPane
        chatbotPane.Width = 350
        chatbotPane.Visible = True
        ' The handler is attached after Visible is set to True, so the pane's first appearance
        ' does not reach it.
        AddHandler chatbotPane.VisibleChanged, AddressOf ChatbotTaskPane_VisibleChanged

    End Sub

    Private Sub ChatbotTaskPane_VisibleChanged(sender As Object, e As EventArgs)
    End Sub

    'Activate_form
    Private Sub BtnActivation_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnActivation.Click, BtnCustomActivation.Click
        ' Home and Custom Client activation buttons share this one form field.
        If Activate_Form Is Nothing OrElse Not Activate_Form.IsVisible Then
            Activate_Form = New Activate()
            Activate_Form.Show()
        Else
            Activate_Form.Activate()
        End If
    End Sub

    'WIP
    Private Sub BtnWIP_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnWIP.Click, BtnCustomWIP.Click
        ' Each status button passes a fixed lowercase keyword to Slide_Tools.Sticker, which picks
        ' the sticker from it. The keywords in these handlers must be spelt exactly as Sticker
        ' expects.
        Slide_Tools.Sticker("wip")
    End Sub

    'Draft
    Private Sub BtnDraft_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnDraft.Click, BtnCustomDraft.Click
        Slide_Tools.Sticker("draft")
    End Sub

    'Under_Review
    Private Sub BtnUnderReview_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnUnderReview.Click, BtnCustomUnderReview.Click
        Slide_Tools.Sticker("underreview")
    End Sub

    'Finalized
    Private Sub BtnFinalized_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnFinalized.Click, BtnCustomFinalized.Click
        Slide_Tools.Sticker("finalized")
    End Sub

    'Need_Revision
    Private Sub BtnNeedRevision_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnNeedRevision.Click, BtnCustomNeedRevision.Click
        Slide_Tools.Sticker("needrevision")
    End Sub
    'Placerholder
    Private Sub BtnPlaceholder_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnPlaceholder.Click, BtnCustomPlaceholder.Click
        Slide_Tools.Sticker("placeholder")
    End Sub

    'First slide
    Private Sub BtnFirst_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnFirst.Click, BtnCustomFirst.Click
        ' The four navigation buttons only forward to Slide_Tools; the slide movement itself
        ' happens there.
        Slide_Tools.First_Slide()
    End Sub
    'Last slide
    Private Sub BtnLast_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnLast.Click, BtnCustomLast.Click
        Slide_Tools.Last_Slide()
    End Sub
    'Backslide
    Private Sub BtnBack_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnBack.Click, BtnCustomBack.Click
        Slide_Tools.Previous_Slide()
    End Sub
    'Nextslide
    Private Sub BtnNext_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnNext.Click, BtnCustomNext.Click
        Slide_Tools.Next_Slide()
    End Sub

    'Graphic_Elements
    Private Sub BtnGraphicElements_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnGraphicElements.Click, BtnCustomGraphicElements.Click
        ' One graphic-elements window at a time, shared by both tabs.
        If graphicelements Is Nothing OrElse Not graphicelements.IsVisible Then
            graphicelements = New New_GraphicElements()
            graphicelements.Show()
        Else
            graphicelements.Activate()
        End If
    End Sub

    'User_Info
    Private Sub BtnInfo_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnInfo.Click, CustomInfoClient.Click
        ' CustomInfoClient is the Custom Client tab button whose image
        ' LoadCustomConfigFromDictionary may replace. It opens the same user-info window.
        If UIinfo Is Nothing OrElse Not UIinfo.IsVisible Then
            UIinfo = New UserInfoUI()
            UIinfo.Show()
        Else
            UIinfo.Activate()
        End If
    End Sub

    'CleanupTool Window
    Private Sub BtnCleanupTools_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnCleanupTools.Click, BtnCustomCleanupTools.Click
        ' One cleanup window at a time, shared by both tabs.
        If Cleanup Is Nothing OrElse Not Cleanup.IsVisible Then
            Cleanup = New CleanupTool()
            Cleanup.Show()
        Else
            Cleanup.Activate()
        End If
    End Sub

    'User_Manual_Link
    Private Sub BtnUserManual_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnUserManual.Click, BtnCustomUserManual.Click
        ' Called without Await, so the click handler returns without waiting for it to finish.
        Other_Tools.UserManualAsync()
    End Sub

    'Template_Link
    Private Sub BtnTemplate_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTemplate.Click, BtnCustomTemplate.Click
        ' Also called without Await, like the user manual link.
        Other_Tools.TemplateAsync()
    End Sub

    'Layout_Tools
    Private Sub BtnLayoutTools_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnLayoutTools.Click, BtnCustomLayoutTools.Click
        ' Asset_Group opens the window itself; this handler holds no reference to it.
        Asset_Group.OpenLayout_Tools()
    End Sub

    'ColorPalette
    Private Sub BtnColorPalette_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnColorPalette.Click, BtnCustomColorPalette.Click
        ' Opens the colour palette through Asset_Group, which, as with layout tools, keeps any
        ' reference to the window.
        Asset_Group.OpenColor_Palette()
    End Sub
    'Arrange_Circular
    Private Sub BtnArrangeCircle_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnArrangeCircle.Click, BtnCustomArrangeCircle.Click
        ' Runs at once on the current selection through Slide_Layout; no window is involved.
        Slide_Layout.Circular_Arrange()
    End Sub

    'Select_Similar_Shape
    Private Sub BtnSelectSimilar_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSelectSimilar.Click, BtnCustomSelectSimilar.Click
        ' One similar-shape selection window at a time, shared by both tabs.
        If SimilarShape Is Nothing OrElse Not SimilarShape.IsVisible Then
            SimilarShape = New SelectShape()
            SimilarShape.Show()
        Else
            SimilarShape.Activate()
        End If
    End Sub

    'Multiply_Shapes
    Private Sub BtnMultiplyShapes_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnMultiplyShapes.Click, BtnCustomMultiplyShapes.Click
        ' One multiply window at a time, shared by both tabs.
        If MultiplyWindow Is Nothing OrElse Not MultiplyWindow.IsVisible Then
            MultiplyWindow = New Multiply()
            MultiplyWindow.Show()
        Else
            MultiplyWindow.Activate()
        End If
    End Sub

    'Angle_Format
    Private Sub BtnAngleFormat_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnAngleFormat.Click, BtnCustomAngleFormat.Click
        ' Forwards directly to Slide_Layout.
        Slide_Layout.Anglecontrol()
    End Sub

    'Shape_Count
    Private Sub BtnShapeCount_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnShapeCount.Click, BtnCustomShapeCount.Click
        ' Forwards directly to Slide_Layout.
        Slide_Layout.Shape_Count
    End Sub

    'Set_Margin
    Private Sub BtnSetMargin_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSetMargin.Click, BtnCustomSetMargin.Click
        ' The shortcut table also reaches this handler for Set_Margin, passing Nothing for both
        ' arguments. That works because neither argument is read here.
        If Margin Is Nothing OrElse Not Margin.IsVisible Then
            Margin = New SetMargin()
            Margin.Show()
        Else
            Margin.Activate()
        End If
    End Sub

    'Top_down
    Private Sub BtnTopDown_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTopDown.Click, BtnCustomTopDown.Click
        ' Top_Down and Down_Left forward directly to TextAndDataTools.
        TextAndDataTools.Top_Down
    End Sub

    'Down_Left
    Private Sub BtnDownLeft_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnDownLeft.Click, BtnCustomDownLeft.Click
        TextAndDataTools.Down_Left
    End Sub

    'Replace_Text
    Private Sub BtnReplaceText_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnReplaceText.Click, BtnCustomReplaceText.Click
        ' Runs immediately through TextAndDataTools, like the other text tools here.
        TextAndDataTools.ReplaceText
    End Sub

    'Remove_Text
    Private Sub BtnRemovedText_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnRemovedText.Click, BtnCustomRemoveText.Click
        TextAndDataTools.Remove_Text
    End Sub

    'Guestimate
    Private Sub BtnGuestimate_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnGuestimate.Click, BtnCustomGuestimate.Click
        ' Topmost is set only when the window is created, which keeps the estimator above the
        ' presentation window while it is open.
        If Guestimate Is Nothing OrElse Not Guestimate.IsVisible Then
            Guestimate = New ChartGuestimator
            Guestimate.Topmost = True
            Guestimate.Show()
        Else
            Guestimate.Activate()
        End If
    End Sub

    'Instruction
    Private Sub BtnInstruction_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnInstruction.Click, BtnCustomInstruction.Click
        ' Forwards directly to TextAndDataTools.
        TextAndDataTools.InstructionAsync
    End Sub

    'Merge_Text
    Private Sub BtnMergeText_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnMergeText.Click, BtnCustomMergeText.Click
        ' The Merge_Text shortcut calls the same routine directly rather than going through this
        ' handler.
        TextAndDataTools.Mergetext
    End Sub

    'Split_Text
    Private Sub BtnSplitText_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSplitText.Click, BtnCustomSplitText.Click
        ' The Split_Text shortcut calls the same routine directly rather than going through this
        ' handler.
        TextAndDataTools.SplitText
    End Sub

    'Decompose_Table
    Private Sub BtnDecomposetable_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnDecomposetable.Click, BtnCustomDecomposeTable.Click
        ' Forwards directly to Other_Tools.
        Other_Tools.DecomposedTable
    End Sub

    'Tablet_Align
    Private Sub BtnTableAlign_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTableAlign.Click, BtnCustomTableAlign.Click
        ' One table-align window at a time, shared by both tabs.
        If Table Is Nothing OrElse Not Table.IsVisible Then
            Table = New Table_Align()
            Table.Show()
        Else
            Table.Activate()
        End If
    End Sub

    'ShortcutManagerButton
    Private Sub BtnSKeylist_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSKeylist.Click, BtnCustomSkeyList.Click
        ' One shortcut manager window at a time. Edits saved from it are picked up by
        ' ShortCutTimer_Tick on its next tick.
        If SkeyList Is Nothing OrElse Not SkeyList.IsVisible Then
            SkeyList = New ShortcutManagerWindow()
            SkeyList.Show()
        Else
            SkeyList.Activate()
        End If
    End Sub

    'Color_Codes
    Private Sub BtnColorCodes_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnColorCodes.Click, BtnCustomColorCodes.Click
        ' Forwards directly to Slide_Tools.
        Slide_Tools.Display_RGB_Hex
    End Sub

    'SC_Group
    Private Sub BtnSC_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnSC.Click
        ' The tracker buttons have no Custom Client counterparts; each one forwards to its own
        ' InternalModule routine.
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
        ' The text passed here is the prefix that InternalModule.Wellelin_Stickers receives.
        InternalModule.Wellelin_Stickers("@Wellelin:")
    End Sub

    'Done_Stickers
    Private Sub BtnDone_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnDone.Click
        ' Like the other sticker handlers below, this only forwards to InternalModule.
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
        ' The simple, standard, complex and nochanges buttons share AddSticker and differ only in
        ' the keyword they pass.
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
        ' A new window is created on every click with no stored reference, so repeated clicks open
        ' several windows.
        Dim Overall = New OverAllSlides()
        Overall.Show()
    End Sub

    ''' <summary>
    ''' IsLoaded is used instead of IsVisible, so a minimized window is still reused; it is restored
    ''' to Normal before Activate. Setting Topmost to True and then back to False lifts the window
    ''' in front of others without keeping it pinned there. Any failure is shown to the user instead
    ''' of escaping the ribbon event.
    ''' </summary>
    Private Sub BtnLensTable_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnLensTable.Click, BtnCustomLensTable.Click
        Try
            If Infolens Is Nothing OrElse Not Infolens.IsLoaded Then
                Infolens = New OCRWindow()
                Infolens.Show()
            Else
                If Infolens.WindowState = WindowState.Minimized Then
                    Infolens.WindowState = WindowState.Normal
                End If
                Infolens.Activate()
                Infolens.Topmost = True
                Infolens.Topmost = False
            End If
        Catch ex As Exception
            MsgBox("Error showing InfoLens window: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same show-or-restore logic as the table lens, kept in its own field so both lens windows can
    ''' be open together.
    ''' </summary>
    Private Sub BtnLensText_Click(sender As Object, e As RibbonControlEventArgs) Handles BtnLensText.Click, BtnCustomLensText.Click
        Try
            If Infolenstext Is Nothing OrElse Not Infolenstext.IsLoaded Then
                Infolenstext = New OCRWindow_Text()
                Infolenstext.Show()
            Else
                If Infolenstext.WindowState = WindowState.Minimized Then
                    Infolenstext.WindowState = WindowState.Normal
                End If
                Infolenstext.Activate()
                Infolenstext.Topmost = True
                Infolenstext.Topmost = False
            End If
        Catch ex As Exception
            MsgBox("Error showing InfoLens window: " & ex.Message)
        End Try
    End Sub

    'Create Heatmap with Table

    Private Sub BtnTableHM_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnTableHM.Click, BtnCustomTableHeatmap.Click
        ' A new generator window is created on every click; no single-instance check is made.
        Dim hm As New TableHeatMap_Generator()
        hm.Show()
    End Sub

    'Create a Heatmap with map

    Private Sub BtnMapHM_Click(sender As Object, e As Microsoft.Office.Tools.Ribbon.RibbonControlEventArgs) Handles BtnMapHM.Click, BtnCustomMapHeatmap.Click
        ' A new map heatmap window is created on every click, as with the table heatmap.
        Dim Mhm As New MapHeatMap_Generator()
        Mhm.Show()
    End Sub

    'Ribbon_Load
    Private Sub WellelinRibbon_Load(sender As Object, e As RibbonUIEventArgs) Handles MyBase.Load
        ' Starts as False, so any failure while reading or checking the key leaves the ribbon in
        ' its unlicensed state.
        Dim licensed As Boolean = False
        Try
            Dim key As String = ReadLK(GlobalData.defaultFolder & GlobalData.LicenseKey)
            ' The key must pass CheckLK, and an expiry date that parses must not be before today.
            ' A key expiring today still counts, one that expired yesterday does not, and an
            ' expiry string that does not parse leaves validity to CheckLK alone.
            Dim expiry As Date
            ' A key past its expiry date does not count as valid.
            licensed = CheckLK(key) AndAlso Not (Date.TryParse(GetExpiryDate(key), expiry) AndAlso expiry < Date.Today)
        Catch ex As Exception
            MsgBox("The licence could not be checked: " & ex.Message)
        End Try
        ' The client group is copied into GlobalGroupClient, and the visibility rules below are
        ' applied to it.
        GlobalGroupClient = groupClient

        ' Not licensed: only the Activation group of the Home tab. CustomClient: only the Custom Client tab.
        CustomClientTab.Visible = licensed AndAlso groupClient = "CustomClient"
        ' Exactly one of the two tabs is shown. Home is shown whenever the Custom Client tab is
        ' not, including for every unlicensed user.
        WellelinHome.Visible = Not CustomClientTab.Visible
        ' The loop gives every Home group the same blanket value first. The next two lines then
        ' set GrpInternal and GrpActivation by their own rules, so they must stay after the loop.
        For Each grp In WellelinHome.Groups
            grp.Visible = licensed
        Next
        ' The internal group appears only for a licensed user in the "Wellelin" or "Admin" group.
        GrpInternal.Visible = licensed AndAlso (groupClient = "Wellelin" OrElse groupClient = "Admin")
        ' Activation stays visible for unlicensed users, and also for licensed users in the "Free"
        ' group.
        GrpActivation.Visible = Not licensed OrElse groupClient = "Free"

        ' The update check has its own Try, so a failure here does not undo the visibility already
        ' set. Any string difference counts as an update: "2.1" against "2.0" shows the notice,
        ' and so does "1.9" against "2.0". An empty latest value never shows it.
        Try
            Dim latest, current As String
            If groupClient = "CustomClient" Then
                latest = CustomClient_AddChecker.GetVersionFromCustomClient()
                current = CustomClient_AddChecker.GetCustomClientVersionFromConfig()
            Else
                latest = AddInChecker.CheckForUpdates()
                current = VersionNow
            End If
            If latest <> "" AndAlso latest <> current Then
                Dim notice As New UpdateNotification()
                notice.Show()
            End If
        Catch ex As Exception
            MsgBox("Could not check for updates: " & ex.Message)
        End Try

        ' The shortcuts are tools too: they run only behind the licence.
        If licensed Then
            ' Polls the keyboard every 100 ms, about ten times a second. Unlicensed sessions never
            ' start the timer, so no shortcut runs for them.
            ShortCutTimer.Interval = 100
            ShortCutTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Sets up the Custom Client tab from the client's WV_Config row (or its licence cache). A custom_*
    ''' value names the buttons of its group that are shown, comma-separated ("1": all of them; empty
    ''' or "0": the group is hidden); a cf_ flag ("1"/"0") shows or hides the one button it names.
    ''' </summary>
    Friend Sub LoadCustomConfigFromDictionary(config As Dictionary(Of String, String))
        ' Each entry pairs a configuration key with its ribbon group and the button names that
        ' SetBtnVisibility understands. Info and Activation have no button list, so their value
        ' only shows or hides the whole group.
        Dim groups As New Dictionary(Of String, (Group As RibbonGroup, Buttons As String)) From {
            {"custom_Info", (CustomInfo, "")},
            {"custom_Asset", (CustomAsset, "CustomTemplate,CustomLayoutTools,CustomColorPalette,CustomGraphicElements")},
            {"custom_Tabletools", (CustomTableTools, "CustomDecomposeTable,CustomTableAlign,CustomHeatmap")},
            {"custom_ShapeLayoutTools", (CustomShapeLayoutTools, "CustomArrangeCircle,CustomSelectSimilar,CustomMultiplyShapes,CustomAngleFormat,CustomShapeCount,CustomSetMargin")},
            {"custom_TextDataTools", (CustomTextDataTools, "Connector,CustomReplaceText,CustomRemovedText,CustomGuestimate,CustomMergeText,CustomSplitText")},
            {"custom_SlideTools", (CustomSlideTools, "CustomSticker,CustomColorCodes,CustomFirst,CustomLast,CustomBack,CustomNext")},
            {"custom_AITools", (CustomAITools, "CustomLanguageSetting,CustomTranslation,CustomWellelinAI")},
            {"custom_OtherTools", (CustomOtherTools, "CustomSendToWellelin,CustomSendBug,CustomCheckforUpdates,CustomSkeylist,CustomCleanupTools,CustomGlobalCheck,CustomInfoLens")},
            {"custom_Activation", (CustomActivation, "")}
        }
        For Each g In groups
            ' The indexer requires each of the nine custom_* keys to be present in config; a
            ' missing key throws.
            Dim value As String = config(g.Key).Trim()
            ' Each listed name is trimmed, so "CustomFirst, CustomLast" matches both buttons.
            Dim shown = value.Split(","c).Select(Function(n) n.Trim())
            ' The group is hidden only for an empty value or "0". Any other text, even a list
            ' naming no real button, shows it.
            g.Value.Group.Visible = value <> "" AndAlso value <> "0"
            For Each btn In g.Value.Buttons.Split(","c)
                ' "1" shows every button in the group; otherwise a button is shown only if it is
                ' listed. For example, custom_SlideTools = "CustomSticker,CustomFirst" shows those
                ' two and hides ColorCodes, Last, Back and Next. "0" hides them all, because it
                ' matches no name.
                SetBtnVisibility(btn, value = "1" OrElse shown.Contains(btn))
            Next
        Next
        ' Flags are applied after the group pass, so they override it. For example,
        ' cf_CustomSendBug = "0" hides SendBug even when custom_OtherTools is "1". Any flag value
        ' other than "1" hides its button.
        For Each flag In config.Where(Function(p) p.Key.StartsWith("cf_"))
            SetBtnVisibility(flag.Key.Substring(3), flag.Value = "1")
        Next
        ' Set after the flags, so no configuration value can show the slide-size button.
        BtnCustomSlideSize.Visible = False

        ' Tab_Name must be present. An empty value keeps the tab's existing label.
        If config("Tab_Name") <> "" Then CustomClientTab.Label = config("Tab_Name")
        ' The image is loaded only when the path points to an existing file; otherwise the button
        ' keeps its current image.
        If System.IO.File.Exists(config("InfoImage")) Then CustomInfoClient.Image = Image.FromFile(config("InfoImage"))
        GlobalData.CustomClientVersion = config("CustomClientVersion")
        ' Licence caches written before the client name was kept have none.
        If config.ContainsKey("Client Name") Then GlobalData.clientName = config("Client Name")
    End Sub

    ' Shortcut Manager commands and the module Sub each one runs.
    Private ReadOnly ShortcutCommands As New Dictionary(Of String, Action) From {
        {"Arrange_Left", AddressOf Arrange.Arrange_Left}, {"Arrange_Right", AddressOf Arrange.Arrange_Right},
        {"Arrange_Top", AddressOf Arrange.Arrange_Top}, {"Arrange_Bottom", AddressOf Arrange.Arrange_Bottom},
        {"Arrange_Center", AddressOf Arrange.Arrange_Center}, {"Arrange_Middle", AddressOf Arrange.Arrange_Middle},
        {"Distribute_Vertical", AddressOf Arrange.Distribute_Vertical}, {"Distribute_Horizontal", AddressOf Arrange.Distribute_Horizontal},
        {"Same_Width", AddressOf Resize.Same_Width}, {"Same_Height", AddressOf Resize.Same_Height}, {"Same_Size", AddressOf Resize.Same_Size},
        {"Swap_Position", AddressOf Arrange.Swap_Position}, {"Set_Margin", Sub() BtnSetMargin_Click(Nothing, Nothing)},
        {"Merge_Text", AddressOf TextAndDataTools.Mergetext}, {"Split_Text", AddressOf TextAndDataTools.SplitText}
    }
    ''' <summary>
    ''' Starts empty, so until a shortcuts file is read only the built-in X+Q combination is active.
    ''' </summary>
    Private Shortcuts As New List(Of ShortcutDefinition)
    ''' <summary>
    ''' Starts at Date's default value, so the first tick that finds the file always loads it.
    ''' </summary>
    Private ShortcutsWritten As Date

    'Shortcut keys
    Private Sub ShortCutTimer_Tick(sender As Object, e As EventArgs) Handles ShortCutTimer.Tick
        ' The bindings the Shortcut Manager saves, read again whenever it has written them.
        Dim file As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WellelinPlus", "shortcuts.json")
        ' The file is read again only when its last-write time differs from the one remembered, so
        ' an unchanged file is not reread every 100 ms.
        If System.IO.File.Exists(file) AndAlso System.IO.File.GetLastWriteTime(file) <> ShortcutsWritten Then
            ShortcutsWritten = System.IO.File.GetLastWriteTime(file)
            Shortcuts = System.Text.Json.JsonSerializer.Deserialize(Of List(Of ShortcutDefinition))(System.IO.File.ReadAllText(file))
        End If

        ' The built-in X+Q combination sets Arrange_Left first. Saved bindings checked afterwards
        ' replace it when they match, and when several bindings match, the last one in the list
        ' wins.
        Dim command As String = If(Key_LeftAlign(), "Arrange_Left", Nothing)
        For Each s In Shortcuts
            ' The modifiers must match exactly in both directions: a binding of Ctrl+A without
            ' Shift does not fire while Ctrl+Shift+A is held. "ControlKey", "ShiftKey" and "Menu"
            ' are the Keys names for Ctrl, Shift and Alt.
            If KeyDown(s.Key) AndAlso s.Ctrl = KeyDown("ControlKey") AndAlso s.Shift = KeyDown("ShiftKey") AndAlso s.Alt = KeyDown("Menu") Then command = s.Command
        Next
        ' A command runs once while its keys are held.
        If command <> lastShortcutCommand Then
            ' The last command is stored, so holding the keys leaves command unchanged and nothing
            ' repeats. Releasing them makes command Nothing, which re-arms the shortcut. Moving
            ' straight from one combination to another runs the new command at once.
            lastShortcutCommand = command
            ' A saved Command must be one of the ShortcutCommands keys; an unknown name makes the
            ' dictionary lookup throw.
            If command IsNot Nothing Then ShortcutCommands(command)()
        End If
    End Sub

    Private Function KeyDown(key As String) As Boolean
        ' s.Key must be a Keys member name for Enum.Parse to succeed. GetAsyncKeyState sets the
        ' high bit of its result while the key is down, which makes the value negative.
        Return GetAsyncKeyState([Enum].Parse(GetType(Keys), key)) < 0
    End Function

    Private Function Key_LeftAlign() As Boolean
        ' True only while X and Q are both held at the moment of the tick.
        Return ((GetAsyncKeyState(Keys.X) < 0) AndAlso (GetAsyncKeyState(Keys.Q) < 0))
    End Function


End Class
