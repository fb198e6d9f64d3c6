' An ICommand that forwards Execute and CanExecute to delegates passed in at construction. With no
' predicate, the command is always executable. CanExecuteChanged is raised only through
' RaiseCanExecuteChanged, so the owner must call it whenever the predicate's answer may change.
Imports System.Windows.Input

Namespace GallaTor.DesignPatterns.Mvvm.Commands

	Public Class DelegateCommand
		Implements ICommand

		Private ReadOnly _CanExecute As Predicate(Of Object)
		Private ReadOnly _Execute As Action(Of Object)


		Public Sub New(ByVal execute As Action(Of Object))
			Me.New(execute, Nothing)
		End Sub

		Public Sub New(ByVal execute As Action(Of Object), ByVal canExecute As Predicate(Of Object))
			Me._Execute = execute
			Me._CanExecute = canExecute
		End Sub


		Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

		Public Overridable Function CanExecute(parameter As Object) As Boolean Implements ICommand.CanExecute
			If (Me._CanExecute Is Nothing) Then Return True
			Return Me._CanExecute(parameter)
		End Function

		Public Overridable Sub Execute(parameter As Object) Implements ICommand.Execute
			Me._Execute(parameter)
		End Sub


		''' <summary>
		''' Nothing calls this automatically, so bound controls keep their enabled state until the
		''' owner calls it.
		''' </summary>
		Public Sub RaiseCanExecuteChanged()
			RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
		End Sub

	End Class

End Namespace
