' Drives invoice mail-merge editions from the UI by choosing a publipostage template per organisme
' code from one of two dictionaries given at construction, one for anomaly letters and one for
' title-detail copies. Each Load method resets the current publipostage, then loads the template
' registered for the invoice's organisme code for the given year. It shows a critical message
' instead when the dictionary is missing or has no entry for that code. Invoices are then added
' with AjouterElement and printed with Print, both working on the base worker's internal
' publipostage.
Imports Lordaren.Core.UI
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions

Namespace UIWorkers
	Public NotInheritable Class EditionFactureUIWorker
		Inherits GallaTor.UI.Core.BasePublipostageUIWorker
		Implements IEditionFactureUIWorker

		''' <summary>
		''' Either dictionary may be Nothing; this is reported to the user only when a matching Load
		''' method is called.
		''' </summary>
		Private ReadOnly _LettreAnomalieDic As LordarenPublipostageDictionary
		Private ReadOnly _CopieDetailTitreDic As LordarenPublipostageDictionary

#Region " Constructeur "
		Public Sub New(ByVal lettreAnomalieDic As LordarenPublipostageDictionary, ByVal copieDetailTitreDic As LordarenPublipostageDictionary)
            MyBase.New()

			_LettreAnomalieDic = lettreAnomalieDic
			_CopieDetailTitreDic = copieDetailTitreDic
		End Sub
#End Region  'Constructeur

#Region " Méthodes publiques "
		Public ReadOnly Property Publipostage() As GallaTor.Objets.Editions.IBasePublipostage Implements IEditionFactureUIWorker.Publipostage
			Get
				Return MyBase.InternalPublipostage
			End Get
		End Property
		Public Sub LoadPublipostageLettreAnomalie(ByVal fact As Objets.Facture, ByVal an As Annee) Implements IEditionFactureUIWorker.LoadPublipostageLettreAnomalie
			' If the invoice, the year or the invoice's organisme is Nothing, the call does
			' nothing, and the current publipostage is not reset.
			If ((fact IsNot Nothing) AndAlso (an IsNot Nothing) AndAlso (fact.Organisme IsNot Nothing)) Then
				' The reset runs before the dictionary checks, so it also happens when the lookup
				' then fails.
				MyBase.InternalResetPublipostage()

				If (_LettreAnomalieDic Is Nothing) Then
					GallaTor.UI.Core.UserMessage.MessageCritical("Edition impossible", "Le dictionnaire des publipostages correspondant aux lettres d'anomalies n'est pas défini.")
				ElseIf (_LettreAnomalieDic.ContainsKey(fact.CodeOrganisme)) Then
					' The key is the invoice's CodeOrganisme, while the guard above only checked
					' that its Organisme object exists.
					MyBase.InternalLoadPublipostage(_LettreAnomalieDic.Item(fact.CodeOrganisme), an)
				Else
					GallaTor.UI.Core.UserMessage.MessageCritical("Edition impossible", "Le dictionnaire des publipostages correspondant aux lettres d'anomalies ne comporte pas d'entrée pour l'organisme {0}.", fact.CodeOrganisme)
				End If
			End If
		End Sub

		Public Sub LoadPublipostageDetailTitre(ByVal fact As Objets.Facture, ByVal an As Annee) Implements IEditionFactureUIWorker.LoadPublipostageDetailTitre
			If ((fact IsNot Nothing) AndAlso (an IsNot Nothing) AndAlso (fact.Organisme IsNot Nothing)) Then
				MyBase.InternalResetPublipostage()

				If (_CopieDetailTitreDic Is Nothing) Then
					GallaTor.UI.Core.UserMessage.MessageCritical("Edition impossible", "Le dictionnaire des publipostages correspondant aux <copie détail titre> n'est pas défini.")
				ElseIf (_CopieDetailTitreDic.ContainsKey(fact.CodeOrganisme)) Then
					MyBase.InternalLoadPublipostage(_CopieDetailTitreDic.Item(fact.CodeOrganisme), an)
				Else
					GallaTor.UI.Core.UserMessage.MessageCritical("Edition impossible", "Le dictionnaire des publipostages correspondant aux <copie détail titre> ne comporte pas d'entrée pour l'organisme {0}.", fact.CodeOrganisme)
				End If
			End If
		End Sub

		Public Sub ResetPublipostage() Implements IEditionFactureUIWorker.ResetPublipostage
			MyBase.InternalResetPublipostage()
		End Sub

		Public Sub AjouterElement(ByVal fact As Objets.Facture) Implements IEditionFactureUIWorker.AjouterElement
			' Calls made before any publipostage is loaded are silently ignored.
			If ((fact Is Nothing) OrElse (MyBase.InternalPublipostage Is Nothing)) Then Exit Sub
			' This assumes the loaded publipostage implements IEditionPonctuelle(Of Facture); any
			' other kind makes CType throw InvalidCastException.
			CType(MyBase.InternalPublipostage, IEditionPonctuelle(Of Objets.Facture)).AjouterElement(fact)
		End Sub

		Public Sub Print() Implements IEditionFactureUIWorker.Print
			MyBase.InternalPrint()
		End Sub
#End Region  'Méthodes publiques

	End Class
End Namespace
'Lordaren.Facturation.UIWorkers
