' A WPF dialog that sets the proofing language on text in the active PowerPoint presentation.
' Window_Loaded fills the combo box from the keys of languageMap and preselects one entry.
' Okay_Click looks up the chosen name to get an MsoLanguageID and a short code, then applies the
' ID to every slide or only to the current slide through ApplyLanguageToSlide, which passes each
' shape to ApplyLanguageToShapeRecursive. It then copies the short code into two ribbon labels,
' visits and selects every text shape and table cell, returns to the starting slide and closes.
' Any exception in Okay_Click is shown in a message box and leaves the dialog open.
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.PowerPoint
Imports SelroTro.Globals
Imports System.Windows

Public Class New_Language_Setting

    ''' <summary>
    ''' Maps each display name to a pair of language ID and short code; the keys are exactly the
    ''' combo box items. The code is used only in the ribbon label, so "Dutch" yields
    ''' msoLanguageIDDutch and a label of "Language Setting (NL)".
    ''' </summary>
    Private ReadOnly languageMap As New Dictionary(Of String, (Microsoft.Office.Core.MsoLanguageID, String)) From {
        {"Arabic", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDArabic, "AR")},
        {"Bulgarian", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDBulgarian, "BG")},
        {"Czech", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDCzech, "CS")},
        {"Danish", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDDanish, "DA")},
        {"Dutch", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDDutch, "NL")},
        {"English (American)", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishUS, "EN-US")},
        {"English (British)", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDEnglishUK, "EN-UK")},
        {"Filipino", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFilipino, "PH")},
        {"French", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDFrench, "FR")},
        {"German", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGerman, "DE")},
        {"Greek", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDGreek, "EL")},
        {"Hebrew", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDHebrew, "HE")},
        {"Hindi", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDHindi, "HI")},
        {"Hungarian", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDHungarian, "HU")},
        {"Indonesian", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDIndonesian, "ID")},
        {"Italian", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDItalian, "IT")},
        {"Japanese", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDJapanese, "JA")},
        {"Korean", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDKorean, "KO")},
        {"Polish", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDPolish, "PL")},
        {"Portuguese", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDPortuguese, "PT")},
        {"Romanian", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDRomanian, "RO")},
        {"Russian", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDRussian, "RU")},
        {"Spanish", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSpanish, "ES")},
        {"Swedish", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDSwedish, "SV")},
        {"Thai", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDThai, "TH")},
        {"Turkish", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDTurkish, "TR")},
        {"Ukrainian", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDUkrainian, "UK")},
        {"Vietnamese", (Microsoft.Office.Core.MsoLanguageID.msoLanguageIDVietnamese, "VI")}
    }

    Private Sub Okay_Click(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Okay.Click
        Try
            ' TryCast gives Nothing when there is no selection or the item is not a string, so one
            ' emptiness check covers both cases.
            Dim selectedLanguage = TryCast(cmbTranslate.SelectedItem, String)
            If String.IsNullOrEmpty(selectedLanguage) Then
                MessageBox.Show("Please select a language.")
                Return
            End If

            ' Guards the dictionary indexer below, which would throw on a name that is not a key.
            If Not languageMap.ContainsKey(selectedLanguage) Then
                MessageBox.Show("Selected language is not supported.")
                Return
            End If

            Dim selectedEntry = languageMap(selectedLanguage)
            Dim languageId = selectedEntry.Item1
            Dim abbreviation = selectedEntry.Item2
            Dim app As Microsoft.Office.Interop.PowerPoint.Application = Globals.ThisAddIn.Application

            ' If neither radio button is checked, no text is changed, yet the ribbon label is
            ' still updated and success is still reported.
            If Presentation.IsChecked Then
                For Each slide As Microsoft.Office.Interop.PowerPoint.Slide In app.ActivePresentation.Slides
                    ApplyLanguageToSlide(slide, languageId)
                Next
            ElseIf SelectedSlide.IsChecked Then
                ' Applies the language to the slide shown in the active window's view.
                Dim currentSlide = CType(app.ActiveWindow.View.Slide, Microsoft.Office.Interop.PowerPoint.Slide)
                ApplyLanguageToSlide(currentSlide, languageId)
            End If

            ' Every entry in languageMap has a non-empty code, so the plain "Language Setting"
            ' fallback is reached only if such an entry is added.
            Globals.Ribbons.WellelinRibbon.BtnLanguageSetting.Label =
            If(String.IsNullOrEmpty(abbreviation), "Language Setting",
            $"Language Setting ({abbreviation})")
            ' Keeps the custom button's label identical to the main button's label.
            Globals.Ribbons.WellelinRibbon.BtnCustomLanguageSetting.Label = Globals.Ribbons.WellelinRibbon.BtnLanguageSetting.Label

            MessageBox.Show("Language applied successfully!")

            Dim docWin As Microsoft.Office.Interop.PowerPoint.DocumentWindow = app.ActiveWindow
            ' Records the slide the user was on, so the view can be restored after the walk below
            ' moves through the deck.
            Dim startSlideIndex As Integer = docWin.View.Slide.SlideIndex

            ' This pass covers every slide, whatever scope was chosen. It only navigates and
            ' selects, and changes no language. DoEvents after GotoSlide lets PowerPoint process
            ' pending window messages before the selections are made.
            For Each slide As Microsoft.Office.Interop.PowerPoint.Slide In app.ActivePresentation.Slides
                docWin.View.GotoSlide(slide.SlideIndex)
                System.Windows.Forms.Application.DoEvents()

                For Each shape As Microsoft.Office.Interop.PowerPoint.Shape In slide.Shapes
                    If shape.HasTextFrame AndAlso shape.TextFrame.HasText Then
                        ' Failures are swallowed per shape, so one shape that cannot be selected
                        ' does not stop the walk.
                        Try
                            shape.Select(MsoTriState.msoTrue)
                            shape.TextFrame.TextRange.Select()
                            System.Windows.Forms.Application.DoEvents()
                        Catch ex As Exception
                        End Try
                    End If

                    If shape.HasTable Then
                        ' One try wraps the whole table, so an exception skips the remaining cells
                        ' of that table only.
                        Try
                            Dim tbl As Microsoft.Office.Interop.PowerPoint.Table = shape.Table
                            For r As Integer = 1 To tbl.Rows.Count
                                For c As Integer = 1 To tbl.Columns.Count
                                    Dim cel As Microsoft.Office.Interop.PowerPoint.Cell = tbl.Cell(r, c)
                                    If cel.Shape.HasTextFrame AndAlso cel.Shape.TextFrame.HasText Then
                                        cel.Shape.Select(MsoTriState.msoTrue)
                                        cel.Shape.TextFrame.TextRange.Select()
                                        System.Windows.Forms.Application.DoEvents()
                                    End If
                                Next
                            Next
                        Catch ex As Exception

                        End Try
                    End If
                Next
            Next

            ' Returns the view to the slide recorded before the walk.
            docWin.View.GotoSlide(startSlideIndex)

            ' Reached only when every step above succeeds; on an exception, the catch below keeps
            ' the window open.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show("Error applying language: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the language in three passes: shapes, including groups and tables, through the
    ''' recursive helper; SmartArt nodes through TextFrame2; then shapes on the notes page. The
    ''' SmartArt pass checks only top-level shapes, so SmartArt inside a group is not visited there.
    ''' </summary>
    Private Sub ApplyLanguageToSlide(slide As Microsoft.Office.Interop.PowerPoint.Slide, langId As Microsoft.Office.Core.MsoLanguageID)
        For Each shape As Microsoft.Office.Interop.PowerPoint.Shape In slide.Shapes
            ApplyLanguageToShapeRecursive(shape, langId)
        Next

        For Each shape As Microsoft.Office.Interop.PowerPoint.Shape In slide.Shapes
            If shape.HasSmartArt Then
                For Each node In shape.SmartArt.AllNodes
                    If node.TextFrame2.HasText Then
                        ' SmartArt node text is reached through TextFrame2, not TextFrame, so it
                        ' is set here rather than in the shape helper.
                        node.TextFrame2.TextRange.LanguageID = langId
                    End If
                Next
            End If
        Next

        If slide.HasNotesPage Then
            ' Notes page shapes include its placeholders; only those that hold text are changed.
            For Each shape In slide.NotesPage.Shapes
                If shape.HasTextFrame AndAlso shape.TextFrame.HasText Then
                    shape.TextFrame.TextRange.LanguageID = langId
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Groups are walked item by item, recursing again for nested groups. Other shapes get their
    ''' own text set first, then each table cell. For example, a group holding a table reaches the
    ''' table branch one level down.
    ''' </summary>
    Private Sub ApplyLanguageToShapeRecursive(shape As Microsoft.Office.Interop.PowerPoint.Shape, langId As Microsoft.Office.Core.MsoLanguageID)
        If shape.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
            For Each groupItem In shape.GroupItems
                ApplyLanguageToShapeRecursive(CType(groupItem, Microsoft.Office.Interop.PowerPoint.Shape), langId)
            Next
        Else
            If shape.HasTextFrame AndAlso shape.TextFrame.HasText Then
                shape.TextFrame.TextRange.LanguageID = langId
            End If

            If shape.HasTable Then
                Dim table As Microsoft.Office.Interop.PowerPoint.Table = shape.Table
                ' PowerPoint table rows and columns are 1-based, so the loops run from 1 to Count
                ' inclusive.
                For row = 1 To table.Rows.Count
                    For col = 1 To table.Columns.Count
                        Dim cell = table.Cell(row, col)
                        If cell.Shape.HasTextFrame AndAlso cell.Shape.TextFrame.HasText Then
                            cell.Shape.TextFrame.TextRange.LanguageID = langId
                        End If
                    Next
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Closes the dialog without applying anything.
    ''' </summary>
    Private Sub Button_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Me.Close()
    End Sub
    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        cmbTranslate.ItemsSource = languageMap.Keys.ToList()
        ' The default is set by value, so it must match a key in languageMap exactly, or WPF
        ' leaves the selection empty.
        cmbTranslate.SelectedItem = "English (American)"

    End Sub
    Private Sub Grid_MouseDown(ByVal sender As Object, ByVal e As Input.MouseButtonEventArgs)
        ' DragMove is valid only while the left button is down, so the check keeps other buttons
        ' from starting a drag.
        If e.LeftButton = Input.MouseButtonState.Pressed Then Me.DragMove()
    End Sub
End Class
