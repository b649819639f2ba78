' A WPF window lets the user bind one of a fixed set of command names to a key with optional Ctrl,
' Shift and Alt modifiers, and keeps those bindings in a JSON file under the user's application
' data folder. On load it fills both combo boxes, reads any saved file into the in-memory list and
' shows it. Each save updates that list, rewrites the whole file from it and redraws the display,
' so the list is the one source both file and display come from.
Imports System.IO
Imports System.Text.Json
Imports System.Windows
Imports System.Windows.Controls

Public Class ShortcutManagerWindow
    Inherits Window

    Private shortcutsFile As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WellelinPlus", "shortcuts.json")
    Private shortcuts As New List(Of ShortcutDefinition)

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs) Handles MyBase.Loaded
        ' CreateDirectory is a no-op when the folder exists, and it makes sure SaveShortcuts can
        ' write the file later.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(shortcutsFile))

        Dim commands As String() = {
            "Arrange_Left", "Arrange_Right", "Arrange_Top", "Arrange_Bottom", "Arrange_Center", "Arrange_Middle",
            "Distribute_Vertical", "Distribute_Horizontal", "Same_Width", "Same_Height", "Same_Size", "Swap_Position",
            "Set_Margin", "Merge_Text", "Split_Text"
        }
        Dim keys As New List(Of String)
        ' Builds 48 key names in order: A to Z (26), then D0 to D9 (10), then F1 to F12 (12).
        For i As Integer = AscW("A"c) To AscW("Z"c)
            keys.Add(ChrW(i).ToString())
        Next
        For i As Integer = 0 To 9
            keys.Add("D" & i.ToString())
        Next
        For i As Integer = 1 To 12
            keys.Add("F" & i.ToString())
        Next

        CmbCommand.ItemsSource = commands
        CmbKey.ItemsSource = keys

        ' Preselecting the first entry means both boxes start with a value.
        If CmbCommand.ItemsSource.Cast(Of Object).Any() Then CmbCommand.SelectedIndex = 0
        If CmbKey.ItemsSource.Cast(Of Object).Any() Then CmbKey.SelectedIndex = 0

        LoadShortcuts()
        RefreshList()
    End Sub

    Private Sub LoadShortcuts()
        If IO.File.Exists(shortcutsFile) Then
            Dim json As String = IO.File.ReadAllText(shortcutsFile)
            ' The file's contents replace the whole list; with no file the list stays empty.
            shortcuts = JsonSerializer.Deserialize(Of List(Of ShortcutDefinition))(json)
        End If
    End Sub

    Private Sub SaveShortcuts()
        Dim json As String = JsonSerializer.Serialize(shortcuts, New JsonSerializerOptions With {.WriteIndented = True})
        IO.File.WriteAllText(shortcutsFile, json)
    End Sub

    Private Sub RefreshList()
        ' Clearing the source first makes the list control rebind to the freshly built list.
        LstShortcuts.ItemsSource = Nothing
        ' Modifiers always appear in the order Ctrl, Shift, Alt; for example Ctrl and Alt with key
        ' F5 shows "Ctrl + Alt + F5".
        Dim displayList = shortcuts.Select(Function(s) New With {s.Command, .ShortcutDisplay = $"{If(s.Ctrl, "Ctrl + ", "")}{If(s.Shift, "Shift + ", "")}{If(s.Alt, "Alt + ", "")}{s.Key}"}).ToList()
        LstShortcuts.ItemsSource = displayList
    End Sub

    Private Sub BtnSave_Click_1(sender As Object, e As RoutedEventArgs) Handles BtnSave.Click
        If CmbCommand.SelectedItem Is Nothing OrElse CmbKey.SelectedItem Is Nothing Then
            MessageBox.Show("Please select both command and key.", "Shortcut Manager", MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If

        Dim def As New ShortcutDefinition With {
            .Command = CmbCommand.SelectedItem.ToString(),
            .Ctrl = ChkCtrl.IsChecked.Value,
            .Shift = ChkShift.IsChecked.Value,
            .Alt = ChkAlt.IsChecked.Value,
            .Key = CmbKey.SelectedItem.ToString()
        }

        ' Dropping any entry with the same command keeps at most one binding per command, with the
        ' newest one last.
        shortcuts.RemoveAll(Function(s) s.Command = def.Command)
        shortcuts.Add(def)
        SaveShortcuts()
        RefreshList()
    End Sub
End Class

''' <summary>
''' Plain data shape that is written to and read from JSON by its property names.
''' </summary>
Public Class ShortcutDefinition
    Public Property Command As String
    Public Property Ctrl As Boolean
    Public Property Shift As Boolean
    Public Property Alt As Boolean
    Public Property Key As String
End Class
