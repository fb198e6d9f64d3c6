' Event data for an action on an invoice. It keeps a copy of the invoice made at construction,
' together with the action, so handlers see the state at that moment even if the source invoice
' changes later.
Imports GallaTor.Objets.Core
Namespace Objets
	<System.Diagnostics.DebuggerStepThrough()> _
	Public NotInheritable Class FactureUpdatedEventArgs
		Inherits EventArgs

		Private _CurrentFacture As Facture
		Private _Action As ActionRealiseSurObjet

		Public Sub New(ByVal currentFacture As Facture, ByVal action As ActionRealiseSurObjet)
			If currentFacture Is Nothing Then Throw New ArgumentNullException("currentFacture")

			_CurrentFacture = currentFacture.Copy
			_Action = action
		End Sub

		Public ReadOnly Property CurrentFacture() As Facture
			Get
				Return _CurrentFacture
			End Get
		End Property

		Public ReadOnly Property Action() As ActionRealiseSurObjet
			Get
				Return _Action
			End Get
		End Property

	End Class
End Namespace
