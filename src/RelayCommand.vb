Imports System.Windows.Input

''' <summary>
''' Command that runs the given action; it can always execute.
''' </summary>
Public Class RelayCommand
    Implements ICommand

    Private ReadOnly _execute As Action

    Public Sub New(execute As Action)
        _execute = execute
    End Sub

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
        Return True
    End Function

    Public Sub Execute(parameter As Object) Implements ICommand.Execute
        _execute()
    End Sub
End Class
