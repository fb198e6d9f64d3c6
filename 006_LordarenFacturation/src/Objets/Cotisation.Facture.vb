' Extends Cotisation with members for its invoice, invoice address, cancellation, third party and
' CVO simulation, most of them built on lazy loading guarded by _Loaded_ flags. Read accessors
' first call a LoadRelated or Load method, which fetches the related data once, and then read the
' cached field. Setters load the same way, compare with Object.Equals and raise
' OnPropertyChanging/OnPropertyChanged only on a real change, listing every dependent computed
' property so bound formatted texts refresh as well. LoadMontantsCvoHT loads all CVO rates in one
' pass, and the Simulation properties combine them with the Ube counts into totals and currency
' labels. The subtotal properties rely on Calculer to fill the cached total objects on first read.
#Region " Options "

Option Strict On
Option Explicit On

#End Region

#Region " Imports "

Imports System.Globalization
Imports GallaTor.Enums.Extensions
Imports GallaTor.Extensions
Imports Lordaren.Core.Objets.DocumentsGeneriques
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCotisation
Imports Lordaren.InterServices.Objets
Imports GallaTor
Imports GallaTor.UI.Core

#End Region

Namespace Objets
	Partial Public Class Cotisation
		Inherits Lordaren.Core.Objets.BaseLordarenUpdatableDataEntity
		Implements ITiersInformation, GallaTor.Objets.Core.ICopyable(Of Cotisation), IFactureEntity, IElementTransfertDetteAtm, IScinderCvo

#Region " Propriétés Read-Only "

		''' <summary>
		''' Période de suivi des ventes pour les APCA le cas échéant
		''' </summary>
		Public ReadOnly Property PeriodeSuiviApca() As String
			Get
				' The type is read once into a local, so the three checks below and the format
				' call all use the same instance.
				Dim typeCotis = Me.TypeCotisation
				' Returns an empty text when there is no type, no campaign, or a selection mode
				' code other than SQ or SQOC. Both mode comparisons are evaluated because the
				' plain Or operator does not short-circuit.
				If (typeCotis Is Nothing) _
				  OrElse (typeCotis.Campagne Is Nothing) _
				  OrElse Not (typeCotis.CodeModeSelection = "SQ" Or typeCotis.CodeModeSelection = "SQOC") Then
					Return String.Empty
				End If
				' Uses the campaign before the type's campaign and appends the literal 12 to its
				' Notation4Chiffres text. For example, if that text is 2019, the result is 201912.
				Return "{0}12".ToFormatInvariant((typeCotis.Campagne - 1).Notation4Chiffres)
			End Get
		End Property

#End Region

#Region " Collections "

		''' <summary>
		''' Collection des articles concernés par la cotisation
		''' </summary>
		Public ReadOnly Property ArticlesTous() As CotisationArticleDictionary
			Get
				' Returns the backing dictionary itself, not a copy, so callers that modify it
				' change the cotisation's own article set.
				Return Me._DicArticlesTous
			End Get
		End Property

		''' <summary>
		''' Collection des articles facultatifs concernés par la cotisation
		''' </summary>
		Public ReadOnly Property ArticlesFacultatifs() As CotisationArticleDictionary
			Get
				Return Me._DicArticlesFacultatifs
			End Get
		End Property

#Region " Sous-totaux "

		''' <summary>
		''' The subtotals are computed lazily. When _TotalSansFacultatif is Nothing, the getter
		''' relies on Calculer to fill it before reading HT. The later reads in this group then hit
		''' the cache until the field is reset to Nothing.
		''' </summary>
		Public ReadOnly Property TotalHTSansFacultatif() As Decimal
			Get
				If Me._TotalSansFacultatif Is Nothing Then
					Me.Calculer()
				End If
				Return Me._TotalSansFacultatif.HT
			End Get
		End Property

		Public ReadOnly Property TotalTvaSansFacultatif() As Decimal
			Get
				If Me._TotalSansFacultatif Is Nothing Then
					Me.Calculer()
				End If
				Return Me._TotalSansFacultatif.Tva
			End Get
		End Property

		Public ReadOnly Property TotalTtcSansFacultatif() As Decimal
			Get
				If Me._TotalSansFacultatif Is Nothing Then
					Me.Calculer()
				End If
				Return Me._TotalSansFacultatif.Ttc
			End Get
		End Property

		Public ReadOnly Property NombreArticlesSansFacultatif() As Integer
			Get
				If Me._TotalSansFacultatif Is Nothing Then
					Me.Calculer()
				End If
				Return Me._TotalSansFacultatif.NombreArticles
			End Get
		End Property

		''' <summary>
		''' Same lazy pattern as the totals without optional articles, keyed on
		''' _TotalFacultatifSeul. A single Calculer call serves both groups only if it fills both
		''' caches.
		''' </summary>
		Public ReadOnly Property TotalHTFacultatifSeul() As Decimal
			Get
				If Me._TotalFacultatifSeul Is Nothing Then
					Me.Calculer()
				End If
				Return Me._TotalFacultatifSeul.HT
			End Get
		End Property

		Public ReadOnly Property TotalTvaFacultatifSeul() As Decimal
			Get
				If Me._TotalFacultatifSeul Is Nothing Then
					Me.Calculer()
				End If
				Return Me._TotalFacultatifSeul.Tva
			End Get
		End Property

		Public ReadOnly Property TotalTtcFacultatifSeul() As Decimal
			Get
				If Me._TotalFacultatifSeul Is Nothing Then
					Me.Calculer()
				End If
				Return Me._TotalFacultatifSeul.Ttc
			End Get
		End Property

		Public ReadOnly Property NombreArticlesFacultatifSeul() As Integer
			Get
				If Me._TotalFacultatifSeul Is Nothing Then
					Me.Calculer()
				End If
				Return Me._TotalFacultatifSeul.NombreArticles
			End Get
		End Property

#End Region

#End Region

#Region " Facture "

		''' <summary>
		''' Every invoice-related property below starts with LoadRelatedFacture, so reading any one
		''' of them is enough to load the invoice and its cached fields.
		''' </summary>
		Public ReadOnly Property Facture() As Facture
			Get
				Me.LoadRelatedFacture()
				Return Me._Facture
			End Get
		End Property

		''' <summary>
		''' Les editions.
		''' </summary>
		Public ReadOnly Property Editions As Editions.EditHistoViewFactCollection
			Get
				Me.LoadRelatedFacture()
				' The null-conditional makes this Nothing when no invoice is attached, whereas
				' HasEditions and FactureNombreArticles fall back to False and 0.
				Return Me._Facture?.EditViews
			End Get
		End Property

		''' <summary>
		''' Le numéro de la facture associée.
		''' </summary>
		Public ReadOnly Property CodeFacture() As Integer
			Get
				Me.LoadRelatedFacture()
				Return Me._CdFacture
			End Get
		End Property

		''' <summary>
		''' Vrai si la facture a des éditions
		''' </summary>
		Public ReadOnly Property HasEditions As Boolean
			Get
				Me.LoadRelatedFacture()
				Return Me._Facture IsNot Nothing AndAlso Me._Facture.HasEditions
			End Get
		End Property

		Public ReadOnly Property FactureNombreArticles() As Integer
			Get
				Me.LoadRelatedFacture()
				Return If(Me._Facture Is Nothing, 0, Me._Facture.NombreArticles)
			End Get
		End Property

		''' <summary>
		''' Vrai si la facture a une édition d'avis de prélèvement
		''' </summary>
		Public ReadOnly Property HasEditionAvisPrelevement() As Boolean
			Get
				Me.LoadRelatedFacture()
				Return Me._Facture IsNot Nothing AndAlso Me._Facture.EditionAvisPrelevement IsNot Nothing
			End Get
		End Property

#Region " Adresse "

		Public Property FactureDestinataire1() As String
			Get
				Me.LoadRelatedFacture()
				' Reads _FactureAdresse without a null check, so all address accessors depend on
				' LoadRelatedFacture leaving an address object in place.
				Return Me._FactureAdresse.Destinataire1
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._FactureAdresse.Destinataire1, Value) Then
					' FactureAdresseCompleteFormatted is derived from this field, so it is
					' announced together with it for bound views to refresh.
					Me.OnPropertyChanging("FactureDestinataire1", "FactureAdresseCompleteFormatted")
					Me._FactureAdresse.SetDestinataire1(Value)
					Me.OnPropertyChanged("FactureDestinataire1", "FactureAdresseCompleteFormatted")
				End If
			End Set
		End Property

		Public Property FactureDestinataire2() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.Destinataire2
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._FactureAdresse.Destinataire2, Value) Then
					Me.OnPropertyChanging("FactureDestinataire2", "FactureAdresseCompleteFormatted")
					Me._FactureAdresse.SetDestinataire2(Value)
					Me.OnPropertyChanged("FactureDestinataire2", "FactureAdresseCompleteFormatted")
				End If
			End Set
		End Property

		Public Property FactureComplementAdresse() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.ComplementAdresse
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._FactureAdresse.ComplementAdresse, Value) Then
					Me.OnPropertyChanging("FactureComplementAdresse", "FactureAdresseCompleteFormatted")
					Me._FactureAdresse.SetComplementAdresse(Value)
					Me.OnPropertyChanged("FactureComplementAdresse", "FactureAdresseCompleteFormatted")
				End If
			End Set
		End Property

		Public Property FactureAdresseVoie() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.AdresseVoie
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._FactureAdresse.AdresseVoie, Value) Then
					Me.OnPropertyChanging("FactureAdresseVoie", "FactureAdresseCompleteFormatted")
					Me._FactureAdresse.SetAdresseVoie(Value)
					Me.OnPropertyChanged("FactureAdresseVoie", "FactureAdresseCompleteFormatted")
				End If
			End Set
		End Property

		Public Property FactureDistributionSpeciale() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.DistributionSpeciale
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._FactureAdresse.DistributionSpeciale, Value) Then
					Me.OnPropertyChanging("FactureDistributionSpeciale", "FactureAdresseCompleteFormatted")
					Me._FactureAdresse.SetDistributionSpeciale(Value)
					Me.OnPropertyChanged("FactureDistributionSpeciale", "FactureAdresseCompleteFormatted")
				End If
			End Set
		End Property

		Public Property FactureCodePostal() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.CodePostal
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._FactureAdresse.CodePostal, Value) Then
					' The postal code also feeds FactureCodePostalCommune, hence the third name in
					' the notification.
					Me.OnPropertyChanging("FactureCodePostal", "FactureCodePostalCommune", "FactureAdresseCompleteFormatted")
					Me._FactureAdresse.SetCodePostal(Value)
					Me.OnPropertyChanged("FactureCodePostal", "FactureCodePostalCommune", "FactureAdresseCompleteFormatted")
				End If
			End Set
		End Property

		Public Property FactureCommune() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.Commune
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._FactureAdresse.Commune, Value) Then
					Me.OnPropertyChanging("FactureCommune", "FactureCodePostalCommune", "FactureAdresseCompleteFormatted")
					Me._FactureAdresse.SetCommune(Value)
					Me.OnPropertyChanged("FactureCommune", "FactureCodePostalCommune", "FactureAdresseCompleteFormatted")
				End If
			End Set
		End Property

		Public ReadOnly Property FactureCodePostalCommune() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.CodePostalCommune
			End Get
		End Property

		Public Property FacturePays() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.Pays
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._FactureAdresse.Pays, Value) Then
					' Only the country-inclusive formatted address depends on the country.
					' FactureAdresseCompleteFormatted is not announced here.
					Me.OnPropertyChanging("FacturePays", "FactureAdresseCompleteAvecPaysFormatted")
					Me._FactureAdresse.SetPays(Value)
					Me.OnPropertyChanged("FacturePays", "FactureAdresseCompleteAvecPaysFormatted")
				End If
			End Set
		End Property

		Public ReadOnly Property FactureAdresseCompleteFormatted() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.AdresseCompleteFormatted
			End Get
		End Property

		Public ReadOnly Property FactureAdresseCompleteAvecPaysFormatted() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._FactureAdresse.AdresseCompleteAvecPaysFormatted
			End Get
		End Property

#End Region

#Region " Annulation "

		''' <summary>
		''' Pour savoir si la facture est annulée ou non.
		''' </summary>
		Public Property FactureAnnule() As Boolean
			Get
				Me.LoadRelatedFacture()
				Return Me._Annule
			End Get
			Set(ByVal Value As Boolean)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._Annule, Value) Then
					' The date, user and reason are rewritten as a side effect, so their names are
					' announced with the flag.
					Me.OnPropertyChanging("FactureAnnule", "FactureDateAnnulation", "FactureUserAnnulation", "FactureMotifAnnulation")

					' Cancelling stamps the current time and the current user's name, truncated to
					' 10 characters. Un-cancelling resets the date to Date.MinValue and the user
					' to empty. The reason is cleared in both branches, so FactureMotifAnnulation
					' must be assigned after FactureAnnule, otherwise it is wiped.
					If Value Then
						Me._DtAnnulation = Date.Now
						Me._UserAnnulation = Me.CurrentUser.GetNomUtilisateurTruncated(10)
						Me._MotifAnnulation = String.Empty
					Else
						Me._DtAnnulation = Date.MinValue
						Me._UserAnnulation = String.Empty
						Me._MotifAnnulation = String.Empty
					End If

					' The flag is written only after the dependent fields, so Changed handlers see
					' a consistent set of values.
					Me._Annule = Value
					Me.OnPropertyChanged("FactureAnnule", "FactureDateAnnulation", "FactureUserAnnulation", "FactureMotifAnnulation")
				End If
			End Set
		End Property

		''' <summary>
		''' La date d'annulation (si annulé).
		''' </summary>
		Public Property FactureDateAnnulation() As Date
			Get
				Me.LoadRelatedFacture()
				Return Me._DtAnnulation
			End Get
			Set(ByVal Value As Date)
				Me.LoadRelatedFacture()
				' These setters change only the date. They neither touch _Annule nor stamp a user,
				' unlike the FactureAnnule setter.
				If Not Object.Equals(Me._DtAnnulation, Value) Then
					Me.OnPropertyChanging("FactureDateAnnulation")
					Me._DtAnnulation = Value
					Me.OnPropertyChanged("FactureDateAnnulation")
				End If
			End Set
		End Property

		''' <summary>
		''' Le motif d'annulation (si annulé).
		''' </summary>
		Public Property FactureMotifAnnulation() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._MotifAnnulation
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._MotifAnnulation, Value) Then
					Me.OnPropertyChanging("FactureMotifAnnulation")
					Me._MotifAnnulation = Value
					Me.OnPropertyChanged("FactureMotifAnnulation")
				End If
			End Set
		End Property

		''' <summary>
		''' Le nom de l'utilisateur qui a annulé (si annulé).
		''' </summary>
		Public Property FactureUserAnnulation() As String
			Get
				Me.LoadRelatedFacture()
				Return Me._UserAnnulation
			End Get
			Set(ByVal Value As String)
				Me.LoadRelatedFacture()
				If Not Object.Equals(Me._UserAnnulation, Value) Then
					Me.OnPropertyChanging("FactureUserAnnulation")
					Me._UserAnnulation = Value
					Me.OnPropertyChanged("FactureUserAnnulation")
				End If
			End Set
		End Property

#End Region

#Region " Numéro d'ordre / Statut "

		Public ReadOnly Property FactureNumeroOrdre() As Short
			Get
				Me.LoadRelatedFacture()
				' Checks the cached field and then goes through the Facture property. That
				' property calls LoadRelatedFacture again, which the loader's own guard must make
				' cheap.
				Return If(Me._Facture Is Nothing, CShort(0), Me.Facture.NumeroOrdre)
			End Get
		End Property

		Public ReadOnly Property FactureLibelleNumeroOrdre() As String
			Get
				Me.LoadRelatedFacture()
				Return If(Me._Facture Is Nothing, String.Empty, Me.Facture.LibelleNumeroOrdre)
			End Get
		End Property

		Public ReadOnly Property FactureRestePayer As Decimal

			Get

				Me.LoadRelatedFacture()
				' Returns zero rather than failing when no invoice is attached, so callers cannot
				' tell "nothing to pay" apart from "no invoice".
				Return If(Me._Facture Is Nothing, [Decimal].Zero, Me.Facture.RestePayer)

			End Get

		End Property

		''' <summary>
		''' Retourne le statut de la facture sous forme d'une chaine de caractère.
		''' </summary>
		Public ReadOnly Property FactureLibelleStatutCourt() As String
			Get
				Me.LoadRelatedFacture()
				Return If(Me._Facture Is Nothing, String.Empty, Me.Facture.LibelleStatutCourt)
			End Get
		End Property

		''' <summary>
		''' Retourne le numéro de facture.
		''' </summary>
		Public ReadOnly Property FactureLibelleNumeroOrdreComplet() As String
			Get
				Me.LoadRelatedFacture()
				Return If(Me._Facture Is Nothing, String.Empty, Me.Facture.LibelleNumeroOrdreComplet)
			End Get
		End Property

		''' <summary>
		''' Retourne le statut de la facture sous forme d'une chaine de caractère.
		''' </summary>
		Public ReadOnly Property FactureLibelleStatutLong() As String
			Get
				Me.LoadRelatedFacture()
				Return If(Me._Facture Is Nothing, String.Empty, Me.Facture.LibelleStatutLong)
			End Get
		End Property

#End Region

#End Region

#Region " Related Objects "

		Public ReadOnly Property DetailVolailles() As DetailCotisationVolailleCollection
			Get
				' After the first load this is never Nothing, because LoadRelatedDetailVolailles
				' substitutes an empty collection.
				Me.LoadRelatedDetailVolailles()
				Return Me._DetailVolailles
			End Get
		End Property

#Region " Tiers "

		Public ReadOnly Property Tiers() As Tiers Implements IFactureEntity.Tiers
			Get
				Me.LoadRelatedTiers()
				Return Me._Tiers
			End Get
		End Property

		Public ReadOnly Property AdresseCourrierFormatted() As String
			Get
				' Each Me.Tiers access calls LoadRelatedTiers. Only the first call does the work;
				' later calls return the cached _Tiers.
				If Me.Tiers IsNot Nothing AndAlso Me.Tiers.AdresseCourrier IsNot Nothing Then
					Return Me.Tiers.AdresseCourrier.AdresseCompleteFormatted
				End If
				Return String.Empty
			End Get
		End Property

		Public ReadOnly Property AdresseFacturationFormatted() As String
			Get
				If Me.Tiers IsNot Nothing AndAlso Me.Tiers.AdresseFacturation IsNot Nothing Then
					Return Me.Tiers.AdresseFacturation.AdresseCompleteFormatted
				End If
				Return String.Empty
			End Get
		End Property

#End Region

#Region " Bordereau Transfert Dette Atm "

#End Region

#Region " Cotisation Transfert ATM "

#End Region

#End Region

#Region " Etats "

#Region "Validé"

#Region " Properties "

		Public ReadOnly Property CotisationValidee() As Boolean
			Get
				' The validation state is re-evaluated on every read rather than cached behind a
				' flag here.
				Me.EvaluateCotisationValidee()
				Return Me._CotisationValidee
			End Get
		End Property

#End Region

#End Region

#End Region

#Region " Cotisation Ciel "

		Private Sub LoadMontantsCvoHT()
			' Loads all CVO rates and forfait tariffs in a single pass, guarded by
			' _Loaded_MontantsCvoHT.
			If Not Me._Loaded_MontantsCvoHT Then
				' Without a type or a service organisation, the amounts are reset and the tariff
				' collection is emptied. The flag stays False, so the load is retried on the next
				' read once both are available. Both operands are evaluated because Or does not
				' short-circuit.
				If Me.TypeCotisation Is Nothing Or Me.OrganismePrestation Is Nothing Then
					' Assigning Nothing to a Decimal stores 0, so the MontantCvo properties read 0
					' whenever no rate is found.
					Me._MontantCvoForfaitHT = Nothing
					Me._MontantCvoBovinHT = Nothing
					Me._MontantCvoOvinHT = Nothing
					Me._MontantCvoCaprinHT = Nothing
					Me._TarifsForfaitCvo = TarifArticleCollection.NewInstance()
					Me._Loaded_MontantsCvoHT = False
				Else
					Me._MontantCvoForfaitHT = Nothing
					Me._MontantCvoBovinHT = Nothing
					Me._MontantCvoOvinHT = Nothing
					Me._MontantCvoCaprinHT = Nothing

					' Pas de possibilité de simulation CVO avant la campagne 2015 inclue
					If Me._Annee >= 2015 Then
						Dim articlesForfaitCvo = ReferenceArticleCollection.NewInstance()
						Dim articlesCvoBovin = ReferenceArticleCollection.NewInstance()
						Dim articlesCvoOvin = ReferenceArticleCollection.NewInstance()
						Dim articlesCvoCaprin = ReferenceArticleCollection.NewInstance()

						Dim typeCotis = Me.TypeCotisation
						' Sorts the organisation's reference articles by TypeSpecial. The three
						' species codes are always kept. The two forfait codes are kept only when
						' the cotisation type has the matching species. Any other code is ignored.
						For Each refArticle In ReferenceArticleCollection.Load(Me.OrganismePrestation)
							Select Case refArticle.TypeSpecial
								Case "CVOB" ' CVO Bovin
									articlesCvoBovin.Add(refArticle)
								Case "CVOO" ' CVO Ovin
									articlesCvoOvin.Add(refArticle)
								Case "CVOC" ' CVO Caprin
									articlesCvoCaprin.Add(refArticle)
								Case "CVBF" ' CVO Forfait Bovin
									If typeCotis.HasEspeceBovins Then
										articlesForfaitCvo.Add(refArticle)
									End If
								Case "CVOF" ' CVO Forfait Ovin
									If typeCotis.HasEspeceOvinsCaprins Then
										articlesForfaitCvo.Add(refArticle)
									End If
							End Select
						Next

						If articlesForfaitCvo.Count > 0 Then
							' Bovine and ovine/caprine forfait articles share one list, so the
							' first article in load order with a tariff at DateValeur supplies the
							' forfait amount.
							For Each article In articlesForfaitCvo
								' Tariffs are looked up at the cotisation's value date. An article
								' with no tariff on that date is skipped in favour of the next
								' one.
								Dim artTarif = TarifArticle.Load(Me.DateValeur, article)
								If artTarif IsNot Nothing Then
									Me._MontantCvoForfaitHT = artTarif.MontantUnitHT
									Exit For
								End If
							Next
						End If

						If articlesCvoBovin.Count > 0 Then
							For Each article In articlesCvoBovin
								Dim artTarif = TarifArticle.Load(Me.DateValeur, article)
								If artTarif IsNot Nothing Then
									Me._MontantCvoBovinHT = artTarif.MontantUnitHT
									Exit For
								End If
							Next
						End If

						If articlesCvoOvin.Count > 0 Then
							For Each article In articlesCvoOvin
								Dim artTarif = TarifArticle.Load(Me.DateValeur, article)
								If artTarif IsNot Nothing Then
									Me._MontantCvoOvinHT = artTarif.MontantUnitHT
									Exit For
								End If
							Next
						End If

						If articlesCvoCaprin.Count > 0 Then
							For Each article In articlesCvoCaprin
								Dim artTarif = TarifArticle.Load(Me.DateValeur, article)
								If artTarif IsNot Nothing Then
									Me._MontantCvoCaprinHT = artTarif.MontantUnitHT
									Exit For
								End If
							Next
						End If

						' Forfait tariffs are loaded for the first day of the type's campaign, not
						' for DateValeur.
						Me._TarifsForfaitCvo = TarifArticleCollection.LoadForfaitCIE(
						  Me.TypeCotisation.Campagne.PremierJour,
						  Me.TypeCotisation.Organisme
						  )

						' The flag is set only on this full path, which makes the rates final
						' until the flag is reset.
						Me._Loaded_MontantsCvoHT = True
					End If
				End If
			End If
		End Sub

		Public ReadOnly Property MontantCvoForfaitHT() As Decimal
			Get
				Me.LoadMontantsCvoHT()
				Return Me._MontantCvoForfaitHT
			End Get
		End Property

		Public ReadOnly Property MontantCvoBovinHT() As Decimal
			Get
				Me.LoadMontantsCvoHT()
				Return Me._MontantCvoBovinHT
			End Get
		End Property

		Public ReadOnly Property MontantCvoOvinHT() As Decimal
			Get
				Me.LoadMontantsCvoHT()
				Return Me._MontantCvoOvinHT
			End Get
		End Property

		Public ReadOnly Property MontantCvoCaprinHT() As Decimal
			Get
				Me.LoadMontantsCvoHT()
				Return Me._MontantCvoCaprinHT
			End Get
		End Property

		Public ReadOnly Property SimulationCvoBovinHT() As Decimal
			Get
				' Both bovine UBE counts are multiplied by the same bovine rate. For example,
				' UbeVache 10 and UbeAutreBovins 5 at a rate of 2.50 give 37.50.
				Return Me.UbeVache * Me.MontantCvoBovinHT +
					   Me.UbeAutreBovins * Me.MontantCvoBovinHT
			End Get
		End Property

		Public ReadOnly Property SimulationCvoOvinsHT() As Decimal
			Get
				Return Me.UbeOvinsReproducteurs * Me.MontantCvoOvinHT +
					   Me.UbeOvinsEngraissement * Me.MontantCvoOvinHT
			End Get
		End Property

		Public ReadOnly Property SimulationCvoCaprinsHT() As Decimal
			Get
				Return Me.UbeCaprinsReproducteurs * Me.MontantCvoCaprinHT +
					   Me.UbeCaprinsEngraissement * Me.MontantCvoCaprinHT
			End Get
		End Property

		Public ReadOnly Property SimulationCvoHT() As Decimal
			Get
				Return Me.SimulationCvoBovinHT +
					   Me.SimulationCvoOvinsHT +
					   Me.SimulationCvoCaprinsHT
			End Get
		End Property

		Public ReadOnly Property SimulationIsForfait As Boolean
			Get
				' Compares the simulated per-head total with the forfait amount. For example,
				' 37.50 against a forfait of 40 gives True. With no forfait tariff the forfait is
				' 0, so this is True only when the simulation is 0 or less.
				Return Me.SimulationCvoHT <= Me.MontantCvoForfaitHT
			End Get
		End Property

		Public ReadOnly Property LibelleSimulationCvoBovinHT() As String
			Get
				' Formats as currency with two decimals in the current culture. For example, 37.5
				' becomes "37,50 €" under fr-FR.
				Return Me.SimulationCvoBovinHT.ToString("C2", CultureInfo.CurrentCulture)
			End Get
		End Property

		Public ReadOnly Property LibelleSimulationCvoOvinsHT() As String
			Get
				Return Me.SimulationCvoOvinsHT.ToString("C2", CultureInfo.CurrentCulture)
			End Get
		End Property

		Public ReadOnly Property LibelleSimulationCvoCaprinsHT() As String
			Get
				Return Me.SimulationCvoCaprinsHT.ToString("C2", CultureInfo.CurrentCulture)
			End Get
		End Property

		Public ReadOnly Property LibelleSimulationCvoHT() As String
			Get
				Return Me.SimulationCvoHT.ToString("C2", CultureInfo.CurrentCulture)
			End Get
		End Property

		Private ReadOnly Property TarifsForfaitCvo() As TarifArticleCollection
			Get
				' Loads only when the flag is False. On the paths that leave the flag False, this
				' re-runs the loader on each read.
				If Not Me._Loaded_MontantsCvoHT Then
					' Si on n'a jamais chargé
					Me.LoadMontantsCvoHT()
				End If
				Return Me._TarifsForfaitCvo
			End Get
		End Property

#End Region

#Region " Modele Cotisation "

		''' <summary>
		''' Retourne le bon de cotisation.
		''' </summary>
		Public ReadOnly Property ModeleBonCotisation() As BonCotisation
			Get
				' Builds a new catalogue on every read, with no caching. Callers that read this
				' repeatedly pay for each lookup.
				Return CatalogueBonCotisation.NewInstance().GetBon(
				  Me.Organisme, Me.Annee, Me.CodeEspece, Me.CodeSousTypeCotisation
				)
			End Get
		End Property

#End Region

#Region " Méthodes "

		''' <summary>
		'''Pour fournir le Type de Cotisation quand on crée une cotisation à partir rien.
		''' </summary>
		Public Overloads Sub FillIfEmptyTypeCotisation(typeCotis As TypeCotisation)
			' Acts only when no type is set. The null argument is rejected only in that case, so
			' passing Nothing to a cotisation that already has a type is silently ignored.
			If Me.TypeCotisation Is Nothing Then
				If typeCotis Is Nothing Then
					Throw New System.ArgumentNullException("typeCotis")
				End If

				Me.OnPropertyChanging("TypeCotisation", "CodeTypeCotisation")
				' Only the code field is written. TypeCotisation is announced as changed alongside
				' CodeTypeCotisation.
				Me._CdTypeCotisation = typeCotis.IdTypeCotisation
				Me.OnPropertyChanged("TypeCotisation", "CodeTypeCotisation")
			End If
		End Sub

		''' <summary>
		''' Forces every lazy relation to load up front. The invoice is loaded before its editions
		''' because the editions are reached through _Facture, which is Nothing until
		''' LoadRelatedFacture runs.
		''' </summary>
		Public Sub LoadAllRelated()
			Me.LoadRelatedDetailVolailles()
			Me.LoadRelatedFacture()
			If Me._Facture IsNot Nothing Then
				Me._Facture.LoadRelatedEditions()
			End If
			Me.LoadRelatedTiers()
			Me.EvaluateCotisationValidee()
		End Sub

#Region " Load Related "

#Region " Cotisation CIEL "

		Protected Sub LoadRelatedBilanCvo(bRefreshBilan As Boolean)
			If Not Me._Loaded_BilanCvo Then
				' Lists every property derived from the bilan, so bindings refresh all CVO labels.
				' A new bilan-dependent property must be added here too.
				Dim prms() As String = {
				  "BilanCvo",
				  "HasCvo", "CvoTotal", "CvoNombreEspeces", "EspeceDictionary",
				  "CvoBovin", "LibelleCvoBovinUbe", "LibelleCvoBovinHT", "LibelleCvoBovinTva", "LibelleCvoBovinTtc", "LibelleCvoBovinNombrePieces",
				  "CvoForfaitBovin", "LibelleCvoForfaitBovinUbe", "LibelleCvoForfaitBovinHT", "LibelleCvoForfaitBovinTva", "LibelleCvoForfaitBovinTtc", "LibelleCvoForfaitBovinNombrePieces",
				  "CvoOvin", "LibelleCvoOvinUbe", "LibelleCvoOvinHT", "LibelleCvoOvinTva", "LibelleCvoOvinTtc", "LibelleCvoOvinNombrePieces",
				  "CvoCaprin", "LibelleCvoCaprinUbe", "LibelleCvoCaprinHT", "LibelleCvoCaprinTva", "LibelleCvoCaprinTtc", "LibelleCvoCaprinNombrePieces",
				  "CvoForfaitOC", "LibelleCvoForfaitOCUbe", "LibelleCvoForfaitOCHT", "LibelleCvoForfaitOCTva", "LibelleCvoForfaitOCTtc", "LibelleCvoForfaitOCNombrePieces",
				  "CvoOvinCaprin", "LibelleCvoOvinCaprinUbe", "LibelleCvoOvinCaprinHT", "LibelleCvoOvinCaprinTva", "LibelleCvoOvinCaprinTtc", "LibelleCvoOvinCaprinNombrePieces",
				  "CvoEquin", "LibelleCvoEquinUbe", "LibelleCvoEquinHT", "LibelleCvoEquinTva", "LibelleCvoEquinTtc", "LibelleCvoEquinNombrePieces",
				  "CvoVolaille", "LibelleCvoVolailleUbe", "LibelleCvoVolailleHT", "LibelleCvoVolailleTva", "LibelleCvoVolailleTtc", "LibelleCvoVolailleNombrePieces"
				}
				Me.OnPropertyChanging(prms)
				Me._BilanCvo = BilanCvoCotisation.Load(Me.IdComplementCotisation)

				' When no stored bilan exists, a new one is built from this cotisation.
				' bRefreshBilan applies only to a stored bilan, which then takes in this
				' cotisation's current data.
				If Me._BilanCvo Is Nothing Then
					Me._BilanCvo = New BilanCvoCotisation(Me)
				ElseIf bRefreshBilan Then
					Me._BilanCvo.IntegerModificationCotisation(Me)
				End If

				' The flag is set before the Changed notifications, so handlers that read bilan
				' properties do not trigger a reload.
				Me._Loaded_BilanCvo = True

				' The bilan's IsDirty chooses the notification: a modified bilan goes through
				' OnPropertyChanged, an unmodified one through OnPropertyChangedWithKeepDatastate.
				If CType(Me._BilanCvo, BaseBilanCvo).IsDirty Then
					Me.OnPropertyChanged(prms)
				Else
					Me.OnPropertyChangedWithKeepDatastate(prms)
				End If
			End If
		End Sub

#End Region

#Region " Partie Bordereau Transfert Dette Atm "

		''' <summary>
		''' Chargement lié du bordereau de transfert de dette Atm
		''' </summary>

		Private Sub LoadRelatedBordereauTransDetteATM()
			If Not Me._Loaded_BordereauTransDetteATM Then
				' A code of 0 means no bordereau, so nothing is loaded. Otherwise the bordereau is
				' loaded once and kept until the flag is reset.
				Me._BordereauTransDetteATM = If(Me.CodeBordereauTransDetteAtm = 0, Nothing,
				  BordereauTransDetteAtm.Load(Me.CodeBordereauTransDetteAtm)
				)
				Me._Loaded_BordereauTransDetteATM = True
			End If
		End Sub

#End Region

#Region " Partie Cotisation Transfert ATM "

		''' <summary>
		'''  Chargement lié de la cotisation de transfert Atm
		''' </summary>
		Private Sub LoadRelatedCotisationTrfATM()
			If Not Me._Loaded_CotisationTrfATM Then
				' Same pattern for the linked transfer cotisation: code 0 means none, and the
				' target is another Cotisation loaded by its code.
				Me._CotisationTrfATM = If(Me.CodeCotisationTransfertAtm = 0, Nothing,
				  Cotisation.Load(Me.CodeCotisationTransfertAtm)
				)
				Me._Loaded_CotisationTrfATM = True
			End If
		End Sub

#End Region

		Private Sub LoadRelatedDetailVolailles()
			If Not Me._Loaded_DetailVolailles Then
				Me.OnPropertyChanging("DetailVolailles")

				' Detaches the handler from the previous collection before replacing it, so the
				' discarded collection stops raising HandleSubCollectionsListChanged.
				If Me._DetailVolailles IsNot Nothing Then
					RemoveHandler Me._DetailVolailles.ListChanged, AddressOf HandleSubCollectionsListChanged
				End If

				Me._DetailVolailles = DetailCotisationVolailleCollection.Load(Me.IdComplementCotisation)

				' Falls back to an empty collection, which keeps DetailVolailles from returning
				' Nothing and lets the handler attach.
				If Me._DetailVolailles Is Nothing Then
					Me._DetailVolailles = DetailCotisationVolailleCollection.NewInstance()
				End If

				AddHandler Me._DetailVolailles.ListChanged, AddressOf HandleSubCollectionsListChanged

				Me._Loaded_DetailVolailles = True
				Me.OnPropertyChangedWithKeepDatastate("DetailVolailles")
			End If
		End Sub

		''' <summary>
		''' Load the Tiers related to this cotisation.
		''' </summary>
		Private Sub LoadRelatedTiers()
			If Not Me._Loaded_Tiers Then
				Me.OnPropertyChanging("Tiers", "AdresseCourrierFormatted", "AdresseFacturationFormatted", "CiviliteTiers", "NomTiers", "NomCompletTiers", "CommuneTiers", "IdentifiantTiers")

				' Without a tiers number, _Tiers stays Nothing and the code falls through to the
				' final block. There nothing changes, because the number is already Nothing.
				If Me._NumeroTiers Is Nothing Then
					Me._Tiers = Nothing

				ElseIf Not Me._NumeroTiers.IsValid Then
					Me._Tiers = Nothing
					Me._Loaded_Tiers = True
					Me.OnPropertyChangedWithKeepDatastate("Tiers", "AdresseCourrierFormatted", "AdresseFacturationFormatted", "CiviliteTiers", "NomTiers", "NomCompletTiers", "CommuneTiers", "IdentifiantTiers")
					Exit Sub

				Else
					' A Cheptel is first looked up as it stood at the value date. If none is
					' found, or the holder differs, it is reloaded by number, type and holder
					' number without a date.
					If Me._NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
						Dim tmpTiers = Tiers.LoadTiers(
						  Me._NumeroTiers,
						  Me._DtValeur
						)

						If tmpTiers Is Nothing OrElse tmpTiers.NumeroTiers.NumeroDetenteur <> Me._NumeroTiers.NumeroDetenteur Then
							Me._Tiers = Tiers.LoadTiers(
							  New IdentifiantTiers(Me._NumeroTiers.Numero, Me._NumeroTiers.TypeTiers, Me._NumeroTiers.NumeroDetenteur)
							)
						Else
							Me._Tiers = tmpTiers
						End If

						' As a last resort, the user is warned and the tiers is loaded by number
						' and type only. The warning appears once per load because the flag is set
						' afterwards.
						If Me._Tiers Is Nothing Then
							UserMessage.MessageWarning("Cheptel non actif à la date de cotisation !",
							  "Le cheptel {0} n'est plus actif à la date de la cotisation n°{1}, à savoir le {2}. C'est le dernier tiers connu qui va être chargé !",
							  Me._NumeroTiers.ToString(), Me.IdComplementCotisation, Me._DtValeur.ToShortDateString()
							)
							Me._Tiers = Tiers.LoadTiers(
							  New IdentifiantTiers(Me._NumeroTiers.Numero, Me._NumeroTiers.TypeTiers)
							)
						End If
					Else
						' Other tiers types are loaded by number and type only, with no date.
						Me._Tiers = Tiers.LoadTiers(
						  New IdentifiantTiers(Me._NumeroTiers.Numero, Me._NumeroTiers.TypeTiers)
						)
					End If
				End If

				' Afterwards, the stored number is synchronised with the outcome. It is cleared
				' when no tiers was found, or replaced by the loaded tiers' own number when the
				' two differ, each change with its own notification.
				If Me._Tiers Is Nothing Then
					If Not Object.Equals(Me._NumeroTiers, Nothing) Then
						Me.OnPropertyChanging("NumeroTiers")
						Me._NumeroTiers = Nothing
						Me.OnPropertyChanged("NumeroTiers")
					End If
				Else
					If Not Object.Equals(Me._NumeroTiers, Me._Tiers.NumeroTiers) Then
						Me.OnPropertyChanging("NumeroTiers")
						Me._NumeroTiers = Me._Tiers.NumeroTiers
						Me.OnPropertyChanged("NumeroTiers")
					End If
				End If

				' Setting the flag makes later Tiers reads return the cached value, including a
				' Nothing result.
				Me._Loaded_Tiers = True
				Me.OnPropertyChangedWithKeepDatastate("Tiers", "AdresseCourrierFormatted", "AdresseFacturationFormatted", "CiviliteTiers", "NomTiers", "NomCompletTiers", "CommuneTiers", "IdentifiantTiers")
			End If
		End Sub

#End Region

#End Region

	End Class

End Namespace
