' Shows a borderless, draggable window that lists keyboard shortcuts, each as a row with the key
' text, an icon and a description. The constructor builds the backing collection, makes the window
' its own DataContext and then fills the list through LoadData, so bindings on this window resolve
' SkeyList. Dragging works from either the grid or the border, and the button closes the window.
' The Key strings are display text only; nothing in this class listens for those keys.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media.Imaging

Public Class S_Key_List


    ''' <summary>
    ''' Created once in the constructor and never replaced, so bindings that captured it stay valid;
    ''' LoadData changes only its contents.
    ''' </summary>
    Private ReadOnly _skeyList As ObservableCollection(Of SkeyListVM)


    ''' <summary>
    ''' Closes this window only; the shown code keeps no state that needs saving first.
    ''' </summary>
    Private Sub Button_Click(sender As Object, e As RoutedEventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Lets the user move the window by pressing on the grid. DragMove throws
    ''' InvalidOperationException unless the left button is down, so the check is required, not
    ''' optional.
    ''' </summary>
    Private Sub Grid_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.LeftButton = MouseButtonState.Pressed Then Me.DragMove()
    End Sub

    Public Sub New()
        MyBase.New
        ' Must run first so the elements declared in XAML exist before DataContext is set.
        Me.InitializeComponent()

        ' The collection has to exist before LoadData runs, or the Clear call in LoadData fails on
        ' a null reference.
        _skeyList = New ObservableCollection(Of SkeyListVM)
        ' DataContext is set before any rows are added. This is fine because ObservableCollection
        ' raises change notifications, so rows added afterwards still reach the bound list.
        DataContext = Me

        ' Called once per window. The list is static, so a new window rebuilds the same 27 rows.
        LoadData()


    End Sub

    ''' <summary>
    ''' Exposes the collection as IEnumerable so callers cannot add or remove rows. Binding still
    ''' sees the collection's change notifications because the underlying object is the
    ''' ObservableCollection itself.
    ''' </summary>
    Public ReadOnly Property SkeyList As IEnumerable(Of SkeyListVM)
        Get
            Return _skeyList
        End Get
    End Property

    ''' <summary>
    ''' Clears the list first, so repeated calls replace the rows instead of duplicating them. Each
    ''' call creates new BitmapImage objects for every row.
    ''' </summary>
    Public Sub LoadData()
        ' Without this clear, a second call would show every shortcut twice: 27 rows would become
        ' 54.
        _skeyList.Clear()

        ' Rows appear in the order they are added, grouped by feature. Each path must match an
        ' image compiled as a resource into the SelroTro assembly, including the spaces in the
        ' file name.
        _skeyList.Add(New SkeyListVM With {.Key = "X + Q", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Arrange/Arrange Left.png")), .Description = "Align Object to Left"})
        _skeyList.Add(New SkeyListVM With {.Key = "X + R", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Arrange/Align Right.png")), .Description = "Align Object to Right"})
        _skeyList.Add(New SkeyListVM With {.Key = "X + B", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Arrange/Arrange Bottom.png")), .Description = "Align Object to Bottom"})
        _skeyList.Add(New SkeyListVM With {.Key = "X + T", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Arrange/Arrange Top.png")), .Description = "Align Object to Top"})
        _skeyList.Add(New SkeyListVM With {.Key = "X + C", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Arrange/Align Center.png")), .Description = "Align Object to Center"})
        _skeyList.Add(New SkeyListVM With {.Key = "X + S", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Arrange/Align Cen-Mid.png")), .Description = "Align Object to Middle"})
        _skeyList.Add(New SkeyListVM With {.Key = "X + V", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Arrange/Dist Hor.png")), .Description = "Distribute Vertically of the Selected Object"})
        _skeyList.Add(New SkeyListVM With {.Key = "X + H", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Arrange/Dist Ver-Hor.png")), .Description = "Distribute Horizontally of the Selected Object"})
        ' Swap sits at the end of the arrange group, after the nine X-prefixed align and
        ' distribute rows, and it uses a modifier combination instead of X.
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Alt + Z", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Arrange/Swap Elem.png")), .Description = "Swap Selected Objects"})


        ' Size-matching group of three rows, each under the Resize image folder.
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Shift + W", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Resize/Same Width.png")), .Description = "Same Width"})
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Shift + E", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Resize/Same Height.png")), .Description = "Same Height"})
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Shift + Q", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Resize/Same Size.png")), .Description = "Same Height and Width"})

        ' Resize-to-edge group of four rows, one per arrow key, all sharing the Ctrl + Alt prefix.
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Alt + Left Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Resize/Resize Left.png")), .Description = "Resize to Align Left"})
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Alt + Right Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Resize/Resize Right.png")), .Description = "Resize to Align Right"})
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Alt + Up Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Resize/Resize Top.png")), .Description = "Resize to Align Top"})
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Alt + Down Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Resize/Resize Bottom.png")), .Description = "Resize to Align Bottom"})

        ' Dock group of four rows with a Z + X prefix. The up direction is written as Top Arrow
        ' here and in the stretch group below, but as Up Arrow in the resize group.
        _skeyList.Add(New SkeyListVM With {.Key = "Z + X + Left Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Dock_Select/Dock Left.png")), .Description = "Dock Selected Object to the Left"})
        _skeyList.Add(New SkeyListVM With {.Key = "Z + X + Right Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Dock_Select/Dock Right.png")), .Description = "Dock Selected Object to the Right"})
        _skeyList.Add(New SkeyListVM With {.Key = "Z + X + Top Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Dock_Select/Dock Top.png")), .Description = "Dock Selected Object to the Top"})
        _skeyList.Add(New SkeyListVM With {.Key = "Z + X + Down Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Dock_Select/Dock Bottom.png")), .Description = "Dock Selected Object to the Bottom"})

        ' Stretch-dock group of four rows, the Alt + Z counterpart of the dock group above, with
        ' images from the Dock_Stretch folder.
        _skeyList.Add(New SkeyListVM With {.Key = "Alt + Z + Left Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Dock_Stretch/Stretch Dock Left.png")), .Description = "Dock Stretch Object to the Left"})
        _skeyList.Add(New SkeyListVM With {.Key = "Alt + Z + Right Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Dock_Stretch/Stretch Dock Right.png")), .Description = "Dock Stretch Object to the Right"})
        _skeyList.Add(New SkeyListVM With {.Key = "Alt + Z + Top Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Dock_Stretch/Stretch Dock Top.png")), .Description = "Dock Stretch Object to the Top"})
        _skeyList.Add(New SkeyListVM With {.Key = "Alt + Z + Down Arrow", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Dock_Stretch/Stretch Dock Bottom.png")), .Description = "Dock Stretch Object to the Bottom"})

        ' The last three rows use images from the root Images folder rather than a subfolder, so
        ' their paths are shorter.
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Number 3", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Set Margins.png")), .Description = "Set Margin on Selected Object"})
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Number 4", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Split Text.png")), .Description = "Split text"})
        _skeyList.Add(New SkeyListVM With {.Key = "Ctrl + Number 5", .ImageUri = New BitmapImage(New Uri("pack://application:,,,/SelroTro;component/Images/Merge Text.png")), .Description = "Merge text"})


    End Sub

    ''' <summary>
    ''' Same left-button drag as on the grid, so the window can also be moved by pressing on its
    ''' border.
    ''' </summary>
    Private Sub Border_MouseDown(sender As Object, e As MouseButtonEventArgs)
        If e.LeftButton = MouseButtonState.Pressed Then Me.DragMove()
    End Sub
End Class
