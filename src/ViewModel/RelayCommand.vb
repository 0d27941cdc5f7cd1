Imports System.Windows.Input

Namespace ViewModel
    ''' <summary>
    ''' A command that runs the action it was made from; it can always execute.
    ''' </summary>
    Public Class RelayCommand
        Implements ICommand

        Private ReadOnly _Execute As Action(Of Object)

        Public Sub New(execute As Action(Of Object))
            _Execute = execute
        End Sub

        Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

        Public Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
            Return True
        End Function

        Public Sub Execute(parameter As Object) Implements ICommand.Execute
            _Execute(parameter)
        End Sub
    End Class
End Namespace
