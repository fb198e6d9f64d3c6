Imports GallaTor.Data
Imports GallaTor.Objets.Core

Namespace Objets
	''' <summary>
	''' Argument de l'événement signifiant qu'un bordereau 'Transfert dette ATM' est sauvegardé.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Public NotInheritable Class BordereauTransDetteAtmUpdatedEventArgs
		Inherits EventArgs

		''' <summary>
		''' Le bordereau 'Transfert dette ATM' 
		''' </summary>
		Private _CurrentBordereauTransDetteAtm As BordereauTransDetteAtm

		''' <summary>
		''' Action réalisée sur l'objet 'BordereauTransDetteAtm'
		''' </summary>
		Private _Action As ActionRealiseSurObjet

		''' <summary>
		''' Instancie une nouvelle instance de la classe 'BordereauTransDetteAtmUpdatedEventArgs'
		''' </summary>
		''' <param name="currentBordTransDetteAtm">Le bordereau 'Transfert dette ATM'</param>
		''' <param name="action">Le type d'action réalisée sur l'objet 'BordereauTransDetteAtm'</param>
		Public Sub New(ByVal currentBordTransDetteAtm As BordereauTransDetteAtm, ByVal action As ActionRealiseSurObjet)
			MyBase.New()

			' Checked before Copy is called on it.
			If (currentBordTransDetteAtm Is Nothing) Then
				Throw New ArgumentNullException("currentBordTransDetteAtm")
			End If

			' The argument keeps what Copy returns, not the instance passed in, so handlers work
			' on that result rather than on the caller's object.
			_CurrentBordereauTransDetteAtm = currentBordTransDetteAtm.Copy()
			' Any ActionRealiseSurObjet value is accepted as given.
			_Action = action
		End Sub

		''' <summary>
		''' Le bordereau 'Transfert dette ATM'
		''' </summary>
		Public ReadOnly Property CurrentBordereauTransDetteAtm() As BordereauTransDetteAtm
			Get
				Return _CurrentBordereauTransDetteAtm
			End Get
		End Property

		''' <summary>
		''' Action réalisée sur l'objet 'BordereauTransDetteAtm'
		''' </summary>
		Public ReadOnly Property Action() As ActionRealiseSurObjet
			Get
				Return _Action
			End Get
		End Property

	End Class

	''' <summary>
	''' Argument de l'événement signifiant qu'un bordereau est sauvegardé.
	''' </summary>
	<System.Diagnostics.DebuggerStepThrough()> _
	Public NotInheritable Class BordereauUpdatedEventArgs
		Inherits EventArgs

		''' <summary>
		''' Le bordereau
		''' </summary>
		Private _CurrentBordereau As Bordereau

		''' <summary>
		''' Action réalisée sur l'objet 'Bordereau'
		''' </summary>
		Private _Action As ActionRealiseSurObjet

		''' <summary>
		''' Instancie une nouvelle instance de la classe 'BordereauUpdatedEventArgs'
		''' </summary>
		''' <param name="currentBordereau">Le bordereau</param>
		''' <param name="action">Le type d'action réalisée sur l'objet 'Bordereau'</param>
		Public Sub New(ByVal currentBordereau As Bordereau, ByVal action As ActionRealiseSurObjet)
			MyBase.New()

			' Checked before Copy is called on it.
			If (currentBordereau Is Nothing) Then
				Throw New ArgumentNullException("currentBordereau")
			End If

			' Same rule as for the transfer slip: the stored value is the result of Copy, not the
			' caller's instance.
			_CurrentBordereau = currentBordereau.Copy()
			_Action = action
		End Sub

		''' <summary>
		''' Le bordereau
		''' </summary>
		Public ReadOnly Property CurrentBordereau() As Bordereau
			Get
				Return _CurrentBordereau
			End Get
		End Property

		''' <summary>
		''' Action réalisée sur l'objet 'Bordereau'
		''' </summary>
		Public ReadOnly Property Action() As ActionRealiseSurObjet
			Get
				Return _Action
			End Get
		End Property

	End Class

End Namespace
