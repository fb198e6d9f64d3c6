' Event data that holds the result of Copy on an updated InstructionSql, together with the
' ActionRealiseSurObjet describing what was done to it.
Option Strict On
Option Explicit On

Imports GallaTor.Objets.Core

Namespace Forms.MajIC

Public NotInheritable Class InstructionUpdatedEventArgs : Inherits EventArgs

	Private _CurrentInstruction As Lordaren.Elevage.Objets.MajIC.InstructionSql
	Private _Action As ActionRealiseSurObjet

	Public Sub New(currentInstruction As Lordaren.Elevage.Objets.MajIC.InstructionSql, action As ActionRealiseSurObjet)
		' A null instruction raises ArgumentNullException before Copy is attempted, so
		' CurrentInstruction is never Nothing.
		If currentInstruction Is Nothing Then Throw New ArgumentNullException(NameOf(currentInstruction))
		_CurrentInstruction = currentInstruction.Copy
		_Action = action
	End Sub

	Public ReadOnly Property CurrentInstruction() As Lordaren.Elevage.Objets.MajIC.InstructionSql
		Get
			Return _CurrentInstruction
		End Get
	End Property

	Public ReadOnly Property Action() As ActionRealiseSurObjet
		Get
			Return _Action
		End Get
	End Property

End Class

End Namespace
