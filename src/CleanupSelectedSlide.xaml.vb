' Code-behind for a WPF dialog in a PowerPoint add-in that strips unwanted content from slides.
' The Checked and Unchecked handlers record each checkbox's label and state in a shared
' dictionary. The Apply click then runs one cleanup routine for each label recorded as checked, in
' the dictionary's key order, and closes the hosting window. Most routines act on the first slide
' of a slide selection; RemoveInk needs a shape selection instead, and EnsureSlideNumbers covers
' the whole presentation. Each routine reports its own outcome in a message box and catches its
' own exceptions, so one failure does not stop the routines after it.
Imports System.Windows.Controls
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports Microsoft.VisualBasic.ApplicationServices

Public Class CleanupSelectedSlide
    ''' <summary>
    ''' Keys are the checkbox Content text and must match the Case labels in Okay_Click exactly. A
    ''' box that was never toggled has no entry, so it counts as unchecked.
    ''' </summary>
    Private checkBoxStates As New Dictionary(Of String, Boolean)

    Private Sub CheckBox_Checked(sender As Object, e As Windows.RoutedEventArgs)
        Dim box = TryCast(sender, CheckBox)
        If box IsNot Nothing Then
            ' The indexer adds the key or overwrites it, so toggling a box repeatedly still leaves
            ' one entry per label.
            checkBoxStates(box.Content.ToString()) = True
        End If
    End Sub

    Private Sub CheckBox_Unchecked(sender As Object, e As Windows.RoutedEventArgs)
        Dim box = TryCast(sender, CheckBox)
        If box IsNot Nothing Then
            ' Unchecking keeps the key with False rather than removing it, so Okay_Click must test
            ' the stored value and not just key presence.
            checkBoxStates(box.Content.ToString()) = False
        End If
    End Sub
    ''' <summary>
    ''' Only entries whose stored value is True run. A label that matches no Case is skipped
    ''' silently.
    ''' </summary>
    Private Sub Okay_Click(sender As Object, e As Windows.RoutedEventArgs) Handles Apply.Click
        For Each checkBoxName In checkBoxStates.Keys
            If checkBoxStates.ContainsKey(checkBoxName) AndAlso checkBoxStates(checkBoxName) Then
                Select Case checkBoxName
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
                    Case "Make Invisible objects visible"
                        InvisibleToVisible()
                    Case "Numbers"
                        EnsureSlideNumbers()
                End Select
            End If
        Next
        ' GetWindow finds the Window hosting this control and returns Nothing when there is none,
        ' in which case nothing is closed. Each routine has already shown its message box by this
        ' point, so checking several options shows several boxes one after another.
        Dim parentWindow = Windows.Window.GetWindow(Me)
        If parentWindow IsNot Nothing Then
            parentWindow.Close()
        End If
    End Sub
    ''' <summary>
    ''' Works in two stages: it switches off the per-shape AnimationSettings, then empties the
    ''' slide's timeline main sequence.
    ''' </summary>
    Public Sub RemoveAnimation()

        Dim pptApp As Application = Nothing
        Dim activePres As Presentation = Nothing
        Dim currentSlide As Slide = Nothing
        Dim i As Integer
        Try
            pptApp = Globals.ThisAddIn.Application
            activePres = pptApp.ActivePresentation
            If activePres IsNot Nothing Then
                If pptApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides Then
                    ' SlideRange(1) takes only the first selected slide; any other slides in a
                    ' multi-slide selection are left unchanged.
                    currentSlide = pptApp.ActiveWindow.Selection.SlideRange(1)
                    For Each shp As Shape In currentSlide.Shapes
                        If Not shp.AnimationSettings Is Nothing Then
                            shp.AnimationSettings.Animate = MsoTriState.msoFalse
                        End If
                    Next shp
                    ' The loop counts down from the original Count but always deletes Item(1),
                    ' because each delete shifts the remaining effects down. For example, with 3
                    ' effects there are three deletes of Item(1), which leaves 0; i only serves as
                    ' a counter.
                    For i = currentSlide.TimeLine.MainSequence.Count To 1 Step -1
                        currentSlide.TimeLine.MainSequence.Item(1).Delete()
                    Next i
                    MsgBox("All animations have been removed from the selected slide.", vbInformation)
                Else
                    MsgBox("No slide is selected.", vbExclamation)
                End If
            Else
                MsgBox("No active presentation found.", vbExclamation)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical)
        End Try
    End Sub
    ''' <summary>
    ''' Nothing is deleted here: the routine clears the Hidden flag on the first selected slide, so
    ''' the slide shows again in a slide show.
    ''' </summary>
    Public Sub RemoveHiddenSlides()
        Dim pptApp As Application = Nothing
        Dim activePres As Presentation = Nothing
        Dim currentSlide As Slide = Nothing

        Try
            pptApp = Globals.ThisAddIn.Application
            activePres = pptApp.ActivePresentation
            If activePres IsNot Nothing Then
                If pptApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides Then
                    currentSlide = pptApp.ActiveWindow.Selection.SlideRange(1)
                    currentSlide.SlideShowTransition.Hidden = MsoTriState.msoFalse
                    MsgBox("The selected slide has been unhidden.", vbInformation)
                Else
                    MsgBox("No slide is selected.", vbExclamation)
                End If
            Else
                MsgBox("No active presentation found.", vbExclamation)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the entry effect to none and turns off timed advance. Advance on click is forced on, so
    ''' the slide can still be advanced manually.
    ''' </summary>
    Public Sub RemoveTransitions()
        Dim pptApp As Application = Nothing
        Dim activePres As Presentation = Nothing
        Dim currentSlide As Slide = Nothing

        Try
            pptApp = Globals.ThisAddIn.Application
            activePres = pptApp.ActivePresentation

            If activePres IsNot Nothing Then
                If pptApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides Then
                    currentSlide = pptApp.ActiveWindow.Selection.SlideRange(1)
                    With currentSlide.SlideShowTransition
                        .EntryEffect = PpEntryEffect.ppEffectNone
                        .AdvanceOnTime = MsoTriState.msoFalse
                        .AdvanceOnClick = MsoTriState.msoTrue
                    End With
                    MsgBox("The transition has been removed from the selected slide.", vbInformation)
                Else
                    MsgBox("No slide is selected.", vbExclamation)
                End If
            Else
                MsgBox("No active presentation found.", vbExclamation)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical)
        End Try
    End Sub
    Public Sub RemovePresentationNotes()
        Dim pptApp As Application = Nothing
        Dim activePres As Presentation = Nothing
        Dim currentSlide As Slide = Nothing

        Try
            pptApp = Globals.ThisAddIn.Application
            activePres = pptApp.ActivePresentation

            If activePres IsNot Nothing Then
                If pptApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides Then
                    currentSlide = pptApp.ActiveWindow.Selection.SlideRange(1)
                    Try
                        ' The second placeholder of the notes page is treated as the notes text.
                        ' If the index or the text access fails, the inner Catch shows its own
                        ' message, and the outer error handler never sees the exception.
                        currentSlide.NotesPage.Shapes.Placeholders(2).TextFrame.TextRange.Text = ""
                        MsgBox("Notes for the selected slide have been removed.", vbInformation)
                    Catch
                        MsgBox("No notes placeholder found on the selected slide.", vbExclamation)
                    End Try
                Else
                    MsgBox("No slide is selected.", vbExclamation)
                End If
            Else
                MsgBox("No active presentation found.", vbExclamation)
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical)
        End Try
    End Sub
    Public Sub RemoveComments()
        Dim pptApp As Application = Nothing
        Dim activePres As Presentation = Nothing
        Dim currentSlide As Slide = Nothing

        Try
            pptApp = Globals.ThisAddIn.Application
            activePres = pptApp.ActivePresentation

            If activePres IsNot Nothing Then
                If pptApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides Then
                    currentSlide = pptApp.ActiveWindow.Selection.SlideRange(1)
                    ' Always deleting Comments(1) until Count reaches zero avoids stale indices as
                    ' the collection shrinks.
                    Do While currentSlide.Comments.Count > 0
                        currentSlide.Comments(1).Delete()
                    Loop
                    MsgBox("All comments have been removed from the selected slide.", vbInformation)
                Else
                    MsgBox("No slide is selected.", vbExclamation)
                End If
            Else
                MsgBox("No active presentation found.", vbExclamation)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical)
        End Try
    End Sub
    Public Sub RemoveAltText()
        Dim pptApp As Application = Nothing
        Dim activePres As Presentation = Nothing
        Dim currentSlide As Slide = Nothing

        Try
            pptApp = Globals.ThisAddIn.Application
            activePres = pptApp.ActivePresentation

            If activePres IsNot Nothing Then
                If pptApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides Then
                    currentSlide = pptApp.ActiveWindow.Selection.SlideRange(1)
                    ' Clears both the description and the title on every top-level shape of the
                    ' slide, whether or not it had any.
                    For Each shp As Shape In currentSlide.Shapes
                        shp.AlternativeText = ""
                        shp.Title = ""
                    Next shp
                    MsgBox("All Alt Text has been removed from the selected slide.", vbInformation)
                Else
                    MsgBox("No slide is selected.", vbExclamation)
                End If
            Else
                MsgBox("No active presentation found.", vbExclamation)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical)
        End Try
    End Sub
    Public Sub RemoveInk()
        Dim pptApp As Application = Nothing
        Dim activePres As Presentation = Nothing
        Dim currentSlide As Slide = Nothing

        Try
            pptApp = Globals.ThisAddIn.Application
            activePres = pptApp.ActivePresentation
            If activePres IsNot Nothing Then
                ' Unlike the other routines, this one requires a shape selection. When the slides
                ' are selected, as the other options need, it only shows the prompt.
                If pptApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionShapes Then
                    Dim selectedShapes As Selection
                    selectedShapes = pptApp.ActiveWindow.Selection
                    ' Only selected ink shapes (msoInk, msoInkComment) are deleted, from
                    ' the last index down so each delete leaves the earlier indices in place.
                    For i As Integer = selectedShapes.ShapeRange.Count To 1 Step -1
                        If selectedShapes.ShapeRange(i).Type = MsoShapeType.msoInk OrElse selectedShapes.ShapeRange(i).Type = MsoShapeType.msoInkComment Then selectedShapes.ShapeRange(i).Delete()
                    Next i
                    MsgBox("Ink has been removed from the selected shape(s).", vbInformation)
                Else
                    MsgBox("Please select the ink to remove.", vbExclamation)
                End If
            Else
                MsgBox("No active presentation found.", vbExclamation)
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical)
        End Try
    End Sub
    ''' <summary>
    ''' Makes two passes over the slide's shapes: the first checks whether any shape is hidden, and
    ''' the second sets every shape visible only if one was found.
    ''' </summary>
    Public Sub InvisibleToVisible()
        Try
            Dim pptApp As Application = Globals.ThisAddIn.Application
            Dim activePres As Presentation = pptApp.ActivePresentation
            If activePres Is Nothing Then
                MsgBox("No active presentation found!", vbExclamation)
                Exit Sub
            End If
            Dim hasInvisibleObjects As Boolean = False
            Dim currentSlide As Slide = Nothing
            If pptApp.ActiveWindow.Selection.Type = PpSelectionType.ppSelectionSlides Then
                currentSlide = pptApp.ActiveWindow.Selection.SlideRange(1)
            Else
                MsgBox("No slide is selected.", vbExclamation)
                Exit Sub
            End If
            ' The scan stops at the first hidden shape, because one is enough to trigger the
            ' second pass.
            For Each shp As Shape In currentSlide.Shapes
                If shp.Visible = MsoTriState.msoFalse Then
                    hasInvisibleObjects = True
                    Exit For
                End If
            Next

            ' If one of three shapes is hidden, all three become visible. If none are hidden,
            ' nothing changes.
            For Each shp As Shape In currentSlide.Shapes
                If hasInvisibleObjects Then
                    shp.Visible = MsoTriState.msoTrue
                End If
            Next
            ' This message appears even when no shape was hidden and nothing changed.
            MsgBox("All hidden objects on the selected slide are now visible!", vbInformation)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical)
        End Try
    End Sub
    ''' <summary>
    ''' Ignores the selection: it turns the slide number on in the slide master, then on each slide
    ''' whose own setting is off.
    ''' </summary>
    Public Sub EnsureSlideNumbers()
        Try
            Dim pptApp As Application = Globals.ThisAddIn.Application
            Dim activePres As Presentation = pptApp.ActivePresentation
            If activePres Is Nothing Then
                MsgBox("No active presentation found.", vbExclamation)
                Exit Sub
            End If
            ' Setting it on the master covers slides that follow the master's header and footer
            ' settings; the loop below handles slides with their own setting.
            With activePres.SlideMaster.HeadersFooters
                .SlideNumber.Visible = MsoTriState.msoTrue
            End With
            For Each sld As Slide In activePres.Slides
                ' Slides that already show a number are not written. For example, with 5 slides of
                ' which 2 have the number off, only those 2 are changed.
                If sld.HeadersFooters.SlideNumber.Visible = MsoTriState.msoFalse Then
                    sld.HeadersFooters.SlideNumber.Visible = MsoTriState.msoTrue
                End If
            Next
            ' Reached after the master and every slide have been processed without an exception.
            MsgBox("Done Reset slide number", vbInformation)
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbCritical)
        End Try
    End Sub
End Class
