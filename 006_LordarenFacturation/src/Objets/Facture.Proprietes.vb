' Exposes the stored and derived properties of an invoice entity, and removes an invoice together
' with its dependent records when it is tied to a given contribution complement. Each setter
' follows one pattern: it compares with Object.Equals, raises OnPropertyChanging with every
' dependent property name, assigns the backing field, raises OnPropertyChanged with the same
' names, and sometimes then refreshes labels, totals or status. Related data is read lazily.
' LoadRelatedTitreMuse, LoadRelatedArticles and DetermineGroupeTva run before the cached fields
' they fill are read. Some lookups, such as Prestation and BordereauAtm, run again on every
' access. Date.MinValue, 0 and empty strings act as the "not set" markers for dates, codes and
' labels.
#Region "Imports"

Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Core.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.InterServices.Objets

#End Region

Namespace Objets
	Partial Public Class Facture
		Inherits BaseLordarenUpdatableDataEntity
		Implements ITiersInformation, ICopyable(Of Facture), IUpdatableAdresse, IFactureEntity, IElementBordereauAtm

#Region "Propriétés privées"

		''' <summary>
		''' Cache of the invoice lines, filled by LoadRelatedArticles; every reader in this file
		''' calls that method first. Marked NonSerialized, so it is not carried through
		''' serialization of the entity.
		''' </summary>
		<NonSerialized> Private _Articles As ArticleCollection
		''' <summary>
		''' Cache of VAT groups, refreshed by DetermineGroupeTva each time GroupesTva is read.
		''' </summary>
		<NonSerialized> Private _GroupesTva As GroupeTvaDictionary

#End Region

		''' <summary>
		''' Returns False and changes nothing when cotis is Nothing, when this invoice has no
		''' complement code (0), or when the ids differ. Otherwise it clears the link, empties the
		''' payments, articles and reductions, loads the related editions, and only then calls
		''' Delete.
		''' </summary>
		Friend Function DeleteWithComplementCotisation(cotis As Cotisation) As Boolean
			Dim result As Boolean
			If cotis Is Nothing Then
				result = False
			ElseIf _CdComplementCotisation = 0 Then
				result = False
			ElseIf cotis.IdComplementCotisation <> _CdComplementCotisation Then
				result = False
			Else
				' The link and the three child collections are cleared before the edition load. If
				' that load fails, the method returns False but these in-memory changes remain.
				_CdComplementCotisation = 0
				Paiements.DeleteAll()
				Articles.DeleteAll()
				Diminutions.DeleteAll()
				' A failed edition load stops the sequence before Delete is called, so the result
				' is False rather than the result of Delete.
				If Not LoadRelatedEditionsForDelete() Then
					result = False
				Else
					result = Delete()
				End If
			End If
			Return result
		End Function

		Public Overrides ReadOnly Property IdentiteEntiteMetier As String
			Get
				Return IdFacture.ToNumberInvariantString()
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier As String
			Get
				Return "Facture"
			End Get
		End Property

		Public ReadOnly Property IdFacture As Integer
			Get
				Return CInt(MyBase.DatabasePrimaryKeyValue)
			End Get
		End Property

		Public Property NumeroTiers As IdentifiantTiers Implements IFactureEntity.NumeroTiers
			Get
				Return _NumeroTiers
			End Get
			Set(value As IdentifiantTiers)
				' The full list of dependent names is raised so that bindings on the tier-derived
				' properties refresh too. _Loaded_Tiers is reset so the tier object is fetched
				' again for the new number on its next access.
				If Not Object.Equals(_NumeroTiers, value) Then
					MyBase.OnPropertyChanging(New String() {"Tiers", "NumeroTiers", "AdresseCompleteFormatted", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers", "Departement", "NumeroCheptel"})
					_NumeroTiers = value
					_Loaded_Tiers = False
					MyBase.OnPropertyChanged(New String() {"Tiers", "NumeroTiers", "AdresseCompleteFormatted", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers", "Departement", "NumeroCheptel"})
				End If
			End Set
		End Property

		Public ReadOnly Property NumeroTiersComplet As String
			Get
				Return _NumeroTiers.ToString()
			End Get
		End Property

		Public Property CodeAnnee As String
			Get
				Return If(_Annee Is Nothing, String.Empty, _Annee.Notation2Chiffres)
			End Get
			Set(value As String)
				' Compares against the derived two-digit code, not the field, so assigning an
				' empty string while _Annee is Nothing is a no-op. Any other change replaces
				' _Annee with a new Annee built from the string.
				If Not Object.Equals(CodeAnnee, value) Then
					MyBase.OnPropertyChanging(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
					_Annee = New Annee(value)
					MyBase.OnPropertyChanged(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
				End If
			End Set
		End Property

		Public Property Annee As Annee
			Get
				Return _Annee
			End Get
			Set(value As Annee)
				' Annee and CodeAnnee share _Annee, so both setters raise the same three names.
				If Not Object.Equals(_Annee, value) Then
					MyBase.OnPropertyChanging(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
					_Annee = value
					MyBase.OnPropertyChanged(New String() {"Annee", "CodeAnnee", "LibelleAnnee"})
				End If
			End Set
		End Property

		Public ReadOnly Property LibelleAnnee As String
			Get
				If _Annee IsNot Nothing Then
					Return _Annee.Notation4Chiffres
				End If
				Return String.Empty
			End Get
		End Property

		Public ReadOnly Property NumeroOrdre As Short
			Get
				Return _NumOrdre
			End Get
		End Property

		Public ReadOnly Property LibelleNumeroOrdre As String
			Get
				' An order number of 0 means none has been assigned and shows "N/A"; otherwise the
				' number is formatted to a fixed width of 4.
				If _NumOrdre <> 0 Then
					Return _NumOrdre.ToNumberFixedString(4)
				End If
				Return "N/A"
			End Get
		End Property

		Public ReadOnly Property LibelleNumeroOrdreComplet As String
			Get
				' Uses Or, not OrElse, so the Organisme getter runs even when _NumOrdre is 0. The
				' result is the four-wide order number, a dash, the organisation accounting code,
				' then the two-digit year.
				If Not (_NumOrdre = 0 Or Organisme Is Nothing Or _Annee Is Nothing) Then
					Return _NumOrdre.ToNumberFixedString(4) & "-" & Organisme.CodeComptabilite & _Annee.Notation2Chiffres
				End If
				Return "N/A"
			End Get
		End Property

		''' <summary>
		''' Forwards straight to the base member with no extra notification; the same holds for
		''' CodeOrganisme.
		''' </summary>
		Public Shadows Property Organisme As Organisme
			Get
				Return MyBase.Organisme
			End Get
			Set(value As Organisme)
				MyBase.Organisme = value
			End Set
		End Property

		Public Shadows Property CodeOrganisme As String
			Get
				Return MyBase.CodeOrganisme
			End Get
			Set(value As String)
				MyBase.CodeOrganisme = value
			End Set
		End Property

		Public ReadOnly Property OrganismePrestation As Organisme
			Get
				' With a contribution complement, the organisation providing the service comes
				' from the complement, not from the invoice's own organisation.
				If Not HasComplementCotisation Then
					Return Organisme
				End If
				Return ComplementCotisation.OrganismePrestation
			End Get
		End Property

		Public ReadOnly Property CodeOrganismePrestation As String
			Get
				If Not HasComplementCotisation Then
					Return CodeOrganisme
				End If
				Return ComplementCotisation.CodeOrganismePrestation
			End Get
		End Property

		Public ReadOnly Property CodeComptabilitePrestation As String
			Get
				' OrganismePrestation is evaluated twice here, and each evaluation may go through
				' ComplementCotisation again.
				If OrganismePrestation IsNot Nothing Then
					Return OrganismePrestation.CodeComptabilite
				End If
				Return String.Empty
			End Get
		End Property

		Public ReadOnly Property ComptabilitePrestation As Comptabilite
			Get
				Return OrganismePrestation?.Comptabilite
			End Get
		End Property

		Public ReadOnly Property DateCreation As Date
			Get
				Return _DtCreation.Date
			End Get
		End Property

		Public ReadOnly Property DateCreationWithTime As Date
			Get
				Return _DtCreation
			End Get
		End Property

		Public ReadOnly Property UserCreation As String
			Get
				Return _UserCreation
			End Get
		End Property

		Public Property OrigineCreation As String
			Get
				Return _OrigineCreation
			End Get
			Set(value As String)
				If Not Object.Equals(_OrigineCreation, value) Then
					MyBase.OnPropertyChanging(New String() {"OrigineCreation"})
					_OrigineCreation = value
					MyBase.OnPropertyChanged(New String() {"OrigineCreation"})
					' Labels such as LibelleOrigineCreation read fields that this file never
					' assigns. MajLibelleDivers is called after OrigineCreation and TypeFacture
					' change.
					MajLibelleDivers()
				End If
			End Set
		End Property

		Public ReadOnly Property LibelleOrigineCreation As String
			Get
				Return _LibOrigineCreation
			End Get
		End Property

		Public ReadOnly Property DateMiseFacturation As Date
			Get
				Return _DtMiseEnFact
			End Get
		End Property

		Public ReadOnly Property EstMiseFacturation As Boolean
			Get
				' Date.MinValue is the "not yet invoiced" marker.
				Return _DtMiseEnFact <> Date.MinValue
			End Get
		End Property

		Public ReadOnly Property CodeDemandeFacturation As Integer Implements IElementBordereauAtm.CodeDemandeFacturation
			Get
				Return _CdDemFacturation
			End Get
		End Property

		Public ReadOnly Property HasDemandeFacturation As Boolean
			Get
				' Only strictly positive codes count, so 0 or a negative value means no request.
				Return _CdDemFacturation > 0
			End Get
		End Property

		Public ReadOnly Property CodeBordereau As Integer Implements IElementBordereauAtm.CodeBordereau
			Get
				Dim code As Integer
				' Only the last payment in collection order is looked at. Its bordereau code is
				' used only if it has a validation. For example, with a validated payment of code
				' 5 followed by an unvalidated one, the result is 0.
				If Paiements.Count > 0 Then
					Dim dernier As Paiement = Paiements(Paiements.Count - 1)
					code = If(dernier.HasValidation, dernier.CodeBordereau, 0)
				Else
					code = 0
				End If
				Return code
			End Get
		End Property

		Public ReadOnly Property HasBordereau As Boolean
			Get
				' Tests the Bordereau object rather than CodeBordereau, so the two properties can
				' disagree.
				Return Me.Bordereau IsNot Nothing
			End Get
		End Property

		Public ReadOnly Property DateLimitePaiement As Date
			Get
				Return _DtLimitePaiement
			End Get
		End Property

		Public ReadOnly Property EstHorsLimite As Boolean
			Get
				' Recomputed on every read. DateTitre makes this trigger LoadRelatedTitreMuse.
				Return EvaluerHorsLimite(Organisme, _TypeFacture, DateLimitePaiement, HasCommandesBellemex, HasTitre, DateTitre)
			End Get
		End Property

		Public Property Annule As Boolean
			Get
				Return _Annule
			End Get
			Set(value As Boolean)
				If Not Object.Equals(_Annule, value) Then
					MyBase.OnPropertyChanging(New String() {"Annule", "DateAnnulation", "UserAnnulation", "MotifAnnulation"})
					' Cancelling stamps the current time and the current user name truncated to 10
					' characters. Un-cancelling resets date and user. The reason is emptied in
					' both cases, so MotifAnnulation must be set after Annule becomes True.
					If value Then
						_DtAnnulation = Date.Now
						_UserAnnulation = MyBase.CurrentUser.GetNomUtilisateurTruncated(10)
						_MotifAnnulation = String.Empty
					Else
						_DtAnnulation = Date.MinValue
						_UserAnnulation = String.Empty
						_MotifAnnulation = String.Empty
					End If
					_Annule = value
					MyBase.OnPropertyChanged(New String() {"Annule", "DateAnnulation", "UserAnnulation", "MotifAnnulation"})
					' The status is re-evaluated after the change notifications, so it sees the
					' new cancellation values.
					_stats.DetermineStatut(Me)
				End If
			End Set
		End Property

		Public Property DateAnnulation As Date
			Get
				Return _DtAnnulation
			End Get
			Set(value As Date)
				If Not Object.Equals(_DtAnnulation, value) Then
					MyBase.OnPropertyChanging(New String() {"DateAnnulation"})
					_DtAnnulation = value
					MyBase.OnPropertyChanged(New String() {"DateAnnulation"})
				End If
			End Set
		End Property

		Public Property MotifAnnulation As String
			Get
				Return _MotifAnnulation
			End Get
			Set(value As String)
				If Not Object.Equals(_MotifAnnulation, value) Then
					MyBase.OnPropertyChanging(New String() {"MotifAnnulation"})
					_MotifAnnulation = value
					MyBase.OnPropertyChanged(New String() {"MotifAnnulation"})
				End If
			End Set
		End Property

		Public Property UserAnnulation As String
			Get
				Return _UserAnnulation
			End Get
			Set(value As String)
				' Nothing is ignored and leaves the field as it is, while an empty string clears
				' it. Longer values are cut to 10 characters and upper-cased with the invariant
				' culture, e.g. "abcdefghijkl" becomes "ABCDEFGHIJ".
				If value IsNot Nothing Then
					Dim user As String
					If String.IsNullOrEmpty(value) Then
						user = String.Empty
					ElseIf value.Length <= 10 Then
						user = value.ToUpperInvariant()
					Else
						user = value.Substring(0, 10).ToUpperInvariant()
					End If
					If Not Object.Equals(_UserAnnulation, user) Then
						MyBase.OnPropertyChanging(New String() {"UserAnnulation"})
						_UserAnnulation = user
						MyBase.OnPropertyChanged(New String() {"UserAnnulation"})
					End If
				End If
			End Set
		End Property

		Public Property SecteurCL As String
			Get
				Return _SectCL
			End Get
			Set(value As String)
				If Not Object.Equals(_SectCL, value) Then
					MyBase.OnPropertyChanging(New String() {"SecteurCL"})
					_SectCL = value
					MyBase.OnPropertyChanged(New String() {"SecteurCL"})
				End If
			End Set
		End Property

		Public Property TypeFacture As String Implements IFactureEntity.TypeFacture
			Get
				Return _TypeFacture
			End Get
			Set(value As String)
				If Not Object.Equals(_TypeFacture, value) Then
					' All five Est* flags derive from this single code, so they are notified
					' together. Labels are refreshed before the totals are recalculated.
					MyBase.OnPropertyChanging(New String() {"TypeFacture", "LibelleTypeFacture", "EstFacture", "EstRecu", "EstPrelevement", "EstGratuit", "EstBellemex"})
					_TypeFacture = value
					MyBase.OnPropertyChanged(New String() {"TypeFacture", "LibelleTypeFacture", "EstFacture", "EstRecu", "EstPrelevement", "EstGratuit", "EstBellemex"})
					MajLibelleDivers()
					RecalculTotaux()
				End If
			End Set
		End Property

		Public ReadOnly Property LibelleTypeFacture As String
			Get
				Return _LibTypeFacture
			End Get
		End Property

		Public ReadOnly Property EstFacture As Boolean Implements IFactureEntity.EstFacture
			Get
				' The codes are "F", "R", "P", "G" and "O"; any other value leaves all five flags
				' False.
				Return _TypeFacture = "F"
			End Get
		End Property

		Public ReadOnly Property EstRecu As Boolean Implements IFactureEntity.EstRecu
			Get
				Return _TypeFacture = "R"
			End Get
		End Property

		Public ReadOnly Property EstPrelevement As Boolean Implements IFactureEntity.EstPrelevement
			Get
				Return _TypeFacture = "P"
			End Get
		End Property

		Public ReadOnly Property EstGratuit As Boolean Implements IFactureEntity.EstGratuit
			Get
				Return _TypeFacture = "G"
			End Get
		End Property

		Public ReadOnly Property EstBellemex As Boolean Implements IFactureEntity.EstBellemex
			Get
				Return _TypeFacture = "O"
			End Get
		End Property

		Public ReadOnly Property CodeCommande As Integer
			Get
				Return _CdCommande
			End Get
		End Property

		Public ReadOnly Property CodeComplementCotisation As Integer
			Get
				Return _CdComplementCotisation
			End Get
		End Property

		Public ReadOnly Property CodeLotPaiements As Integer
			Get
				Return _CdLotPaiements
			End Get
		End Property

		Public ReadOnly Property OrdreLotPaiements As Short
			Get
				Return _OrdreLotPaiements
			End Get
		End Property

		Public ReadOnly Property CodePrestation As Integer
			Get
				Return _CdPrestation
			End Get
		End Property

		Public Property Prestation As Prestation Implements IFactureEntity.Prestation
			Get
				' Looked up from the stored code on every read, with no caching. The setter keeps
				' only the id, with Nothing stored as 0.
				Return Lordaren.Facturation.Objets.Prestation.GetPrestation(_CdPrestation)
			End Get
			Set(value As Prestation)
				Dim code As Integer = If(value Is Nothing, 0, value.IdPrestation)
				If Not Object.Equals(_CdPrestation, code) Then
					MyBase.OnPropertyChanging(New String() {"CodePrestation", "Prestation", "TypePrestation", "LibelleTypePrestation", "CodeCategoriePrestation", "AdhesionPrelevement", "IsIpg"})
					_CdPrestation = code
					' AdhesionPrelevement is announced as changing but raised through
					' OnPropertyChangedWithKeepDatastate instead of with the other names.
					MyBase.OnPropertyChanged(New String() {"CodePrestation", "Prestation", "TypePrestation", "LibelleTypePrestation", "CodeCategoriePrestation", "IsIpg"})
					MyBase.OnPropertyChangedWithKeepDatastate(New String() {"AdhesionPrelevement"})
				End If
			End Set
		End Property

		Public ReadOnly Property TypePrestation As String
			Get
				Dim prest As Prestation = Me.Prestation
				If prest IsNot Nothing Then
					Return prest.CodePrestation
				End If
				Return String.Empty
			End Get
		End Property

		Public ReadOnly Property LibelleTypePrestation As String
			Get
				Dim prest As Prestation = Me.Prestation
				If prest IsNot Nothing Then
					' For the "ATMRU" organisation the label is prefixed with "ATM - "; otherwise
					' the plain service label is returned.
					If CodeOrganisme <> "ATMRU" Then
						Return prest.LibellePrestation
					End If
					Return "ATM - {0}".ToFormatInvariant(prest.LibellePrestation)
				End If
				Return String.Empty
			End Get
		End Property

		Public ReadOnly Property CodeCategoriePrestation As String
			Get
				Dim prest As Prestation = Me.Prestation
				If prest IsNot Nothing Then
					Return prest.CodeCategorie
				End If
				Return String.Empty
			End Get
		End Property

		Public Property AnneeMoisCL As String
			Get
				Return _AnneeMoisCL
			End Get
			Set(value As String)
				' Nothing and any value whose length is not 6 are stored as an empty string. This
				' keeps the Substring calls in LibelleAnneeMoisCL within range.
				If value Is Nothing Then
					value = String.Empty
				End If
				If value.Length <> 6 Then
					value = String.Empty
				End If
				If Not Object.Equals(_AnneeMoisCL, value) Then
					MyBase.OnPropertyChanging(New String() {"AnneeMoisCL", "LibelleAnneeMoisCL"})
					_AnneeMoisCL = value
					MyBase.OnPropertyChanged(New String() {"AnneeMoisCL", "LibelleAnneeMoisCL"})
				End If
			End Set
		End Property

		Public ReadOnly Property LibelleAnneeMoisCL As String
			Get
				Dim libelle As String
				If String.IsNullOrEmpty(_AnneeMoisCL) Then
					libelle = String.Empty
				Else
					' The first four characters are read as the year and the last two as the month
					' key.
					Dim anneeCL As New Annee(_AnneeMoisCL.Substring(0, 4))
					Dim mois As String = _AnneeMoisCL.Substring(4, 2)
					Dim dicoMois As MoisCLDictionary = MoisCLDictionary.NewInstance(TypePeriodeFacturation.ToutesPeriodes)
					Dim refMois As RefFacturationDivers = Nothing
					' The month dictionary is rebuilt on each read. An unknown month key yields an
					' empty label rather than a year alone.
					If dicoMois.TryGetValue(mois, refMois) Then
						libelle = "{0} {1}".ToFormatInvariant(refMois.LibRef, anneeCL.Notation4Chiffres)
					Else
						libelle = String.Empty
					End If
				End If
				Return libelle
			End Get
		End Property

		Public Property Observations As String
			Get
				Return _Observations
			End Get
			Set(value As String)
				If Not Object.Equals(_Observations, value) Then
					MyBase.OnPropertyChanging(New String() {"Observations"})
					_Observations = value
					MyBase.OnPropertyChanged(New String() {"Observations"})
				End If
			End Set
		End Property

		Public Property DateValeur As Date Implements IFactureEntity.DateValeur
			Get
				If _DtValeur <> Date.MinValue Then
					Return _DtValeur.Date
				End If
				Return Date.MinValue
			End Get
			Set(value As Date)
				' The raw field is compared with the incoming value, time included. Only the date
				' part is passed on to SetDateValeur, which raises the notifications.
				If Not Object.Equals(_DtValeur, value) Then
					If value = Date.MinValue Then
						SetDateValeur(Date.MinValue)
					Else
						SetDateValeur(value.Date)
					End If
				End If
			End Set
		End Property

		Public Property DateRealisationPrestation As Date
			Get
				If _DtRealisationPrestation <> Date.MinValue Then
					Return _DtRealisationPrestation.Date
				End If
				Return Date.MinValue
			End Get
			Set(value As Date)
				' Only the date parts are compared, so assigning another time on the same day
				' changes nothing.
				If Not Object.Equals(_DtRealisationPrestation.Date, value.Date) Then
					MyBase.OnPropertyChanging(New String() {"DateRealisationPrestation"})
					_DtRealisationPrestation = If(value = Date.MinValue, Date.MinValue, value.Date)
					MyBase.OnPropertyChanged(New String() {"DateRealisationPrestation"})
				End If
			End Set
		End Property

		Public ReadOnly Property DateDerniereRelance As Date
			Get
				' The accounting reminder from the title takes precedence. Otherwise the date
				' comes from the contribution call edition, where a single follow-up does not
				' count as a reminder.
				If Not HasRelanceCompta Then
					If EditionAppelCotisation IsNot Nothing Then
						If EditionAppelCotisation.Suivis.Count <= 1 Then
							Return Date.MinValue
						End If
						Return EditionAppelCotisation.DernierSuivi.DateHeureEdition.Date
					End If
					Return Date.MinValue
				End If
				Return DateDerniereRelanceCompta
			End Get
		End Property

		Public ReadOnly Property LibelleTypeDerniereRelance As String
			Get
				If Not HasRelanceCompta Then
					If EditionAppelCotisation IsNot Nothing Then
						If EditionAppelCotisation.Suivis.Count <= 1 Then
							Return String.Empty
						End If
						' Built from the rank of the most recent follow-up of the contribution
						' call edition.
						Return "Rappel cotisation n°{0}".ToFormatInvariant(EditionAppelCotisation.DernierSuivi.Rang)
					End If
					Return String.Empty
				End If
				Return LibelleNiveauRelanceCompta
			End Get
		End Property

		Public ReadOnly Property HasRelance As Boolean
			Get
				' Based on the date, so a reminder whose date resolves to Date.MinValue counts as
				' none.
				Return DateDerniereRelance <> Date.MinValue
			End Get
		End Property

		Public Property CodeBordereauAtm As Integer
			Get
				Return _CdBordereauATM
			End Get
			Set(value As Integer)
				If Not Object.Equals(_CdBordereauATM, value) Then
					MyBase.OnPropertyChanging(New String() {"CodeBordereauAtm"})
					_CdBordereauATM = value
					MyBase.OnPropertyChanged(New String() {"CodeBordereauAtm"})
				End If
			End Set
		End Property

		Public ReadOnly Property BordereauAtm As BordereauAtm
			Get
				' Loaded on every read, with no caching, even when the code is 0.
				Return Lordaren.Facturation.Objets.BordereauAtm.Load(_CdBordereauATM)
			End Get
		End Property

		Public ReadOnly Property CodeTitreMuse As Integer
			Get
				Return _CdMuseTitre
			End Get
		End Property

		Public ReadOnly Property TitreMuse As TitreMuse
			Get
				' Each title-derived property calls LoadRelatedTitreMuse before reading
				' _MuseTitre. When no title is loaded they return defaults: Date.MinValue, 0, an
				' empty string or Nothing.
				LoadRelatedTitreMuse()
				Return _MuseTitre
			End Get
		End Property

		Public ReadOnly Property DateTitre As Date
			Get
				LoadRelatedTitreMuse()
				Dim dt As Date
				If _MuseTitre Is Nothing Then
					dt = Date.MinValue
				Else
					dt = _MuseTitre.DateTitre
				End If
				Return dt
			End Get
		End Property

		<SortType(SortType.Date)>
		Public ReadOnly Property LibelleDateTitre As String
			Get
				LoadRelatedTitreMuse()
				Dim libelle As String
				If _MuseTitre Is Nothing Then
					libelle = String.Empty
				Else
					libelle = _MuseTitre.DateTitre.ToShortDateString()
				End If
				Return libelle
			End Get
		End Property

		Public ReadOnly Property HasTitre As Boolean
			Get
				' Tests the stored code rather than the loaded title, so it can be True while
				' NumeroTitre returns 0.
				Return _CdMuseTitre > 0
			End Get
		End Property

		Public ReadOnly Property NumeroTitre As Integer
			Get
				LoadRelatedTitreMuse()
				Dim numero As Integer
				If _MuseTitre Is Nothing Then
					numero = 0
				Else
					numero = _MuseTitre.NumeroTitre
				End If
				Return numero
			End Get
		End Property

		Public ReadOnly Property LibelleNumeroTitre As String
			Get
				Dim libelle As String
				If Not HasTitre Then
					libelle = String.Empty
				Else
					' The title number is formatted to a fixed width of 7.
					libelle = NumeroTitre.ToNumberFixedString(7)
				End If
				Return libelle
			End Get
		End Property

		Public ReadOnly Property LibelleNumeroTitreComplet As String
			Get
				Dim libelle As String = LibelleNumeroTitre
				If AnneeTitre IsNot Nothing Then
					Return libelle & " - " & AnneeTitre.Notation4Chiffres
				End If
				Return libelle
			End Get
		End Property

		Public ReadOnly Property LibelleNumeroTitreExhaustif As String
			Get
				If AnneeTitre IsNot Nothing Then
					' Produces "OR-" followed by the four-digit title year, "-BU-" and the
					' seven-wide title number; it stays empty without a title year.
					Return "OR-{0}-BU-{1}".ToFormatInvariant(AnneeTitre.Notation4Chiffres, LibelleNumeroTitre)
				End If
				Return String.Empty
			End Get
		End Property

		Public ReadOnly Property AnneeTitre As Annee
			Get
				LoadRelatedTitreMuse()
				Dim exercice As Annee
				If _MuseTitre Is Nothing Then
					exercice = Nothing
				Else
					exercice = _MuseTitre.Exercice
				End If
				Return exercice
			End Get
		End Property

		Public ReadOnly Property LibelleAnneeTitre As String
			Get
				If AnneeTitre IsNot Nothing Then
					Return AnneeTitre.Notation4Chiffres
				End If
				Return String.Empty
			End Get
		End Property

		Public ReadOnly Property DateDerniereRelanceCompta As Date
			Get
				LoadRelatedTitreMuse()
				Dim dt As Date
				If _MuseTitre Is Nothing Then
					dt = Date.MinValue
				Else
					dt = _MuseTitre.DateDerniereRelance
				End If
				Return dt
			End Get
		End Property

		Public ReadOnly Property NiveauRelanceCompta As String
			Get
				LoadRelatedTitreMuse()
				Dim niveau As String
				If _MuseTitre Is Nothing Then
					' Returns Nothing rather than an empty string when there is no title;
					' LibelleNiveauRelanceCompta does the same.
					niveau = Nothing
				Else
					niveau = _MuseTitre.NiveauRelance
				End If
				Return niveau
			End Get
		End Property

		Public ReadOnly Property LibelleNiveauRelanceCompta As String
			Get
				LoadRelatedTitreMuse()
				Dim libelle As String
				If _MuseTitre Is Nothing Then
					libelle = Nothing
				Else
					libelle = _MuseTitre.LibelleNiveauRelance
				End If
				Return libelle
			End Get
		End Property

		Public ReadOnly Property HasRelanceCompta As Boolean
			Get
				LoadRelatedTitreMuse()
				Dim hasRelance As Boolean
				If _MuseTitre Is Nothing Then
					hasRelance = False
				Else
					hasRelance = _MuseTitre.HasRelanceCompta
				End If
				Return hasRelance
			End Get
		End Property

		Public ReadOnly Property Sepa As SepaMuse
			Get
				LoadRelatedTitreMuse()
				Dim sepaTitre As SepaMuse
				If _MuseTitre Is Nothing Then
					sepaTitre = Nothing
				Else
					sepaTitre = _MuseTitre.Sepa
				End If
				Return sepaTitre
			End Get
		End Property

		Public ReadOnly Property HasSepa As Boolean
			Get
				Return Sepa IsNot Nothing
			End Get
		End Property

		Public ReadOnly Property IsFirstSepa As Boolean
			Get
				' Sepa is evaluated twice, and each evaluation calls LoadRelatedTitreMuse.
				Return HasSepa AndAlso Sepa.IsFirst
			End Get
		End Property

		Public Property TauxRemise As Decimal
			Get
				Return _TauxRemise
			End Get
			Set(value As Decimal)
				If Not Object.Equals(_TauxRemise, value) Then
					MyBase.OnPropertyChanging(New String() {"TauxRemise"})
					_TauxRemise = value
					' Totals are recalculated between the changing and changed notifications,
					' unlike TypeFacture, which recalculates after them.
					RecalculTotaux()
					MyBase.OnPropertyChanged(New String() {"TauxRemise"})
				End If
			End Set
		End Property

		Public ReadOnly Property BellemexUserCreation As String
			Get
				Return _BellemexUserCreation
			End Get
		End Property

		Public ReadOnly Property Articles As ArticleCollection
			Get
				LoadRelatedArticles()
				Return _Articles
			End Get
		End Property

		Public ReadOnly Property ArticlesHaveSameRemise As Boolean
			Get
				LoadRelatedArticles()
				Dim result As Boolean
				' With zero or one article the result is True. Otherwise only articles with a
				' remisable tariff are grouped by rate, and the result is True when at most one
				' distinct rate remains, including when none is remisable.
				If _Articles.Count <= 1 Then
					result = True
				Else
					Dim taux = From art In _Articles
							   Where art.TarifArticle.Remisable
							   Group By tx = art.TauxRemise Into Nb = Count()
							   Select Nb, tx
							   Order By Nb Descending, tx
					result = taux.Count() <= 1
				End If
				Return result
			End Get
		End Property

		Public ReadOnly Property TauxRemiseFacture As Decimal
			Get
				LoadRelatedArticles()
				Dim result As Decimal
				If _Articles.Count = 0 Then
					result = 0D
				ElseIf _Articles.Count = 1 Then
					' A single article returns its own rate whether or not its tariff is
					' remisable.
					result = _Articles(0).TauxRemise
				Else
					Dim taux = From art In _Articles
							   Where art.TarifArticle.Remisable
							   Group By tx = art.TauxRemise Into Nb = Count()
							   Select Nb, tx
							   Order By Nb Descending, tx
					' Exactly one distinct rate among the remisable articles is returned; zero or
					' several give 0. For example, rates 10, 10 and 5 give 0, while 10 and 10 plus
					' a non-remisable article give 10.
					result = If(taux.Count() = 1, taux.ElementAtOrDefault(0).tx, Decimal.Zero)
				End If
				Return result
			End Get
		End Property

		Public ReadOnly Property GroupesTva As GroupeTvaDictionary
			Get
				' The VAT groups are recomputed before every read, so the returned dictionary
				' reflects the current articles.
				DetermineGroupeTva()
				Return _GroupesTva
			End Get
		End Property

	End Class
End Namespace
