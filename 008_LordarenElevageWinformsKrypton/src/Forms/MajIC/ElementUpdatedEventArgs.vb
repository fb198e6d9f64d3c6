' Event data that holds the result of Copy on an updated MajIC Element, together with the
' ActionRealiseSurObjet describing what was done to it.
Option Strict On
Option Explicit On

Imports GallaTor.Objets.Core

Namespace Forms.MajIC

Public NotInheritable Class ElementUpdatedEventArgs : Inherits EventArgs

	Private _CurrentElement As Lordaren.Elevage.Objets.MajIC.Element
	Private _Action As ActionRealiseSurObjet

	Public Sub New(currentElement As Lordaren.Elevage.Objets.MajIC.Element, action As ActionRealiseSurObjet)
		' Null is rejected here, before Copy would be called on it.
		If currentElement Is Nothing Then Throw New ArgumentNullException(NameOf(currentElement))
		_CurrentElement = currentElement.Copy
		_Action = action
	End Sub

	Public ReadOnly Property CurrentElement() As Lordaren.Elevage.Objets.MajIC.Element
		Get
			Return _CurrentElement
		End Get
	End Property

	Public ReadOnly Property Action() As ActionRealiseSurObjet
		Get
			Return _Action
		End Get
	End Property

End Class

End Namespace
