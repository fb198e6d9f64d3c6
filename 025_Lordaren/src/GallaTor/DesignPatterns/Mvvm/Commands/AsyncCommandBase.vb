' Base for ICommand implementations whose work is an awaited ExecuteAsync. The command disables
' itself while that work runs: Execute sets IsExecuting, the setter raises CanExecuteChanged, and
' bound controls then re-query CanExecute, which returns False until the Finally clears the flag.
Imports System.Windows.Input

Namespace GallaTor.DesignPatterns.Mvvm.Commands

	Public MustInherit Class AsyncCommandBase
		Implements ICommand


#Region " Constructors and Destructors "
		Protected Sub New()
		End Sub
#End Region

#Region " Properties and Fields "
		Private _IsExecuting As Boolean
		Public Property IsExecuting As Boolean
			Get
				Return Me._IsExecuting
			End Get
			Set(ByVal value As Boolean)
				' The event is raised on every assignment, even when the value is unchanged.
				Me._IsExecuting = value
				Me.OnCanExecuteChanged()
			End Set
		End Property
#End Region

#Region " ICommand Implementation "
		Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged
		Public Overridable Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
			Return (Not Me.IsExecuting)
		End Function

		''' <summary>
		''' This is an Async Sub because ICommand.Execute returns nothing. The Finally still clears
		''' IsExecuting when ExecuteAsync throws.
		''' </summary>
		Public Async Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
			Me.IsExecuting = True
			Try
				Await Me.ExecuteAsync(parameter)
			Finally
				Me.IsExecuting = False
			End Try
		End Sub

		Public MustOverride Function ExecuteAsync(ByVal parameter As Object) As Task

		Protected Sub OnCanExecuteChanged()
			RaiseEvent CanExecuteChanged(Me, New EventArgs())
		End Sub
#End Region

	End Class

End Namespace
