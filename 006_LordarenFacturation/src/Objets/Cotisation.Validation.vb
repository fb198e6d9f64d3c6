' Validates a cotisation before it is saved, deletes it together with its dependent records, and
' exposes formatted labels and mapped properties for display and editing. OnValidating runs its
' checks in a fixed order. The first failure shows one warning, sets e.Validated to False and
' stops. On an update it finally resynchronises the attached invoice. Delete clears the linked
' invoice, poultry details and CVO bilan before handing over to the base entity. The property
' setters raise change notifications for every dependent property and reset or recompute shared
' state: the tiers load flag, the UBE values tied to the year, and the article dictionary tied to
' the invoice type and category.
#Region " Imports "

Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.MessageAux
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core

#End Region 'Imports

Namespace Objets

Partial Public Class Cotisation
    Inherits Lordaren.Core.Objets.BaseLordarenUpdatableDataEntity
    Implements ITiersInformation, ICopyable(Of Cotisation), IFactureEntity, IElementTransfertDetteAtm, IScinderCvo

#Region " Interface ICopyable "

#End Region 'Interface ICopyable

#Region " Interface IFactureEntity "

#End Region 'Interface IFactureEntity

#Region " Interface ITiersInformation "

#End Region 'Interface ITiersInformation

#Region " Interface IScinderCvo "

#End Region 'Interface IScinderCvo

#Region " Interface IElementTransfertDetteAtm "

#End Region 'Interface IElementTransfertDetteAtm

#Region " Fonctions partagées "

#End Region 'Fonctions partagées

#Region " Validation "

    ''' <summary>
    ''' Each check below follows the same pattern: show one warning, mark the event as not validated
    ''' and leave, so the user only ever sees the first problem found. Later checks may rely on
    ''' earlier ones, for example TypeCotisation is dereferenced only after check 6 has ruled out
    ''' Nothing.
    ''' </summary>
    Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
        ' A missing argument is a programming error rather than a validation failure, so it throws
        ' instead of warning.
        If e Is Nothing Then Throw New ArgumentNullException("e")
        MyBase.OnValidating(e)

        ' 1. Tiers
        If Me.Tiers Is Nothing Then
            ' Without a tiers nothing else can be checked meaningfully, so this is the first gate.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le tiers n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        ' A tiers of type cheptel must carry a holder number. Both a Nothing and an empty
        ' NumeroDetenteur fail, because IsNullOrEmpty covers both.
        If _NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel And String.IsNullOrEmpty(_NumeroTiers.NumeroDetenteur) Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Un numéro de détenteur doit être associé à un tiers de type cheptel !")
            e.Validated = False
            Exit Sub
        End If

        ' 2. Année
        If _Annee Is Nothing Then
            ' The year drives CodeAnnee, LibelleAnnee and the UBE initialisation done by the Annee
            ' setters, so it must be present.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'année de la cotisation n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        ' 3. Organisme
        If Me.Organisme Is Nothing Then
            ' The issuing organism is read through the base-class Organisme property that this
            ' class only forwards to.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'organisme émetteur de la cotisation n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        ' 4. Organisme prestation (Financier)
        If Me.OrganismePrestation Is Nothing Then
            ' The service organism is checked separately from the issuing organism; both must be
            ' set.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'organisme de prestation de la cotisation n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        ' The null guard repeats the check just above, so at this point only HasComptabilite
        ' decides. A service organism without accounting is reported as invalid input rather than
        ' incomplete input.
        If Not Me.OrganismePrestation Is Nothing AndAlso Not Me.OrganismePrestation.HasComptabilite Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "L'organisme de prestation rattaché à cette cotisation n'est pas valide car il n'a pas de comptabilité définie !")
            e.Validated = False
            Exit Sub
        End If

        ' 5. Type facture
        If String.IsNullOrEmpty(_TypeFacture) Then
            ' The TypeFacture setter turns "R" and any code missing from TypeFactureDictionary
            ' into an empty string. For example, assigning "X" when "X" is not in the dictionary
            ' stores "", and the cotisation is then rejected here as having no invoice type.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de facture de la cotisation n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        ' 6. Type
        If Me.TypeCotisation Is Nothing Then
            ' TypeCotisation must be set here, because checks 10 and 11 read its CodeEspece and
            ' HasEspeceBovins without a further null test.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "Le type de la cotisation n'est pas défini !")
            e.Validated = False
            Exit Sub
        End If

        ' 7. Prestation
        If Me.Prestation Is Nothing Then
            ' The service (Prestation) is mandatory, like the other reference fields above.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La prestation de cette cotisation n'est pas définie !")
            e.Validated = False
            Exit Sub
        End If

        ' 8. Date de création
        If _DtCreation = Nothing Then
            ' Comparing a Date to Nothing in VB tests for the default Date value, so an unset
            ' creation date fails here.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de création de la cotisation n'est pas définie !")
            e.Validated = False
            Exit Sub
        End If

        ' 9. Date de valeur
        If _DtValeur = Nothing Then
            ' Same default-date test as for the creation date.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "La date de valeur de la cotisation n'est pas définie !")
            e.Validated = False
            Exit Sub
        End If

        ' A value date may equal the creation date but not follow it. Creation on 10 March with
        ' value on 11 March is rejected; value on 10 March or earlier passes.
        If _DtValeur > _DtCreation Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La date de valeur de la cotisation ne peut pas être supérieure à la date de saisie !")
            e.Validated = False
            Exit Sub
        End If

        ' 10. Bovins  - Livre des bovins
        If (_NbBovins = 0 Or _DtEditLivreBovin = Nothing Or _NbPagesLivreBovin = 0) And
           Me.TypeCotisation.CodeEspece = "BO" And _AvecNbBovins And _ModeNbBovins = "LB" Then
            ' This check applies only to a cotisation whose type has species code "BO", has the
            ' cattle count enabled, and uses mode "LB". It fails if the cattle count is zero, the
            ' book edit date is unset or the page count is zero. For example, 40 cattle with a
            ' book date but 0 pages is rejected. The non-short-circuit And/Or evaluate every
            ' operand.
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Les informations concernant le livre des bovins de cette cotisation bovine sont incomplètes ou non valides !")
            e.Validated = False
            Exit Sub
        End If

        ' 11 Suivi Qualite
        If _NbBovins = 0 And Me.TypeCotisation.HasEspeceBovins And _AvecNbBovins And _ModeNbBovins = "SQ" Then
            ' The "SQ" mode tests HasEspeceBovins rather than the exact "BO" code. It only
            ' requires a non-zero cattle count; the book date and page count are not needed.
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Les informations concernant le Suivi Qualité APCA utilisé pour cette cotisation bovine sont incomplètes ou non valides !")
            e.Validated = False
            Exit Sub
        End If

        ' 12. Service(s) optionnel(s)
        If _AvecAboNotifElec Then
            ' When the electronic-notification option is on, at least one of the five service
            ' flags must be set. All five False is the only failing combination.
            If Not _EstAboEstElevageBovin And
                Not _EstAboEstElevageOvin And
                Not _EstAboSiteNeutreBovin And
                Not _EstAboSiteNeutreOvin And
                Not _EstAboFTP Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Auncun type de service de notification électronique n'est défini pour cette cotisation avec forfait notification électronique !")
                e.Validated = False
                Exit Sub
            End If
        End If

        'Remise
        If _AvecRemise And _QuantiteRemise = 0 Then
            ' A discount option with a zero quantity is rejected. The quantity is only checked
            ' when the option flag is set.
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune quantité de remise n'est définie pour cette cotisation avec remise exceptionelle !")
            e.Validated = False
            Exit Sub
        End If

        'Nombre docs circulation
        If _AvecDocCircOC And _NbDocCircOC = 0 Then
            ' Each "Avec…" flag in this block makes its matching count mandatory. With the flag
            ' off, a zero count is accepted.
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucun nombre de documents de circulation saisis n'est défini pour cette cotisation avec facturation des documents de circulation ovins/caprins !")
            e.Validated = False
            Exit Sub
        End If

        If _AvecCaisseCoupDurVolaille And _NbCaisseCoupDurVolaille = 0 Then
            ' Same flag-plus-count rule for the poultry hardship fund quantity.
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune quantité 'Caisse Coup Dur Volaille' n'est définie pour cette cotisation avec caisse 'Coup Dur Volaille' !")
            e.Validated = False
            Exit Sub
        End If

        If _AvecFactMouvements And _NbMvtPapier = 0 Then
            ' Same rule for paper movements when movement invoicing is on.
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune quantité 'Nb. mouvements papier' n'est définie pour cette cotisation avec facturation des mouvements !")
            e.Validated = False
            Exit Sub
        End If

        'Boucles a la naissance
        If _AvecFactBouclesNaisBov And Me.NombreBouclesNaissanceBovins = 0 Then
            ' The birth-tag count comes from the NombreBouclesNaissanceBovins property rather than
            ' a field, so any derivation it performs applies here.
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune quantité 'Nb. boucles de naissance (N98 et N10)' n'est définie pour cette cotisation avec facturation des boucles de naissance (N98 + N10) !")
            e.Validated = False
            Exit Sub
        End If

        ' N10 tags are counted as the FDX field plus the HDX property. For example, 0 FDX and 0
        ' HDX fails, while 3 FDX and 0 HDX passes.
        If _AvecFactBouclesN10 And (_NbBouclesN10FDX + Me.NombreBouclesN10Hdx) = 0 Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune quantité 'Nb. boucles N10 (HDX + FDX)' n'est définie pour cette cotisation avec facturation des boucles N10 !")
            e.Validated = False
            Exit Sub
        End If

        ' N98 tags use a single stored count.
        If _AvecFactBouclesN98 And _NbBouclesN98 = 0 Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune quantité 'Nb. boucles N98' n'est définie pour cette cotisation avec facturation des boucles N98 !")
            e.Validated = False
            Exit Sub
        End If

        ' R2 tags as a whole (conventional and electronic) are read through the NombreBouclesR2
        ' property.
        If _AvecFactBouclesR2 And NombreBouclesR2 = 0 Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune quantité 'Nb. boucles R2 (conv. et élec.)' n'est définie pour cette cotisation avec facturation des boucles R2 (conv. et élec) !")
            e.Validated = False
            Exit Sub
        End If

        ' Electronic R2 tags are summed the same way as N10: FDX field plus HDX property must be
        ' non-zero.
        If _AvecFactBouclesR2Elec And (_NbBouclesR2FDX + Me.NombreBouclesR2Hdx) = 0 Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune quantité 'Nb. boucles R2 (HDX + FDX)' n'est définie pour cette cotisation avec facturation des boucles R2 électroniques !")
            e.Validated = False
            Exit Sub
        End If

        ' Conventional R2 tags have their own stored count, checked only when that billing flag is
        ' set.
        If _AvecFactBouclesR2Conv And _NbBouclesR2Conv = 0 Then
            UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "Aucune quantité 'Nb. boucles R2 conventionnelles' n'est définie pour cette cotisation avec facturation des boucles R2 conventionnelles !")
            e.Validated = False
            Exit Sub
        End If

        If String.IsNullOrEmpty(_EspeceRegroupement) Then
            ' A missing regrouping species is reported as incomplete input, like the mandatory
            ' fields at the top, not as invalid input.
            UserMessage.MessageWarning(Me.WarnTitleSaisieIncomplete, "L'espèce de regroupement n'est pas définie !")
            e.Validated = False
            Exit Sub
        End If

        ' Invoice synchronisation only happens for an entity already in the Update state, and only
        ' after every field check has passed.
        If Me.DataState = GallaTor.Objets.Core.DataState.Update Then
            ' The inline If calls only one branch: InternalRegenererFacture(False, True) in
            ' special mode, otherwise RegenererFacture. Because And does not short-circuit, the
            ' regeneration is attempted even when _LockRegenererFacture is set. A False result
            ' then blocks validation only while the lock flag is off.
            If Not If(_ModeSpecial, Me.InternalRegenererFacture(False, True), Me.RegenererFacture) And Not _LockRegenererFacture Then
                UserMessage.MessageWarning(Me.WarnTitleSaisieNonValide, "La synchronisation de la facture rattachée ne s'est pas déroulée correctement !")
                ' This is the last check, so no Exit Sub is needed.
                e.Validated = False
            End If
        End If
    End Sub 'OnValidating

#End Region 'Validation

#Region " Méthodes de modification partielle "

    ''' <summary>
    ''' Deletion proceeds in order: attached invoice, poultry details, CVO bilan, then the base
    ''' entity. The first step that refuses returns False and the remaining steps are not attempted.
    ''' </summary>
    Public Overrides Function Delete() As Boolean

        ' The title embeds the primary key, formatted with the invariant culture, so the warning
        ' identifies the record.
        Dim titre As String = "ComplementCotisation - Suppression non autorisée [ID: {0}]".ToFormatInvariant(Me.IdComplementCotisation)

        If Not (_Facture Is Nothing) Then

            ' A CVO debt already transferred to the ATM blocks deletion outright. The loaded flag
            ' is cleared before LoadRelatedFacture so that the related invoice is loaded again
            ' after the refusal.
            If Me.HasDetteCvoTransfereAtm Then
                UserMessage.MessageWarning(titre, "La suppression de cette cotisation n'est pas autorisée car la C.V.O a été transférée à l'A.T.M !")
                _Loaded_Facture = False
                Me.LoadRelatedFacture()
                Return False
            ElseIf Not _Facture.DeleteWithComplementCotisation(Me) Then
                UserMessage.MessageWarning(titre, "La suppression de cette cotisation n'est pas autorisée car il est associé à des éléments de facturation non supprimables !")
                _Loaded_Facture = False
                Me.LoadRelatedFacture()
                Return False
            End If

        End If

        ' AndAlso ensures DeleteAll is only called when a poultry detail collection exists. A
        ' missing collection does not block deletion.
        If Not Me.DetailVolailles Is Nothing AndAlso
           Not Me.DetailVolailles.DeleteAll() Then
            Return False
        End If

        ' A bilan already in the Delete state is skipped so it is not deleted a second time. Any
        ' other bilan must accept deletion for the cotisation to be deleted.
        If Not Me.BilanCvo Is Nothing AndAlso
           Me.BilanCvo.DataState <> GallaTor.Objets.Core.DataState.Delete AndAlso
           Not Me.BilanCvo.Delete Then
            Return False
        End If

        ' The base deletion runs only once all dependent records have been handled.
        Return MyBase.Delete

    End Function 'Delete

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
        Get
            ' The business identity is the database primary key rendered as an invariant number
            ' string.
            Return IdComplementCotisation.ToNumberInvariantString()
        End Get
    End Property 'IdentiteEntiteMetier

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            ' A constant type name, paired with IdentiteEntiteMetier to label this entity.
            Return "Cotisation"
        End Get
    End Property 'TypeEntiteMetier

#End Region 'Méthodes de modification partielle

#Region " Property Formattée "

    ' Calculs pour affichage détaillé dans onglet "Projection calcul"
    Public ReadOnly Property LibelleCvoBovinHT() As String
        Get
            ' Every CVO label below follows this shape and returns an empty string when its CVO
            ' group is Nothing, so display grids never fail on a missing group. Amounts use
            ' currency format with 2 decimals, piece counts a fixed format with 0 decimals, and
            ' UBE totals a number format with 2 decimals.
            If Not Me.CvoBovin Is Nothing Then
                Return Me.CvoBovin.HT.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoBovinHT

    Public ReadOnly Property LibelleCvoBovinTva() As String
        Get
            If Not Me.CvoBovin Is Nothing Then
                Return Me.CvoBovin.Tva.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoBovinTva

    Public ReadOnly Property LibelleCvoBovinTtc() As String
        Get
            If Not Me.CvoBovin Is Nothing Then
                Return Me.CvoBovin.Ttc.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoBovinTtc

    Public ReadOnly Property LibelleCvoBovinNombrePieces() As String
        Get
            If Not Me.CvoBovin Is Nothing Then
                Return Me.CvoBovin.NombrePieces.ToNumberFixedString(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoBovinNombrePieces

    Public ReadOnly Property LibelleCvoBovinUbe() As String
        Get
            If Not Me.CvoBovin Is Nothing Then
                Return Me.CvoBovin.TotalUbe.ToNumberString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoBovinUbe

    Public ReadOnly Property LibelleCvoForfaitBovinHT() As String
        Get
            ' Flat-rate cattle CVO, formatted like the per-head cattle labels.
            If Not Me.CvoForfaitBovin Is Nothing Then
                Return Me.CvoForfaitBovin.HT.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitBovinHT

    Public ReadOnly Property LibelleCvoForfaitBovinTva() As String
        Get
            If Not Me.CvoForfaitBovin Is Nothing Then
                Return Me.CvoForfaitBovin.Tva.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitBovinTva

    Public ReadOnly Property LibelleCvoForfaitBovinTtc() As String
        Get
            If Not Me.CvoForfaitBovin Is Nothing Then
                Return Me.CvoForfaitBovin.Ttc.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitBovinTtc

    Public ReadOnly Property LibelleCvoForfaitBovinNombrePieces() As String
        Get
            If Not Me.CvoForfaitBovin Is Nothing Then
                Return Me.CvoForfaitBovin.NombrePieces.ToNumberFixedString(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitBovinNombrePieces

    Public ReadOnly Property LibelleCvoForfaitBovinUbe() As String
        Get
            If Not Me.CvoForfaitBovin Is Nothing Then
                Return Me.CvoForfaitBovin.TotalUbe.ToNumberString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitBovinUbe

    Public ReadOnly Property LibelleCvoOvinHT() As String
        Get
            ' Sheep CVO group; same empty-when-Nothing rule.
            If Not Me.CvoOvin Is Nothing Then
                Return Me.CvoOvin.HT.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinHT

    Public ReadOnly Property LibelleCvoOvinTva() As String
        Get
            If Not Me.CvoOvin Is Nothing Then
                Return Me.CvoOvin.Tva.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinTva

    Public ReadOnly Property LibelleCvoOvinTtc() As String
        Get
            If Not Me.CvoOvin Is Nothing Then
                Return Me.CvoOvin.Ttc.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinTtc

    Public ReadOnly Property LibelleCvoOvinNombrePieces() As String
        Get
            If Not Me.CvoOvin Is Nothing Then
                Return Me.CvoOvin.NombrePieces.ToNumberFixedString(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinNombrePieces

    Public ReadOnly Property LibelleCvoOvinUbe() As String
        Get
            If Not Me.CvoOvin Is Nothing Then
                Return Me.CvoOvin.TotalUbe.ToNumberString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinUbe

    Public ReadOnly Property LibelleCvoCaprinHT() As String
        Get
            ' Goat CVO group; same formatting rules.
            If Not Me.CvoCaprin Is Nothing Then
                Return Me.CvoCaprin.HT.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoCaprinHT

    Public ReadOnly Property LibelleCvoCaprinTva() As String
        Get
            If Not Me.CvoCaprin Is Nothing Then
                Return Me.CvoCaprin.Tva.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoCaprinTva

    Public ReadOnly Property LibelleCvoCaprinTtc() As String
        Get
            If Not Me.CvoCaprin Is Nothing Then
                Return Me.CvoCaprin.Ttc.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoCaprinTtc

    Public ReadOnly Property LibelleCvoCaprinNombrePieces() As String
        Get
            If Not Me.CvoCaprin Is Nothing Then
                Return Me.CvoCaprin.NombrePieces.ToNumberFixedString(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoCaprinNombrePieces

    Public ReadOnly Property LibelleCvoCaprinUbe() As String
        Get
            If Not Me.CvoCaprin Is Nothing Then
                Return Me.CvoCaprin.TotalUbe.ToNumberString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoCaprinUbe

    Public ReadOnly Property LibelleCvoForfaitOCHT() As String
        Get
            ' Flat-rate sheep/goat CVO group.
            If Not Me.CvoForfaitOC Is Nothing Then
                Return Me.CvoForfaitOC.HT.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitOCHT

    Public ReadOnly Property LibelleCvoForfaitOCTva() As String
        Get
            If Not Me.CvoForfaitOC Is Nothing Then
                Return Me.CvoForfaitOC.Tva.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitOCTva

    Public ReadOnly Property LibelleCvoForfaitOCTtc() As String
        Get
            If Not Me.CvoForfaitOC Is Nothing Then
                Return Me.CvoForfaitOC.Ttc.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitOCTtc

    Public ReadOnly Property LibelleCvoForfaitOCNombrePieces() As String
        Get
            If Not Me.CvoForfaitOC Is Nothing Then
                Return Me.CvoForfaitOC.NombrePieces.ToNumberFixedString(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitOCNombrePieces

    Public ReadOnly Property LibelleCvoForfaitOCUbe() As String
        Get
            If Not Me.CvoForfaitOC Is Nothing Then
                Return Me.CvoForfaitOC.TotalUbe.ToNumberString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoForfaitOCUbe

    Public ReadOnly Property LibelleCvoOvinCaprinHT() As String
        Get
            ' Combined sheep/goat CVO group, separate from the individual sheep and goat groups.
            If Not Me.CvoOvinCaprin Is Nothing Then
                Return Me.CvoOvinCaprin.HT.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinCaprinHT

    Public ReadOnly Property LibelleCvoOvinCaprinTva() As String
        Get
            If Not Me.CvoOvinCaprin Is Nothing Then
                Return Me.CvoOvinCaprin.Tva.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinCaprinTva

    Public ReadOnly Property LibelleCvoOvinCaprinTtc() As String
        Get
            If Not Me.CvoOvinCaprin Is Nothing Then
                Return Me.CvoOvinCaprin.Ttc.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinCaprinTtc

    Public ReadOnly Property LibelleCvoOvinCaprinNombrePieces() As String
        Get
            If Not Me.CvoOvinCaprin Is Nothing Then
                Return Me.CvoOvinCaprin.NombrePieces.ToNumberFixedString(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinCaprinNombrePieces

    Public ReadOnly Property LibelleCvoOvinCaprinUbe() As String
        Get
            If Not Me.CvoOvinCaprin Is Nothing Then
                Return Me.CvoOvinCaprin.TotalUbe.ToNumberString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoOvinCaprinUbe

    Public ReadOnly Property LibelleCvoEquinHT() As String
        Get
            ' Horse CVO group.
            If Not Me.CvoEquin Is Nothing Then
                Return Me.CvoEquin.HT.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoEquinHT

    Public ReadOnly Property LibelleCvoEquinTva() As String
        Get
            If Not Me.CvoEquin Is Nothing Then
                Return Me.CvoEquin.Tva.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoEquinTva

    Public ReadOnly Property LibelleCvoEquinTtc() As String
        Get
            If Not Me.CvoEquin Is Nothing Then
                Return Me.CvoEquin.Ttc.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoEquinTtc

    Public ReadOnly Property LibelleCvoEquinNombrePieces() As String
        Get
            If Not Me.CvoEquin Is Nothing Then
                Return Me.CvoEquin.NombrePieces.ToNumberFixedString(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoEquinNombrePieces

    Public ReadOnly Property LibelleCvoEquinUbe() As String
        Get
            If Not Me.CvoEquin Is Nothing Then
                Return Me.CvoEquin.TotalUbe.ToNumberString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoEquinUbe

    Public ReadOnly Property LibelleCvoVolailleHT() As String
        Get
            ' Poultry CVO group.
            If Not Me.CvoVolaille Is Nothing Then
                Return Me.CvoVolaille.HT.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoVolailleHT

    Public ReadOnly Property LibelleCvoVolailleTva() As String
        Get
            If Not Me.CvoVolaille Is Nothing Then
                Return Me.CvoVolaille.Tva.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoVolailleTva

    Public ReadOnly Property LibelleCvoVolailleTtc() As String
        Get
            If Not Me.CvoVolaille Is Nothing Then
                Return Me.CvoVolaille.Ttc.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoVolailleTtc

    Public ReadOnly Property LibelleCvoVolailleNombrePieces() As String
        Get
            If Not Me.CvoVolaille Is Nothing Then
                Return Me.CvoVolaille.NombrePieces.ToNumberFixedString(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoVolailleNombrePieces

    Public ReadOnly Property LibelleCvoVolailleUbe() As String
        Get
            If Not Me.CvoVolaille Is Nothing Then
                Return Me.CvoVolaille.TotalUbe.ToNumberString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoVolailleUbe

    Public ReadOnly Property LibelleCvoTotalHT() As String
        Get
            ' Overall CVO total, read from its own CvoTotal group rather than summed here.
            If Not Me.CvoTotal Is Nothing Then
                Return Me.CvoTotal.HT.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoTotalHT

    Public ReadOnly Property LibelleCvoTotalTva() As String
        Get
            If Not Me.CvoTotal Is Nothing Then
                Return Me.CvoTotal.Tva.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoTotalTva

    Public ReadOnly Property LibelleCvoTotalTtc() As String
        Get
            If Not Me.CvoTotal Is Nothing Then
                Return Me.CvoTotal.Ttc.ToCurrencyString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoTotalTtc

    Public ReadOnly Property LibelleCvoTotalNombrePieces() As String
        Get
            If Not Me.CvoTotal Is Nothing Then
                Return Me.CvoTotal.NombrePieces.ToNumberFixedString(0)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoTotalNombrePieces

    Public ReadOnly Property LibelleCvoTotalUbe() As String
        Get
            If Not Me.CvoTotal Is Nothing Then
                Return Me.CvoTotal.TotalUbe.ToNumberString(2)
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleCvoTotalUbe

    'Forfait
    Public ReadOnly Property LibelleMontantCvoForfaitHT() As String
        Get
            ' Unlike the group labels above, this one has no null guard and always formats
            ' MontantCvoForfaitHT.
            Return Me.MontantCvoForfaitHT.ToCurrencyString(2)
        End Get
    End Property ' LibelleMontantCvoForfaitHT

' Property Formattée
#End Region

#Region " Property Hors Base "

    ''' <summary>Valeur en UBE des catégories de bovins reproductrice</summary>
    Public ReadOnly Property ValeurUbeVache() As Decimal
        Get
            ' The UBE values are read-only from outside and return their backing fields unchanged.
            Return _ValeurUbeVache
        End Get
    End Property 'ValeurUbeVache

    ''' <summary>Valeur en UBE des catégories de bovins non reproductrice</summary>
    Public ReadOnly Property ValeurUbeAutreBovin() As Decimal
        Get
            Return _ValeurUbeAutreBovin
        End Get
    End Property 'ValeurUbeAutreBovin

    ''' <summary>Valeur en UBE des catégories d'ovins reproductrice</summary>
    Public ReadOnly Property ValeurUbeOvinRepro() As Decimal
        Get
            Return _ValeurUbeOvinRepro
        End Get
    End Property 'ValeurUbeOvinRepro

    ''' <summary>Valeur en UBE des catégories d'ovins non reproductrice</summary>
    Public ReadOnly Property ValeurUbeOvinEngrais() As Decimal
        Get
            Return _ValeurUbeOvinEngrais
        End Get
    End Property 'ValeurUbeOvinEngrais

    ''' <summary>Valeur en UBE des catégories de caprins reproductrice</summary>
    Public ReadOnly Property ValeurUbeCaprinRepro() As Decimal
        Get
            Return _ValeurUbeCaprinRepro
        End Get
    End Property 'ValeurUbeCaprinRepro

    ''' <summary>Valeur en UBE des catégories de caprins non reproductrice</summary>
    Public ReadOnly Property ValeurUbeCaprinEngrais() As Decimal
        Get
            Return _ValeurUbeCaprinEngrais
        End Get
    End Property 'ValeurUbeCaprinEngrais

#End Region 'Property Hors Base

#Region "Proxy Mapped PrimaryKey"

    Public ReadOnly Property IdComplementCotisation() As Integer
        Get
            ' The key is converted with CInt, so a primary key value that cannot convert to
            ' Integer throws here.
            Return CInt(Me.DatabasePrimaryKeyValue)
        End Get
    End Property 'IdComplementCotisation

#End Region 'Proxy Mapped PrimaryKey

#Region "Proxy Mapped Properties"

    Public Property NumeroTiers() As IdentifiantTiers Implements IFactureEntity.NumeroTiers

        Get
            Return _NumeroTiers
        End Get

        Set(value As IdentifiantTiers)
            ' Object.Equals handles Nothing on either side, so assigning an equal identifier
            ' raises no notifications.
            If Not Object.Equals(_NumeroTiers, value) Then
                ' Every label derived from the tiers is announced as changing, so bound views
                ' refresh them all together.
                OnPropertyChanging("Tiers", "NumeroTiers",
                                   "AdresseCourrierFormatted", "AdresseFacturationFormatted",
                                   "DenominationTiers", "DenominationCourteTiers",
                                   "CommuneTiers", "IdentifiantTiers", "Departement")
                _NumeroTiers = value
                ' Clearing the loaded flag makes Tiers be resolved again for the new number
                ' instead of returning the previous tiers.
                _Loaded_Tiers = False
                OnPropertyChanged("Tiers", "NumeroTiers",
                                  "AdresseCourrierFormatted", "AdresseFacturationFormatted",
                                  "DenominationTiers", "DenominationCourteTiers",
                                  "CommuneTiers", "IdentifiantTiers", "Departement")
            End If
        End Set

    End Property 'NumeroTiers

    Public Property Annee() As Annee

        Get
            Return _Annee
        End Get

        Set(value As Annee)
            ' Year objects are compared with Object.Equals, so an equal year leaves the UBE values
            ' untouched.
            If Not Object.Equals(_Annee, value) Then
                OnPropertyChanging("Annee", "CodeAnnee", "LibelleAnnee")
                _Annee = value
                ' InitUbe runs after the new year is stored and before PropertyChanged, so
                ' listeners see UBE values that match the new year.
                InitUbe()
                OnPropertyChanged("Annee", "CodeAnnee", "LibelleAnnee")
            End If
        End Set

    End Property 'Annee

    ' Propriété Exportée
    Public Property CodeAnnee() As String

        Get
            ' The exported code is the two-digit notation, or empty when no year is set.
            Return If(_Annee Is Nothing, String.Empty, _Annee.Notation2Chiffres)
        End Get

        Set(value As String)
            ' The comparison uses the current two-digit code. If the year's notation is "24",
            ' setting "24" changes nothing, while any other string builds a new Annee and reruns
            ' InitUbe.
            If Not Object.Equals(If(_Annee Is Nothing, String.Empty, _Annee.Notation2Chiffres), value) Then
                OnPropertyChanging("Annee", "CodeAnnee", "LibelleAnnee")
                _Annee = New Annee(value)
                InitUbe()
                OnPropertyChanged("Annee", "CodeAnnee", "LibelleAnnee")
            End If
        End Set

    End Property 'CodeAnnee

    Public ReadOnly Property LibelleAnnee() As String
        Get
            If Not _Annee Is Nothing Then
                ' The display label uses the four-digit notation, while CodeAnnee uses the
                ' two-digit one.
                Return _Annee.Notation4Chiffres
            Else
                Return String.Empty
            End If
        End Get
    End Property 'LibelleAnnee

    Public Property Organisme() As Organisme

        Get
            ' Pure delegation to the base class. Change notification, if any, is left to MyBase.
            Return MyBase.Organisme
        End Get

        Set(value As Organisme)
            MyBase.Organisme = value
        End Set

    End Property 'Organisme

    Public Property CodeOrganisme() As String

        Get
            Return MyBase.CodeOrganisme
        End Get

        Set(value As String)
            ' Same delegation for the organism code.
            MyBase.CodeOrganisme = value
        End Set

    End Property 'CodeOrganisme

    ' Propriété Exportée
    Public ReadOnly Property CodeTypeCotisation() As Integer
        Get
            ' Read-only export of the stored type code. No setter is exposed here.
            Return _CdTypeCotisation
        End Get
    End Property ' CodeTypeCotisation

    Public Property TypeFacture() As String Implements IFactureEntity.TypeFacture

        Get
            Return _TypeFacture
        End Get

        Set(value As String)
            ' The change test uses the raw incoming value, before "R" is mapped to empty below.
            If Not Object.Equals(_TypeFacture, value) Then
                OnPropertyChanging("TypeFacture", "LibelleTypeFacture",
                                   "EstFacture", "EstRecu", "EstPrelevement", "EstGratuit", "EstBellemex")

                ' "R" is stored as an empty string. EstRecu, which compares against "R", therefore
                ' cannot become True through this setter.
                If value = "R" Then : value = String.Empty : End If

                If Not String.IsNullOrEmpty(value) Then
                    ' Only codes found in TypeFactureDictionary are kept, together with their
                    ' reference entry. Unknown codes are cleared to an empty string with no
                    ' reference, which check 5 of OnValidating then rejects.
                    Dim dic As TypeFactureDictionary = TypeFactureDictionary.NewInstance
                    If dic.ContainsKey(value) Then
                        _RefTypeFacture = dic(value)
                        _TypeFacture = value
                    Else
                        _RefTypeFacture = Nothing
                        _TypeFacture = String.Empty
                    End If
                Else
                    _RefTypeFacture = Nothing
                    _TypeFacture = String.Empty
                End If

                ' The article dictionary is updated only when it has been built, so the piece type
                ' of existing articles follows the new invoice type.
                If Not _DicArticlesTous Is Nothing Then
                    _DicArticlesTous.UpdateTypePiece(_TypeFacture)
                End If

                OnPropertyChanged("TypeFacture", "LibelleTypeFacture",
                                  "EstFacture", "EstRecu", "EstPrelevement", "EstGratuit", "EstBellemex")
            End If
        End Set

    End Property 'TypeFacture

    ' Propriété Exportée

    Public ReadOnly Property LibelleTypeFacture() As String
        Get
            ' The label comes from the reference entry that the setter resolved, and is empty when
            ' the code was unknown or cleared.
            Return If(_RefTypeFacture IsNot Nothing, _RefTypeFacture.LibRef, String.Empty)
        End Get
    End Property 'LibelleTypeFacture

    Public ReadOnly Property EstFacture() As Boolean Implements IFactureEntity.EstFacture
        Get
            ' Each Est… property tests a single-letter code: "F", "R", "P", "G" or "O".
            Return _TypeFacture = "F"
        End Get
    End Property ' EstFacture

    ' Propriété Exportée
    Public ReadOnly Property EstRecu() As Boolean Implements IFactureEntity.EstRecu
        Get
            Return _TypeFacture = "R"
        End Get
    End Property ' EstRecu

    Public ReadOnly Property EstPrelevement() As Boolean Implements IFactureEntity.EstPrelevement
        Get
            Return _TypeFacture = "P"
        End Get
    End Property ' EstPrelevement

    Public ReadOnly Property EstGratuit() As Boolean Implements IFactureEntity.EstGratuit
        Get
            Return _TypeFacture = "G"
        End Get
    End Property ' EstGratuit

    Public ReadOnly Property EstBellemex() As Boolean Implements IFactureEntity.EstBellemex
        Get
            Return _TypeFacture = "O"
        End Get
    End Property 'EstBellemex

    Public ReadOnly Property DateCreation() As Date
        Get
            ' The creation date is read-only here. OnValidating requires it to be set and not
            ' earlier than the value date.
            Return _DtCreation
        End Get
    End Property 'DateCreation

    Public Property Commentaire() As String

        Get
            Return _Commentaire
        End Get

        Set(value As String)
            ' Plain change-notified field, with no dependent properties.
            If Not Object.Equals(_Commentaire, value) Then
                OnPropertyChanging("Commentaire")
                _Commentaire = value
                OnPropertyChanged("Commentaire")
            End If
        End Set

    End Property ' Commentaire

    Public Property Categorie() As String

        Get
            Return _Categorie
        End Get

        Set(value As String)
            If Not Object.Equals(_Categorie, value) Then
                OnPropertyChanging("Categorie")
                _Categorie = value
                OnPropertyChanged("Categorie")

                ' After the category changes, the articles for the listed codes are refreshed.
                ' These are the "LB" and "SQ" families, matching the cattle book and quality
                ' follow-up modes checked in OnValidating.
                Me.MajArticleFromCotisation("LB", "LBCL", "LBHC", "LBRE", "LBAS", "LBGD", "LBFD", "LBCS",
                                            "SQ", "SQAS", "SQGD", "SQFD", "SQRE")
            End If
        End Set

    End Property 'Categorie

#End Region 'Proxy Mapped Properties

End Class 'Cotisation

End Namespace 'Lordaren.Facturation.Objets
