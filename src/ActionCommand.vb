Imports System.Windows.Input

Namespace Global.ZENLELIX.Core.UI

  ''' <summary>
  ''' A command that runs an action with the command parameter.
  ''' </summary>
  Public Class ActionCommand : Implements ICommand

    Private _Execute As Action(Of Object)
    ''' <summary>
    ''' Fixed when the command is built. CanExecute returns it whatever the parameter, and nothing
    ''' in this class raises CanExecuteChanged, so a bound control's enabled state is set once and
    ''' never refreshed.
    ''' </summary>
    Private _CanExecute As Boolean

    Public Sub New(ByVal execute As Action(Of Object), ByVal canExecute As Boolean)
      _Execute = execute
      _CanExecute = canExecute
    End Sub

    Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

    Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
      Return _CanExecute
    End Function

    Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
      _Execute(parameter)
    End Sub

  End Class

End Namespace
