''' <summary>
''' Base class for all WPF View Model classes
''' </summary>
Public Class ViewModelBase
    Implements System.ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' When a property setter calls this without an argument, CallerMemberName fills in that
    ''' property's name for the event.
    ''' </summary>
    Protected Sub OnPropertyChanged(<Runtime.CompilerServices.CallerMemberName()> Optional ByVal propName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
End Class
