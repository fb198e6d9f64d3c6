' Mail-merge over herds for the list of bulls to DNA-test. It wraps one GrpListeTaureauxAdn set to
' the whole herd, a 24-month age limit and follow-up. Herds arrive one at a time through
' IEditionPonctuelle or from the mass search, and CheckElementValidity filters each one on
' production, holding type, filiation membership and editions made in the last six months.
Imports Lordaren.Elevage.Editions.Documents.GaldeNia
Imports Lordaren.Elevage.Editions.GroupeDocuments.GaldeNia
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.References
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core

Namespace Elevage.Editions.Publipostages.GaldeNia

	Public NotInheritable Class ListeTaureauxAdn
		Inherits ElevageBaseMonoGroupPublipostage(Of Cheptel)
		Implements IEditionPonctuelle(Of Cheptel), IEditionMasseElevage

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(annee As Annee)
			MyBase.New(New GrpListeTaureauxAdn(annee, ModeEditionListeTaureauxAdn.ToutCheptel, 24, SuiviBehaviour.AvecSuivi))
		End Sub

		Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides ReadOnly Property ShowInList As Boolean
			Get
				Return True
			End Get
		End Property

		''' <summary>
		''' edit must be an EditHistoElevage; any other type makes DirectCast throw
		''' InvalidCastException.
		''' </summary>
		Protected Overrides Function LoadEntity(edit As IEditHisto) As Cheptel
			If edit Is Nothing Then
				Throw New ArgumentNullException("edit")
			End If
			Return DirectCast(edit, EditHistoElevage).LinkedCheptel
		End Function

		''' <summary>
		''' The mass search shows the hourglass and a status message, then loads up to maxRecords
		''' herds for this template code with a cutoff six months back. It passes them to the base
		''' result handler, then restores the cursor and the status.
		''' </summary>
		Public Sub RechercheEditMasse(maxRecords As Integer, dept As Departement, estAdherantHcp As Boolean, estAdherantCpl As Boolean, estAdherantCpv As Boolean, estAdherantCplv As Boolean) Implements IEditionMasseElevage.RechercheEditMasse
			MyBase.ParentCursorSetHourglass()
			MyBase.ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cheptels restant à éditer en masse ...")
			Dim cheptels As CheptelCollection = CheptelCollection.LoadForEcbListeTaureauxSaillie(maxRecords, Me.CodeModele, Date.Now.AddMonths(-6), dept, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv, True, Nothing, Nothing, Nothing, 1, 9999, Nothing)
			MyBase.InternalRechercheMasseResult(cheptels)
			MyBase.ParentCursorSetDefaut()
			MyBase.ParentResetAllStatusInfo()
		End Sub

		Public Sub AjouterElement(entity As Cheptel) Implements IEditionPonctuelle(Of Cheptel).AjouterElement
			Me.InternalAjouterElement(entity)
		End Sub

		Protected Overrides Function CheckElementValidity(entity As Cheptel) As Boolean
			If entity Is Nothing Then
				Throw New ArgumentNullException("entity")
			End If
			' A herd with no active production "B", or whose BDNI holding type is not "10", is
			' rejected before the filiation membership check.
			If entity.GetProductionActive("B") Is Nothing Or entity.AdresseSite.TypeExploitationBdni <> "10" Then
				Return False
			ElseIf Not entity.InfoCheptel.EstAdherantFiliation Then
				Return False
			Else
				Dim historiques As EditHistoElevageCollection = EditHistoElevageCollection.Load(entity)
				If historiques IsNot Nothing Then
					For Each historique As EditHistoElevage In historiques
						If historique.CodeModele = Me.CodeModele Then
							Dim dateEdition As Date = historique.DernierSuivi.DateHeureEdition
							' Only histories of this template code count. An edition four months
							' old falls after the six-month cutoff and triggers the question,
							' while one eight months old does not. Answering No rejects the herd;
							' Yes keeps scanning.
							If dateEdition > Date.Now.AddMonths(-6) AndAlso UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Avertissement !", "Le cheptel " & entity.FormattedNumeroTiers & " a déjà eu une édition de ce document il y a moins de 6 mois. Cette édition a été réalisée par la dernière fois : " & dateEdition.ToShortDateString() & "." & Environment.NewLine & "Voulez-vous éditer quand même ce document ?") = UserMessageResponse.No Then
								Return False
							End If
						End If
					Next
				End If
				' Only herds that pass every check above reach the base validation.
				Return MyBase.CheckElementValidity(entity)
			End If
		End Function

		Public Sub SupprimerElement(entity As Cheptel) Implements IEditionPonctuelle(Of Cheptel).SupprimerElement
			Me.InternalSupprimerElement(entity)
		End Sub
	End Class

End Namespace
