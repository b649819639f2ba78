' Cleans up the active PowerPoint presentation according to which check boxes the user has ticked
' in this WPF control. The check and uncheck handlers record each box's state under its caption
' text. The Apply click walks those recorded states, calls one cleanup routine for each ticked
' caption, and then closes the hosting window. Each routine fetches the add-in's application and
' active presentation itself, changes slides, layouts or masters in place through PowerPoint
' interop, and reports the result in a message box. Every routine catches its own exceptions, so a
' failure shows an error box and the remaining ticked routines still run.
Imports System.Windows.Controls
Imports System.Windows
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports System.Text.RegularExpressions

Public Class CleanupEntirePresentation
    ''' <summary>
    ''' Maps a check box caption to its latest checked state. A caption gets an entry only after its
    ''' box has been toggled at least once. A box that is checked and then unchecked stays in the
    ''' map as False, so Apply skips it.
    ''' </summary>
    Private checkBoxStates As New Dictionary(Of String, Boolean)()

    Private Sub CheckBox_Checked(sender As Object, e As RoutedEventArgs)
        Dim senderBox = TryCast(sender, CheckBox)
        If senderBox IsNot Nothing Then
            ' The caption text is the key. It must match a Case label in Okay_Click exactly, or
            ' the box is recorded but never acted on.
            checkBoxStates(senderBox.Content.ToString()) = True
        End If
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As RoutedEventArgs)
        Dim senderBox = TryCast(sender, CheckBox)
        If senderBox IsNot Nothing Then
            ' The entry is set to False rather than removed, so the key stays in the map for later
            ' clicks.
            checkBoxStates(senderBox.Content.ToString()) = False
        End If
    End Sub

    Private Sub Okay_Click(sender As Object, e As RoutedEventArgs) Handles Apply.Click

        ' The routines run in whatever order the dictionary enumerates its keys, not in a fixed
        ' sequence. For example, with "Comments" and "Ink" both True, both removals run, each with
        ' its own message box.
        For Each key As String In checkBoxStates.Keys
            If checkBoxStates.ContainsKey(key) AndAlso checkBoxStates(key) = True Then
                ' A caption with no matching Case falls through and does nothing.
                Select Case key
                    Case "Animations"
                        RemoveAnimation()
                    Case "Hidden Slides"
                        RemoveHiddenSlides()
                    Case "Transitions"
                        RemoveTransitions()
                    Case "Speaker Notes"
                        RemovePresentationNotes()
                    Case "Comments"
                        RemoveComments()
                    Case "Alt Text"
                        RemoveAltText()
                    Case "Ink"
                        RemoveInk()
                    Case "Unused Layouts"
                        DeleteUnusedLayout()
                    Case "Unused Slide Masters"
                        DeleteDuplicatedMasters()
                    Case "Make Invisible objects visible"
                        InvisibleToVisible()
                    Case "Numbers"
                        EnsureSlideNumbers()

                End Select
            End If
        Next key

        ' The window closes only after every selected routine has finished and shown its message
        ' box. If the control is not hosted in a window, nothing is closed.
        Dim parentWindow As Window = Window.GetWindow(Me)
        If parentWindow IsNot Nothing Then parentWindow.Close()

    End Sub

    Public Sub RemoveAnimation()
        Dim app As Microsoft.Office.Interop.PowerPoint.Application = Nothing
        Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing

        Try
            app = Globals.ThisAddIn.Application
            pres = app.ActivePresentation

            If pres IsNot Nothing Then
                For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                    ' Remove fade-in effects from all shapes on the slide
                    For Each currentShape As Microsoft.Office.Interop.PowerPoint.Shape In currentSlide.Shapes
                        ' Switches off the shape's older per-shape animation flag. The timeline
                        ' effects are cleared separately below.
                        If currentShape.AnimationSettings IsNot Nothing Then
                            currentShape.AnimationSettings.Animate = MsoTriState.msoFalse
                        End If
                    Next currentShape

                    ' The count is read once, and the first effect is deleted that many times,
                    ' because each deletion shifts the remaining effects down. With 3 effects,
                    ' Item(1) is removed three times, leaving 0.
                    Dim i As Integer = currentSlide.TimeLine.MainSequence.Count
                    Do While i > 0
                        currentSlide.TimeLine.MainSequence.Item(1).Delete()
                        i -= 1
                    Loop
                Next currentSlide

                ' This message appears only after every slide has been processed. An exception on
                ' any slide skips it and shows the error box instead.
                MsgBox("All animations have been removed from the current presentation.", MsgBoxStyle.Information)
            Else
                MsgBox("No active presentation found.", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Sub RemoveHiddenSlides()
        Dim app As Microsoft.Office.Interop.PowerPoint.Application = Nothing
        Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing

        Try
            app = Globals.ThisAddIn.Application
            pres = app.ActivePresentation

            If pres IsNot Nothing Then
                For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                    ' Slides are not deleted here. Every slide, hidden or not, has its hidden flag
                    ' cleared, so all slides show in the slide show.
                    currentSlide.SlideShowTransition.Hidden = MsoTriState.msoFalse
                Next currentSlide

                MsgBox("All slides have been unhidden.", MsgBoxStyle.Information)
            Else
                MsgBox("No active presentation found.", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Sub RemoveTransitions()
        Dim app As Microsoft.Office.Interop.PowerPoint.Application = Nothing
        Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing

        Try
            app = Globals.ThisAddIn.Application
            pres = app.ActivePresentation

            If pres IsNot Nothing Then
                For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                    With currentSlide.SlideShowTransition
                        ' The entry effect is set to none and timed advance is turned off while
                        ' advance on click is turned on. Each slide then moves on only by click,
                        ' with no visual effect.
                        .EntryEffect = PpEntryEffect.ppEffectNone
                        .AdvanceOnTime = MsoTriState.msoFalse
                        .AdvanceOnClick = MsoTriState.msoTrue
                    End With
                Next currentSlide

                MsgBox("All slide transitions have been removed.", MsgBoxStyle.Information)
            Else
                MsgBox("No active presentation found.", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Sub RemovePresentationNotes()
        Dim app As Microsoft.Office.Interop.PowerPoint.Application = Nothing
        Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing

        Try
            app = Globals.ThisAddIn.Application
            pres = app.ActivePresentation

            If pres IsNot Nothing Then
                For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                    Try
                        ' Empties the text of the notes page's second placeholder. Only that
                        ' placeholder's text is cleared; the notes page itself stays.
                        currentSlide.NotesPage.Shapes.Placeholders(2).TextFrame.TextRange.Text = ""
                    Catch ex As Exception
                        ' Ignore slides without notes
                    End Try
                Next currentSlide

                MsgBox("All presentation notes have been removed.", MsgBoxStyle.Information)
            Else
                MsgBox("No active presentation found.", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            ' Reached only for failures outside the per-slide Try, such as failing to get the
            ' presentation.
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Sub RemoveComments()
        Dim app As Microsoft.Office.Interop.PowerPoint.Application = Nothing
        Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing

        Try
            app = Globals.ThisAddIn.Application
            pres = app.ActivePresentation

            If pres IsNot Nothing Then
                For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                    ' Always deletes the first comment until the count reaches zero, because the
                    ' collection shrinks with each deletion.
                    While currentSlide.Comments.Count > 0
                        currentSlide.Comments(1).Delete()
                    End While
                Next currentSlide

                MsgBox("All comments have been removed from the presentation.", MsgBoxStyle.Information)
            Else
                MsgBox("No active presentation found.", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Sub RemoveAltText()
        Dim app As Microsoft.Office.Interop.PowerPoint.Application = Nothing
        Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing

        Try
            app = Globals.ThisAddIn.Application
            pres = app.ActivePresentation

            If pres IsNot Nothing Then
                For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                    For Each currentShape As Microsoft.Office.Interop.PowerPoint.Shape In currentSlide.Shapes
                        ' Only shapes directly in the slide's Shapes collection are visited, so
                        ' shapes nested inside groups keep their text. Both the alternative text
                        ' and the title are set to empty.
                        currentShape.AlternativeText = ""
                        currentShape.Title = "" ' Title is used for alt text
                    Next currentShape
                Next currentSlide

                MsgBox("All Alt Text has been removed from the presentation.", MsgBoxStyle.Information)
            Else
                MsgBox("No active presentation found.", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    Public Sub RemoveInk()
        Dim app As Microsoft.Office.Interop.PowerPoint.Application = Nothing
        Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = Nothing

        Try
            app = Globals.ThisAddIn.Application
            pres = app.ActivePresentation

            If pres IsNot Nothing Then
                For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                    ' Only ink shapes directly in Slide.Shapes (msoInk, msoInkComment)
                    ' are deleted, from the last index down because the collection shrinks.
                    ' Shapes inside groups are not visited.
                    For i As Integer = currentSlide.Shapes.Count To 1 Step -1
                        If currentSlide.Shapes(i).Type = MsoShapeType.msoInk OrElse currentSlide.Shapes(i).Type = MsoShapeType.msoInkComment Then currentSlide.Shapes(i).Delete()
                    Next i
                Next currentSlide

                MsgBox("All ink has been removed from the presentation.", MsgBoxStyle.Information)
            Else
                MsgBox("No active presentation found.", MsgBoxStyle.Exclamation)
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub DeleteUnusedLayout()

        Try
            Dim app As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
            Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = app.ActivePresentation

            If pres Is Nothing Then
                MsgBox("No active presentation found!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim removedCount As Integer = 0

            ' Each design is handled separately. Its unused layouts are collected first and
            ' deleted afterwards, so the CustomLayouts collection is not changed while it is being
            ' enumerated.
            For Each currentDesign As Microsoft.Office.Interop.PowerPoint.Design In pres.Designs
                Dim layoutsToDelete As New List(Of CustomLayout)

                ' Loop through each layout in the slide master
                For Each layout As CustomLayout In currentDesign.SlideMaster.CustomLayouts
                    ' A layout is in use when a slide of this design is based on it
                    Dim isUsed As Boolean = False
                    For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                        ' Layouts are matched by design name and layout name, not by object
                        ' identity. If a design has two layouts with the same name, both count as
                        ' used when either one is. The slide loop has no early exit, so the cost
                        ' is slides times layouts for each design.
                        If currentSlide.Design.Name = currentDesign.Name AndAlso currentSlide.CustomLayout.Name = layout.Name Then isUsed = True
                    Next currentSlide

                    If Not isUsed Then layoutsToDelete.Add(layout) ' Unused, mark for deletion
                Next

                ' Delete unused layouts
                For i As Integer = layoutsToDelete.Count - 1 To 0 Step -1
                    ' The count grows only as each deletion succeeds. An exception here jumps to
                    ' the error box, and the summary message is not shown.
                    layoutsToDelete(i).Delete()
                    removedCount += 1
                Next
            Next

            ' Example: a design with 11 layouts, 3 of them used by slides, gives "Deleted 8 unused
            ' slide layouts."
            MsgBox($"Deleted {removedCount} unused slide layouts.", MsgBoxStyle.Information)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ' Helper function to remove number prefixes (e.g., "14_Blank" -> "Blank")
    Private Function GetCleanLayoutName(layoutName As String) As String
        ' A leading "digits_" prefix is stripped, so "14_Blank" becomes "Blank", while "Blank" and
        ' "14_" stay as they are because .+ needs at least one character. The result is trimmed
        ' either way.
        Dim nameMatch As Match = Regex.Match(layoutName, "^\d+_(.+)")
        ' Example: "3_Title Only " gives "Title Only", and " Blank" gives "Blank".
        Return If(nameMatch.Success, nameMatch.Groups(1).Value.Trim(), layoutName.Trim())
    End Function

    Public Sub DeleteDuplicatedMasters()
        Try
            Dim app As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
            Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = app.ActivePresentation

            If pres Is Nothing Then
                MsgBox("No active presentation found!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            Dim removedCount As Integer = 0

            ' Unused designs are collected in one pass and deleted in a second, so pres.Designs is
            ' not modified while it is being enumerated.
            Dim mastersToDelete As New List(Of Microsoft.Office.Interop.PowerPoint.Design)

            ' Loop through each design (Slide Master) in the presentation
            For Each currentDesign As Microsoft.Office.Interop.PowerPoint.Design In pres.Designs
                ' A design is in use when any slide is based on it
                Dim isUsed As Boolean = False
                For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                    ' The design is matched only by name. The loop does not stop at the first
                    ' match.
                    If currentSlide.Design.Name = currentDesign.Name Then isUsed = True
                Next currentSlide

                ' Example: with designs "Office Theme" and "1_Office Theme", and every slide on
                ' "Office Theme", only "1_Office Theme" is queued, and the message reports 1
                ' deletion.
                If Not isUsed Then mastersToDelete.Add(currentDesign) ' Unused, mark for deletion
            Next

            ' Delete unused slide masters
            For i As Integer = mastersToDelete.Count - 1 To 0 Step -1
                mastersToDelete(i).Delete()
                removedCount += 1
            Next

            ' The count covers only the masters deleted by this call. An exception during deletion
            ' skips this message.
            MsgBox($"Deleted {removedCount} unused master slides.", MsgBoxStyle.Information)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ' Helper function to remove number prefixes (e.g., "14_Main Theme" -> "Main Theme")
    Private Function GetCleanMasterName(masterName As String) As String
        ' Uses the same prefix pattern as GetCleanLayoutName, applied to master names. For
        ' example, "14_Main Theme" becomes "Main Theme", and "Office Theme" is only trimmed.
        Dim nameMatch As Match = Regex.Match(masterName, "^\d+_(.+)")
        Return If(nameMatch.Success, nameMatch.Groups(1).Value.Trim(), masterName.Trim())
    End Function

    Public Sub InvisibleToVisible()
        Try
            Dim app As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
            Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = app.ActivePresentation

            If pres Is Nothing Then
                MsgBox("No active presentation found!", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Check if any shape in the entire presentation is invisible
            Dim hasInvisibleShapes As Boolean = False
            ' This pass only detects; it changes nothing. One hidden shape anywhere makes the next
            ' pass show every shape. If no shape is hidden, the next pass changes nothing.
            For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                For Each currentShape As Microsoft.Office.Interop.PowerPoint.Shape In currentSlide.Shapes
                    ' Only top-level shapes are checked. Shapes inside groups are neither detected
                    ' here nor shown in the pass below.
                    If currentShape.Visible = Microsoft.Office.Core.MsoTriState.msoFalse Then
                        hasInvisibleShapes = True
                        Exit For ' Exit inner loop if found
                    End If
                Next currentShape
                If hasInvisibleShapes Then Exit For ' Exit outer loop if found
            Next currentSlide

            ' If any shape is invisible, make all visible.
            For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                For Each currentShape As Microsoft.Office.Interop.PowerPoint.Shape In currentSlide.Shapes
                    If hasInvisibleShapes Then
                        ' Every shape is set to visible, including shapes that were already
                        ' visible, once any one hidden shape was found.
                        currentShape.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    End If
                Next currentShape
            Next currentSlide

            ' Shown even when no shape was hidden and nothing changed.
            MsgBox("All hidden objects are now visible!", MsgBoxStyle.Information)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Public Sub EnsureSlideNumbers()
        Try
            Dim app As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application
            Dim pres As Microsoft.Office.Interop.PowerPoint.Presentation = app.ActivePresentation

            If pres Is Nothing Then
                MsgBox("No active presentation found.", MsgBoxStyle.Exclamation)
                Exit Sub
            End If

            ' Turn slide numbers on for the Slide Master
            With pres.SlideMaster.HeadersFooters
                ' Turns slide numbers on at the master level. Slides that override the master
                ' setting are handled individually in the loop below.
                .SlideNumber.Visible = MsoTriState.msoTrue
            End With

            ' Ensure all slides follow the rule
            For Each currentSlide As Microsoft.Office.Interop.PowerPoint.Slide In pres.Slides
                ' Show slide number where it is hidden
                If currentSlide.HeadersFooters.SlideNumber.Visible = MsoTriState.msoFalse Then
                    currentSlide.HeadersFooters.SlideNumber.Visible = MsoTriState.msoTrue
                End If
            Next currentSlide
            ' Shown after all slides pass. A failure on any slide jumps to the error box instead.
            MsgBox("Done Reset slide number", MsgBoxStyle.Information)

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
