' Represents one slide entry with properties that raise PropertyChanged, and through SlideList it
' can also hold a collection of entries of the same type. Selection is tracked in two steps.
' Setting IsSelected to True copies the current SelectionOrder into CheckedIndex, and setting it
' to False clears CheckedIndex to Nothing. For this reason SelectionOrder must be assigned before
' IsSelected is set.
Imports System.ComponentModel

Public Class SlidePickerVM
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' The element type is this class itself, so one instance can serve as the container for the
    ''' slide entries.
    ''' </summary>
    Private _slideList As ObjectModel.ObservableCollection(Of SlidePickerVM)
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property SlideList() As ObjectModel.ObservableCollection(Of SlidePickerVM)
        Get
            Return _slideList
        End Get
        Set(ByVal value As ObjectModel.ObservableCollection(Of SlidePickerVM))
            _slideList = value
            ' Only replacing the whole collection raises SlideList. Adding or removing items is
            ' reported by the ObservableCollection itself.
            OnPropertyChanged("SlideList")
        End Set
    End Property

    Protected Sub OnPropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    Private _slideIndex As Integer
    Public Property SlideIndex As Integer
        Get
            Return _slideIndex
        End Get
        Set(value As Integer)
            _slideIndex = value
            OnPropertyChanged("SlideIndex")
        End Set
    End Property


    Private _isSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _isSelected
        End Get
        Set(value As Boolean)
            ' The IsSelected notification is raised before CheckedIndex changes, so a handler that
            ' reacts to IsSelected still sees the old CheckedIndex.
            _isSelected = value
            OnPropertyChanged("IsSelected")

            ' For example, with SelectionOrder 3, setting True gives CheckedIndex 3, and setting
            ' False gives no value rather than 0.
            If value Then
                CheckedIndex = Me.SelectionOrder
            Else
                CheckedIndex = Nothing
            End If
        End Set
    End Property

    Private _checkedIndex As Integer?
    Public Property CheckedIndex() As Integer?
        Get
            Return _checkedIndex
        End Get
        Set(ByVal value As Integer?)
            _checkedIndex = value
            OnPropertyChanged("CheckedIndex")
        End Set
    End Property


    ''' <summary>
    ''' This counter is Shared, so one value starting at 1 is common to every instance.
    ''' </summary>
    Private Shared selectionCounter As Integer = 1
    Private _selectionOrder As Integer
    ''' <summary>
    ''' This is a stored value only. Changing it later does not update the CheckedIndex of an entry
    ''' that is already selected.
    ''' </summary>
    Public Property SelectionOrder As Integer
        Get
            Return _selectionOrder
        End Get
        Set(ByVal value As Integer)
            _selectionOrder = value
            OnPropertyChanged("SelectionOrder")
        End Set
    End Property

    Private _imageSource As String
    Public Property ImageSource As String
        Get
            Return _imageSource
        End Get
        Set(ByVal value As String)
            _imageSource = value
            OnPropertyChanged("ImageSource")
        End Set
    End Property

    Private _checkOrder As Integer?
    ''' <summary>
    ''' This value is kept apart from CheckedIndex, and nothing in this class sets it.
    ''' </summary>
    Public Property CheckOrder As Integer?
        Get
            Return _checkOrder
        End Get
        Set(ByVal value As Integer?)
            _checkOrder = value
            OnPropertyChanged("CheckOrder")
        End Set
    End Property

End Class
