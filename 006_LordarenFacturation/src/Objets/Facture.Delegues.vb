Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports GallaTor.Extensions
Imports Lordaren.Bellemex.Objets
Imports Lordaren.Core.Objets
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.ComptaMuse.Objets
Imports GallaTor.SqlServer

Namespace Objets

    Partial Public Class Facture
        Inherits BaseLordarenUpdatableDataEntity

#Region "Edition des documents"

#End Region

#Region "Facture et Echéancier"
#End Region

#Region " Para Bordereaux "
#End Region

#Region "Articles"


#End Region

#Region "Diminutions"

#End Region

#Region "Bilan des Cotisations Volontaires"
#End Region

#Region "Paiements"

#End Region

#Region " Tiers "

#End Region

#Region " Commande, Cotisation Complémentaire, Demande de facturation, Bordereau, Lot de paiements "

        ' La commande initiale (Cottisation ou Prestation)

#End Region

#Region "Edition des documents"

#End Region

#Region " Muse Diminutions RECETTES "

#End Region

#Region " CommandesBellemex "

        ' Valeur stockée en base pour gérer les erreurs de synchronisation avec les commandes de lordaren

#End Region

#Region " Délégués aux classe StatFacture "

        Public ReadOnly Property ArticlesHasCleRdoBellemex As Boolean
            Get
                LoadRelatedArticles()
                If _Articles.Count = 0 Then
                    Return False
                End If
                ' Recherche des CleRdo
                For Each oArticle As Article In _Articles
                    If String.IsNullOrEmpty(oArticle.BellemexCleRdo) Then
                        Return False
                    End If
                Next
                Return True
            End Get
        End Property

        Public ReadOnly Property BellemexCleRdoFirstArticle() As String
            Get
                If Not ArticlesHasCleRdoBellemex Then
                    Return String.Empty
                End If
                Return _Articles(0).BellemexCleRdo
            End Get
        End Property

        ''' <summary>
        ''' Diminutions manuelles appliquées à la facture
        ''' </summary>
        Public ReadOnly Property Diminutions As DiminutionCollection
            Get
                LoadRelatedDiminutions()
                Return _Diminutions
            End Get
        End Property

        Public ReadOnly Property HasDiminutions As Boolean
            Get
                ' Reading Diminutions triggers the load, so this flag is always computed on loaded
                ' data.
                Return Diminutions IsNot Nothing AndAlso Diminutions.Count <> 0
            End Get
        End Property

        ''' <summary>
        ''' Renvoie tous les articles ['THERMOMETRES_COMPTABLES'] de la facture sous la forme d'un dictionnaire (key = Clé de groupe, value = Liste des articles)
        ''' [!] Ce dictionnaire peut avoir un montant total ST négatif (lignes CVO en particulier), mais il ne peut pas avoir montant CVO négatif ! 
        ''' </summary>
        Public ReadOnly Property ImputationsComptables As BilanImputationComptaDictionary
            Get
                ' Reading Articles triggers the article load first. The dictionary may have a
                ' negative total, but never a negative CVO amount, as stated above.
                Return Me.Articles.ImputationsComptables
            End Get
        End Property

        ''' <summary>
        ''' Bilan des cotisations volontaires
        ''' </summary>
        Public ReadOnly Property BilanCvo As BilanCvoFacture
            Get
                ' False: no refresh from the invoice on this path; the stored bilan is used as it
                ' is.
                LoadRelatedBilanCvo(False)
                Return _BilanCvo
            End Get
        End Property

        Public ReadOnly Property Paiements As PaiementCollection
            Get
                LoadRelatedPaiements()
                Return _Paiements
            End Get
        End Property

        ''' <summary>
        ''' Dit si la facture à ou plusieurs paiements enregistrés
        ''' </summary>
        Public ReadOnly Property HasPaiements As Boolean
            Get
                Return Paiements IsNot Nothing AndAlso Paiements.Count <> 0
            End Get
        End Property

        ''' <summary>
        ''' Dit si la facture à ou plusieurs paiements enregistrés, autres que des diminutions
        ''' </summary>
        Public ReadOnly Property HasPaiementsWithoutDiminutions As Boolean
            Get
                ' Payments that are diminutions are ignored. An invoice paid only through
                ' diminutions gives False here but True for HasPaiements.
                Return Paiements IsNot Nothing AndAlso Paiements.Where(Function(p) Not p.IsPaiementDiminution).Any
            End Get
        End Property

        ''' <summary>
        ''' Dit si la facture a un paiement VALIDE
        ''' </summary>
        Public ReadOnly Property HasPaiementsValide As Boolean
            Get
                ' Pas de paiements 
                If Me.Paiements Is Nothing Then
                    Return False
                End If
                ' Paiements non valide (non abandon) ?
                For Each oPmt As Paiement In Me.Paiements
                    ' True as soon as one payment has no incident. Nothing or an empty collection
                    ' gives False.
                    If Not oPmt.HasIncidentPaiement Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Dit si il y a un incident de paiement sur la facture (paiements partiel ou réduction manuelle, et/ou paiements non valides)
        ''' </summary>
        Public ReadOnly Property HasIncidentPaiement As Boolean
            Get
                ' Pas de paiements 
                If Me.Paiements Is Nothing Then
                    Return False
                End If
                ' Paiements non valide (non abandon) ?
                For Each oPmt As Paiement In Me.Paiements
                    ' True as soon as any payment carries an incident, so one bad payment marks
                    ' the invoice even when others are valid.
                    If oPmt.HasIncidentPaiement Then
                        Return True
                    End If
                Next
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Renvoie la date du constat d'incident !!
        ''' </summary>
        Public ReadOnly Property DateIncidentPaiement As Date
            Get
                ' Pas de paiements 
                If Me.Paiements Is Nothing Then
                    Return Date.MinValue
                End If
                ' Paiements non valide (non abandon) ?
                For Each oPmt As Paiement In Me.Paiements
                    ' Returns the incident date of the first payment with an incident, in
                    ' collection order. If there is none, the result is Date.MinValue.
                    If oPmt.HasIncidentPaiement Then
                        Return oPmt.DateConstatIncidentPaiement
                    End If
                Next
                Return Date.MinValue
            End Get
        End Property

        ''' <summary>
        ''' Mode de paiement indiqué par les articles (BONS d'enlèvement)
        ''' </summary>
        Public ReadOnly Property LibelleModePaiement As String
            Get
                If Me.Paiements.Count > 0 Then
                    ' 06/03/2018 : On prend le dernier paiement connu
                    Dim oPaiement As Paiement = Me.Paiements(Me.Paiements.Count - 1)
                    ' Lib : Bord n° NumD (Cq) 
                    If oPaiement.HasBordereau Then
                        Return "Bord. {0} ({1})".ToFormatInvariant(oPaiement.LibelleNumeroBordereauSeul, oPaiement.LibelleTypeValidation)
                        ' Cq n° xxxxx
                    ElseIf oPaiement.HasValidation Then
                        Return oPaiement.LibelleTypeValidation
                    Else
                        Return oPaiement.LibelleTypePaiement
                    End If
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Date de validation du bordereau
        ''' </summary>
        Public ReadOnly Property DateValidationBordereau As Date
            Get
                If Me.Paiements.Count > 0 Then
                    ' 06/03/2018 : On prend le dernier paiement connu
                    Dim oPaiement As Paiement = Me.Paiements(Me.Paiements.Count - 1)
                    ' Lib : Bord n° NumD (Cq) 
                    If oPaiement.HasValidation Then
                        Return oPaiement.DateValidation
                    End If
                End If
                Return Date.MinValue
            End Get
        End Property

        ''' <summary>
        ''' Réperer le numéro de REMISE bancaire du numéro de bordereau saisi dans Facturation
        ''' 13/03/2020 : il est réciproque 
        ''' </summary>
        Public ReadOnly Property NumeroRemiseBordereau As String
            Get
                ' Test sur le dernier paiement existant
                If Me.Paiements.Count > 0 Then
                    ' 06/03/2018 : On prend le dernier paiement connu
                    Dim oPaiement As Paiement = Me.Paiements(Me.Paiements.Count - 1)
                    ' On recherche un lien avec un BORDEREAU
                    Return oPaiement.Bordereau?.NumeroRemise
                End If
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Tiers As Tiers Implements IFactureEntity.Tiers
            Get
                LoadRelatedTiers()
                Return _Tiers
            End Get
        End Property

        Public ReadOnly Property TiersNotActif As Boolean
            Get
                Return _TiersNotActif
            End Get
        End Property

        Public ReadOnly Property CodeBellemex As String
            Get
                ' Chargement des objets liés
                LoadRelatedTiers()
                If _Tiers IsNot Nothing Then
                    Return _Tiers.CodeBellemex
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property NumeroCheptel As String
            Get

                ' Chargement des objets liés
                LoadRelatedTiers()

                ' The cattle number is filled only for a tiers whose NumeroTiers is of type
                ' Personne. Other tiers get an empty string.
                If _Tiers IsNot Nothing AndAlso _Tiers.NumeroTiers IsNot Nothing AndAlso _Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                    Return _Tiers.NumeroTiers.ToString
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property Departement As Departement
            Get
                ' Chargement des objets liés
                LoadRelatedTiers()

                ' The department is derived from NumeroTiers only for a Personne tiers. In every
                ' other case the result is Nothing.
                If _Tiers IsNot Nothing AndAlso _Tiers.NumeroTiers IsNot Nothing AndAlso _Tiers.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                    Return _Tiers.NumeroTiers.ToDepartement
                End If

                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Le statut de la facture sous la forme libellé long, en fonction des paiements
        ''' </summary>
        Public ReadOnly Property Statut As String
            Get
                ' The status and every amount below are delegated to _stats. These properties do
                ' not load articles or payments themselves.
                Return _stats.Statut
            End Get

        End Property

        ''' <summary>
        ''' Si la facture est impayée ou non
        ''' </summary>
        Public ReadOnly Property Etat As EtatFacture
            Get
                Return _stats.Etat
            End Get

        End Property

        ''' <summary>
        ''' Libellé court de la facture
        ''' </summary>
        Public ReadOnly Property LibelleStatutCourt As String
            Get
                Return _stats.LibelleStatutCourt
            End Get

        End Property

        ''' <summary>
        ''' Libellé long de la facture
        ''' </summary>
        Public ReadOnly Property LibelleStatutLong As String
            Get
                Return _stats.LibelleStatutLong()

            End Get

        End Property

        ''' <summary>
        ''' Dit si la facture est considéré comme un impayé
        ''' </summary>
        Public ReadOnly Property EstImpaye As Boolean
            Get
                Return _stats.EstImpaye()

            End Get

        End Property

        ''' <summary>
        ''' Total brut de la facture :
        '''  - avant la remise, 
        '''  - avant les diminutions manuelles, 
        '''  - avant les diminutions de réduction à l'éditeur Bellemex
        ''' </summary>
        Public ReadOnly Property Brut As Montant
            Get
                ' Gross amount before the discount, manual diminutions and the Bellemex publisher
                ' reduction. Net and Total are derived from it.
                Return _stats.Brut
            End Get

        End Property

        ''' <summary>
        ''' Libellé Brut HT
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleBrutHT As String
            Get
                Return _stats.Brut.HT.ToCurrencyString
            End Get

        End Property

        ''' <summary>
        ''' Libellé Brut TVA
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleBrutTva As String
            Get
                Return _stats.Brut.Tva.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Libellé Brut TTC
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleBrutTtc As String
            Get
                Return _stats.Brut.Ttc.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Montant de la remise
        ''' </summary>
        Public ReadOnly Property Remise As Montant
            Get
                Return _stats.Remise
            End Get

        End Property

        ''' <summary>
        ''' Libellé HT de la remise
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleRemiseHT As String
            Get
                Return _stats.Remise.HT.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Libellé TVA de la remise
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleRemiseTva As String
            Get
                Return _stats.Remise.Tva.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Libellé TTC de la remise
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleRemiseTtc As String
            Get
                Return _stats.Remise.Ttc.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Total net de la facture 
        ''' (=Total Brut - Remise)
        ''' </summary>
        Public ReadOnly Property Net As Montant
            Get
                Return _stats.Net

            End Get

        End Property

        ''' <summary>
        ''' Libellé Net HT
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleNetHT As String
            Get
                Return _stats.Net.HT.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Libellé Net TVA
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleNetTva As String
            Get
                Return _stats.Net.Tva.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Libellé Net TTC
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleNetTtc As String
            Get
                Return _stats.Net.Ttc.ToCurrencyString
            End Get

        End Property

        ''' <summary>
        ''' Montant total de la facture
        ''' </summary>
        Public ReadOnly Property MontantTotal As Decimal
            Get
                Return _stats.MontantTotal
            End Get

        End Property

        ''' <summary>
        ''' Montant Ajusté suite Titre Muse
        ''' </summary>
        Public ReadOnly Property AjustementSuiteTitre As Decimal
            Get
                Return _stats.AjustementSuiteTitre

            End Get

        End Property

        ''' <summary>
        ''' Montant total payé
        ''' </summary>
        Public ReadOnly Property TotalPaye As Decimal
            Get
                Return _stats.TotalPaye

            End Get

        End Property

        ''' <summary>
        ''' Reste à payer pour cette facture
        ''' </summary>
        Public ReadOnly Property RestePayer As Decimal
            Get
                Return _stats.RestePayer
            End Get

        End Property

        ''' <summary>
        ''' Nombre d'articles
        ''' </summary>
        Public ReadOnly Property NombreArticles As Integer
            Get
                Return _stats.NombreArticles
            End Get
        End Property

        ''' <summary>
        ''' Nombre de paiements associés
        ''' </summary>
        Public ReadOnly Property NombrePaiements As Integer
            Get
                Return _stats.NombrePaiements
            End Get

        End Property

        ''' <summary>
        ''' Date du dernier paiement associé
        ''' </summary>
        Public ReadOnly Property DerniereDatePaiement As Date
            Get
                Return _stats.DerniereDatePaiement
            End Get

        End Property

        ''' <summary>
        ''' Montant de la diminution de réduction à l'éditeur Bellemex pendant la facturation (réduction calculée et stockée du calcul "Brut - Net")
        ''' </summary>
        Public ReadOnly Property Diminution As Montant
            Get
                Return _stats.Diminution

            End Get

        End Property

        ''' <summary>
        ''' Libellé HT de la diminution de réduction à l'éditeur Bellemex pendant la facturation
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleDiminutionHT As String
            Get
                Return _stats.Diminution.HT.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Libellé TVA de la diminution de réduction à l'éditeur Bellemex pendant la facturation
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleDiminutionTva As String
            Get
                Return _stats.Diminution.Tva.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Libellé TTC de la diminution de réduction à l'éditeur Bellemex pendant la facturation
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleDiminutionTtc As String
            Get
                Return _stats.Diminution.Ttc.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Valeur stockée en base = (Brut + Ajustement) - (Net + Diminutions)
        ''' </summary>
        Public ReadOnly Property Total As Montant
            Get
                ' Stored value, computed as (Brut + Ajustement) - (Net + Diminutions). It is also
                ' the reference TTC used by CommandesBellemexMontantIncoherent.
                Return _stats.Total

            End Get

        End Property

        ''' <summary>
        ''' [NON COHERENT POUR LES FACTURES CREDITS]
        ''' Net HT + Diminution HT
        ''' Net TVA + Diminution TVA
        ''' Net TTC + Diminution TTC
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleTotalHT As String
            Get
                ' The formula for this label does not hold for credit invoices.
                Return _stats.Total.HT.ToCurrencyString

            End Get

        End Property

        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleTotalTva As String
            Get
                Return _stats.Total.Tva.ToCurrencyString

            End Get

        End Property

        ''' <summary>
        ''' Libellé TTC du total de la facture
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleTotalTtc As String
            Get
                Return _stats.Total.Ttc.ToCurrencyString

            End Get

        End Property

#End Region

#Region " Related Objects "

        Public ReadOnly Property LotPaiements As LotPaiements
            Get
                LoadRelatedLotPaiements()
                Return _LotPaiements
            End Get
        End Property

        Public ReadOnly Property LibelleLotPaiementsComplet As String
            Get
                LoadRelatedLotPaiements()
                If _LotPaiements IsNot Nothing Then
                    Return _LotPaiements.LibelleNumeroLotComplet
                End If
                Return String.Empty
            End Get
        End Property

        Public ReadOnly Property HasLotPaiements As Boolean
            Get
                LoadRelatedLotPaiements()
                Return _LotPaiements IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property Commande As Commande
            Get
                LoadRelatedCommande()
                Return _Commande
            End Get
        End Property

        Public ReadOnly Property LibelleNumCommandeComplet As String
            Get
                LoadRelatedCommande()
                If _Commande IsNot Nothing Then
                    Return _Commande.LibelleNumeroCommandeComplet
                End If
                Return String.Empty
            End Get

        End Property

        Public ReadOnly Property HasCommande As Boolean
            Get
                LoadRelatedCommande()
                Return _Commande IsNot Nothing
            End Get

        End Property

        Public ReadOnly Property LotCdeReferenceExterne As String
            Get
                LoadRelatedCommande()
                If _Commande IsNot Nothing AndAlso _Commande.LotCommandes IsNot Nothing Then
                    Return _Commande.LotCommandes.ReferenceExterne
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Cotisation Complémentaire
        ''' </summary>
        Public ReadOnly Property ComplementCotisation As Cotisation
            Get
                LoadRelatedComplementCotisation()
                Return _ComplementCotisation
            End Get
        End Property

        Public ReadOnly Property HasComplementCotisation As Boolean
            Get
                LoadRelatedComplementCotisation()
                Return _ComplementCotisation IsNot Nothing
            End Get

        End Property

        ''' <summary>
        ''' S'il y a UNE cotisation sans commande CVO = le VIRAMEL CVO
        ''' </summary>
        Public ReadOnly Property HasDetteCvoTransfereAtm As Boolean
            Get
                LoadRelatedComplementCotisation()
                Return _ComplementCotisation IsNot Nothing AndAlso _ComplementCotisation.HasDetteCvoTransfereAtm
            End Get
        End Property

        ''' <summary>
        ''' S'il y a UNE cotisation avec des bons ou des articles tarifés 0 (= CVO non ATM) retirés à la facturation de la CVO
        ''' </summary>
        Public ReadOnly Property HasCvoRetiree As Boolean
            Get
                LoadRelatedComplementCotisation()
                Return _ComplementCotisation IsNot Nothing AndAlso _ComplementCotisation.HasCvoRetiree
            End Get
        End Property

        Public ReadOnly Property DemandeFacturation As DemandeFacturation
            Get
                LoadRelatedDemandeFacturation()
                Return _DemandeFacturation
            End Get

        End Property

        ''' <summary>
        ''' Libellé complet de la demande 
        ''' (Code HH/MM/SSS ou Lot HH/MM/SSS  Réf HH/MM/SSS)
        ''' </summary>
        Public ReadOnly Property LibelleNumeroDemandeComplet As String

            Get
                LoadRelatedDemandeFacturation()
                If _DemandeFacturation IsNot Nothing Then
                    Return _DemandeFacturation.LibelleNumeroDemandeComplet
                End If
                Return String.Empty
            End Get

        End Property

        Public ReadOnly Property DemandeFacturationEstPrelevement As Boolean
            Get
                LoadRelatedDemandeFacturation()
                ' 2012-08-27 > On considèrent que la commande PMT = que des prélèvements !!
                Return _DemandeFacturation IsNot Nothing AndAlso _DemandeFacturation.EstDemandePrelevement
            End Get

        End Property

        Public ReadOnly Property DemandeFacturationEstTitres As Boolean
            Get
                LoadRelatedDemandeFacturation()
                ' 2012-08-27 > On considèrent que la commande PMT = que des prélèvements !!
                Return _DemandeFacturation IsNot Nothing AndAlso _DemandeFacturation.EstDemandePrelevement
            End Get
        End Property

        Public ReadOnly Property DemandeFacturationDateReglement As Date
            Get
                LoadRelatedDemandeFacturation()
                If _DemandeFacturation IsNot Nothing Then
                    Return _DemandeFacturation.DateReglement
                End If
                ' Nothing here is Date.MinValue, so callers get Date.MinValue when there is no
                ' billing request.
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property Bordereau As Bordereau
            Get
                LoadRelatedBordereau()
                Return _Bordereau
            End Get
        End Property

        ''' <summary>
        ''' Liste des éditions ou prévisualisations par document bureautique de la facture
        ''' </summary>
        Public ReadOnly Property EditHistos As Editions.EditHistoFactCollection
            Get
                LoadRelatedEditions()
                Return _EditHistos
            End Get
        End Property

        Public ReadOnly Property HasEditions As Boolean
            Get
                Return EditHistos IsNot Nothing AndAlso EditHistos.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' Liste des éditions par type de document bureautique de la facture
        ''' </summary>
        Public ReadOnly Property EditViews As Editions.EditHistoViewFactCollection
            Get
                LoadRelatedEditions()
                Return _EditViews
            End Get
        End Property

        ''' <summary>
        ''' Informations sur les éditions du REÇU de la facture
        ''' </summary>
        Public ReadOnly Property EditionRecu As Editions.EditHistoFact
            Get
                LoadRelatedEditions()
                Return _EditionRecu
            End Get
        End Property

        Public ReadOnly Property HasEditionRecu As Boolean
            Get
                Return EditionRecu IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property DateEditionRecu As Date
            Get
                ' For a Date, Nothing is Date.MinValue. LibelleDateEditionRecu relies on this and
                ' shows an empty string when there is no edition. The same rule applies to the
                ' other DateEdition properties below.
                If HasEditions And HasEditionRecu Then
                    Return Me.GetDateEdition(TypeDateFind.Last, EditionRecu.EditHistoViewCollection)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la date d'édition de la facture
        ''' </summary>
        <SortTypeAttribute(SortType.TheDate)>
        Public ReadOnly Property LibelleDateEditionRecu As String
            Get
                ' Date.MinValue stands for "never edited" and gives an empty label.
                Dim d As Date = DateEditionRecu
                If d <> Date.MinValue Then
                    Return d.ToShortDateString
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Informations sur les éditions de la lettre d'anomalie de la facture
        ''' </summary>
        Public ReadOnly Property EditionLettreAnomalie As Editions.EditHistoFact
            Get
                LoadRelatedEditions()
                Return _EditionLettreAnomalie
            End Get
        End Property

        Public ReadOnly Property HasEditionLettreAnomalie As Boolean
            Get
                Return EditionLettreAnomalie IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property DateEditionLettreAnomalie As Date
            Get
                If HasEditions And HasEditionLettreAnomalie Then
                    Return Me.GetDateEdition(TypeDateFind.Last, EditionLettreAnomalie.EditHistoViewCollection)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la date d'édition de la lettre d'anaomalie
        ''' </summary>
        <SortTypeAttribute(SortType.TheDate)>
        Public ReadOnly Property LibelleDateEditionLettreAnomalie As String
            Get
                Dim d As Date = DateEditionLettreAnomalie
                If d <> Date.MinValue Then
                    Return d.ToShortDateString
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Informations sur les éditions de la copie de titre de la facture
        ''' </summary>
        Public ReadOnly Property EditionCopieTitre As Editions.EditHistoFact
            Get
                LoadRelatedEditions()
                Return _EditionCopieTitre
            End Get
        End Property

        Public ReadOnly Property HasEditionCopieTitre As Boolean
            Get
                Return EditionCopieTitre IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property DateEditionCopieTitre As Date
            Get
                If HasEditions And HasEditionCopieTitre Then
                    Return Me.GetDateEdition(TypeDateFind.Last, EditionCopieTitre.EditHistoViewCollection)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la date d'édition de la copie de titre
        ''' </summary>
        <SortTypeAttribute(SortType.TheDate)>
        Public ReadOnly Property LibelleDateEditionCopieTitre As String
            Get
                Dim d As Date = DateEditionCopieTitre
                If d <> Date.MinValue Then
                    Return d.ToShortDateString
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Informations sur les éditions de l'appel à cotisation de la facture
        ''' </summary>
        Public ReadOnly Property EditionAppelCotisation As Editions.EditHistoFact
            Get
                LoadRelatedEditions()
                Return _EditionAppelCotisation
            End Get
        End Property

        Public ReadOnly Property HasEditionAppelCotisation As Boolean
            Get
                Return EditionAppelCotisation IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Informations sur les éditions de l'avis de prélèvement de la facture
        ''' </summary>
        Public ReadOnly Property EditionAvisPrelevement As Editions.EditHistoFact
            Get
                LoadRelatedEditions()
                Return _EditionAvisPrelevement
            End Get

        End Property

        Public ReadOnly Property HasEditionAvisPrelevement As Boolean
            Get
                Return EditionAvisPrelevement IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property DateEditionAvisPrelevement As Date
            Get
                If HasEditions And HasEditionAvisPrelevement Then
                    Return Me.GetDateEdition(TypeDateFind.Last, EditionAvisPrelevement.EditHistoViewCollection)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la date d'édition de l'avis de prélèvement
        ''' </summary>
        <SortTypeAttribute(SortType.TheDate)>
        Public ReadOnly Property LibelleDateEditionAvisPrelevement As String
            Get
                Dim d As Date = DateEditionAvisPrelevement
                If d <> Date.MinValue Then
                    Return d.ToShortDateString
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Liste des éditions de la LETTRE D'ABANDON CVO
        ''' </summary>
        Public ReadOnly Property EditionLettreAbandonCvo As Editions.EditHistoFact
            Get
                LoadRelatedEditions()
                Return _EditionLettreAbandonCvo
            End Get
        End Property

        Public ReadOnly Property HasEditionLettreAbandonCvo As Boolean
            Get
                Return EditionLettreAbandonCvo IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property DateEditionLettreAbandonCvo As Date
            Get
                If HasEditions And HasEditionLettreAbandonCvo Then
                    Return Me.GetDateEdition(TypeDateFind.Last, EditionLettreAbandonCvo.EditHistoViewCollection)
                End If
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Libellé de la date d'édition de la lettre d'abandon CVO
        ''' </summary>
        <SortTypeAttribute(SortType.TheDate)>
        Public ReadOnly Property LibelleDateEditionLettreAbandonCvo As String
            Get
                Dim d As Date = DateEditionLettreAbandonCvo
                If d <> Date.MinValue Then
                    Return d.ToShortDateString
                End If
                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Prélèvement auto de la facture
        ''' </summary>
        Public ReadOnly Property AdhesionPrelevement As AdhesionPrelAuto
            Get
                Dim oPrestation As Prestation = Me.Prestation
                ' The adhesion is cached only once one is found. While none exists, every access
                ' calls AdhesionPrelAuto.Load again, up to twice. Me.Prestation is read on every
                ' access, even when the cached value is returned.
                If _AdhesionPrelAuto Is Nothing Then
                    If NumeroTiers IsNot Nothing AndAlso oPrestation IsNot Nothing AndAlso oPrestation.Categorie IsNot Nothing Then
                        ' Both lookups use _DtValeur as the reference date, so the adhesion found
                        ' depends on the invoice's value date.
                        _AdhesionPrelAuto = AdhesionPrelAuto.Load(NumeroTiers, oPrestation.Categorie, _DtValeur)
                        ' Si pas d'Adhésion SPECIFIQUE (en tête de lot de commandes) > Recherche d'une adhésion pour TOUTES LES PRESTATION DU MEME ORGANISME
                        ' Des prestations en tête de lot peuvent avoir un OC ou un 54 ! ...
                        If _AdhesionPrelAuto Is Nothing Then
                            Dim oCategorieToutesPrestations As CategoriePrestation = CategoriePrestation.GetCategorieToutesPrestations(oPrestation.Organisme)
                            If oCategorieToutesPrestations IsNot Nothing Then
                                _AdhesionPrelAuto = AdhesionPrelAuto.Load(NumeroTiers, oCategorieToutesPrestations, _DtValeur)
                            End If
                        End If
                    End If
                End If
                Return _AdhesionPrelAuto
            End Get
        End Property

        ''' <summary>
        ''' La facture provient de prestation ?
        ''' Note : pour la demande de prélèvement
        ''' </summary>
        ''' <value>Booléen précisant si facture IPG</value>
        Public ReadOnly Property IsIpg As Boolean
            Get
                Dim oPresta As Prestation = Me.Prestation
                If oPresta Is Nothing Then
                    Return False
                End If
                ' Without a prestation, the invoice is never considered IPG.
                Return oPresta.IsIpg
            End Get
        End Property

#End Region

#Region " Muse Diminutions RECETTES "

        Public ReadOnly Property MuseDiminutionsRecette As LiquidationCollection
            Get
                LoadRelatedMuseDiminutionsRecette()
                Return _MuseDiminutionsRecette
            End Get
        End Property

        Public ReadOnly Property HasMuseDiminutionsRecette As Boolean
            Get
                ' True as soon as the collection exists, even if it is empty. This differs from
                ' HasCommandesBellemex, which also requires Count > 0.
                Return MuseDiminutionsRecette IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property LettrageMuseDiminutionsRecette As String
            Get
                LoadRelatedMuseDiminutionsRecette()
                Return _LettrageMuseDiminutionsRecette
            End Get
        End Property

        Public ReadOnly Property MuseDiminutionRecetteCVO As Liquidation
            Get
                ' The CVO line and its lettrage are loaded by the same call as the revenue
                ' diminutions.
                LoadRelatedMuseDiminutionsRecette()
                ' Can be Nothing; HasMuseDiminutionRecetteCVO tests exactly that.
                Return _MuseDiminutionRecetteCVO
            End Get
        End Property

        Public ReadOnly Property HasMuseDiminutionRecetteCVO As Boolean
            Get
                Return MuseDiminutionRecetteCVO IsNot Nothing
            End Get
        End Property

        Public ReadOnly Property LettrageMuseDiminutionRecetteCVO As String
            Get
                LoadRelatedMuseDiminutionsRecette()
                Return _LettrageMuseDiminutionRecetteCVO
            End Get
        End Property

#End Region

#Region " CommandesBellemex "

        Public ReadOnly Property CommandesBellemex As CommandeBellemexCollection
            Get
                LoadRelatedCommandesBellemex()
                Return _CommandesBellemex
            End Get
        End Property

        Public ReadOnly Property HasCommandesBellemex As Boolean
            Get
                LoadRelatedCommandesBellemex()
                ' The load runs first, so the result reflects the current collection. Nothing or
                ' an empty collection both give False.
                Return _CommandesBellemex IsNot Nothing AndAlso _CommandesBellemex.Count > 0
            End Get
        End Property

        Public ReadOnly Property CommandesBellemexTotalTtc As Decimal
            Get
                ' Without at least one Bellemex order the total is 0, even if a stored amount
                ' exists.
                If Not HasCommandesBellemex Then
                    Return 0
                Else
                    LoadRelatedCommandesBellemex()
                    ' Returns the amount stored with the invoice, not a sum over the loaded
                    ' CommandesBellemex. The two can therefore differ.
                    Return _MontantCommandesBellemex.Ttc
                End If
            End Get
        End Property

        ''' <summary>
        ''' Libellé du paiement TOTAL
        ''' </summary>
        <SortTypeAttribute(SortType.Currency)>
        Public ReadOnly Property LibelleCommandesBellemexTotalTtc As String
            Get
                If Not HasCommandesBellemex Then
                    Return String.Empty
                Else
                    LoadRelatedCommandesBellemex()
                    Return _MontantCommandesBellemex.Ttc.ToCurrencyString
                End If
            End Get
        End Property

        ''' <summary>
        ''' Différence de montant TTC entre
        ''' - les commandes Bellemex
        ''' VS
        ''' - le montant total de facture (TTC)
        ''' </summary>
        Public ReadOnly Property CommandesBellemexMontantIncoherent As Boolean
            Get
                If Not HasCommandesBellemex Then
                    Return False
                End If
                ' Bellemex and the invoice are compared on TTC only. An exact match is coherent.
                ' Otherwise the absolute gap must not exceed
                ' TitreMuse.DifferenceMontantMuseAcceptable. For example, 120.00 against 119.99
                ' gives a gap of 0.01, which is incoherent only if 0.01 is above that limit.
                If Me.CommandesBellemexTotalTtc = _stats.Total.Ttc Then
                    Return False
                End If
                ' 20/10/2018 : Différence max entre Bellemex et notre montant facturé
                If Math.Abs(Me.CommandesBellemexTotalTtc - _stats.Total.Ttc) <= Lordaren.Facturation.Objets.TitreMuse.DifferenceMontantMuseAcceptable Then
                    Return False
                End If
                Return True
            End Get
        End Property

#End Region

#Region "Spécialisation"

        Public ReadOnly Property ModeleBon As IBonPublipostage
            Get
                ' Same priority as SpecializedEntity. The order's template wins over the
                ' complementary contribution's template. Nothing is returned when neither exists.
                If Me.Commande IsNot Nothing Then
                    Return Commande.ModeleBonCommande
                    ' 01/04/2015 > Les logiques de cotisations complémentaires sont intégrées à la facturation
                ElseIf Me.ComplementCotisation IsNot Nothing Then
                    Return Me.ComplementCotisation.ModeleBonCotisation
                Else
                    Return Nothing
                End If
            End Get

        End Property

        ''' <summary>
        ''' Entité racine en interaction avec la facture
        ''' </summary>
        Public ReadOnly Property SpecializedEntity As IFactureEntity
            Get
                ' Order of priority: the order, then the complementary contribution, then the
                ' invoice itself. An invoice with both an order and a complement is handled
                ' through the order.
                If HasCommande Then
                    Return Me.Commande
                ElseIf HasComplementCotisation Then
                    Return Me.ComplementCotisation
                Else
                    Return Me
                End If
            End Get
        End Property

        ''' <summary>
        ''' Renvoie les informations de ModeArrondi en fonction du TYPE de facture
        ''' (cf. méthode de classe BaseArticle)
        ''' </summary>
        Private ReadOnly Property ModeArrondiArticle As ModeArrondiArticle
            Get
                ' The rounding mode depends on both the creation date and the invoice type.
                ' Changing either can change the rounding of article amounts.
                Return BaseArticle.GetModeArrondi(_DtCreation, _TypeFacture)
            End Get

        End Property

        ''' <summary>
        ''' Builds the VAT groups once from the active articles only. Each article first gets the
        ''' invoice's creation date and type, so its rounding mode and group are known before it is
        ''' added. The loaded flag is set only when there is at least one article. An invoice with
        ''' no articles therefore gets a fresh empty dictionary on every call.
        ''' </summary>
        Private Sub DetermineGroupeTva()
            Dim lockKey As Guid
            LoadRelatedArticles()
            If Not _Loaded_GroupesTva Then
                _GroupesTva = New GroupeTvaDictionary
                If _Articles IsNot Nothing AndAlso _Articles.Count <> 0 Then
                    ' ListChanged on the articles is locked while the parent elements are set.
                    ' Without the lock, each SetParentElements could fire
                    ' HandleSubCollectionsListChanged during the loop. The same key must be passed
                    ' back to UnlockListChangedEvent.
                    lockKey = _Articles.LockListChangedEvent
                    For Each oArticle As Article In _Articles.ActiveItems
                        ' DateCreation and TypeFacture are passed in so each article resolves its
                        ' rounding mode and VAT group the same way as ModeArrondiArticle.
                        oArticle.SetParentElements(Me.DateCreation, TypeFacture)
                        ' Le groupe de rattachement est connu depuis l'objet BaseArticle
                        _GroupesTva.AddArticle(oArticle)
                    Next
                    _Articles.UnlockListChangedEvent(lockKey)
                    _Loaded_GroupesTva = True
                End If
            End If
        End Sub

#End Region

#Region "Charge les objets liés"

#Region " Articles "

        ''' <summary>
        ''' On charge tous les articles d'un seul tenant !!
        ''' </summary>
        Private Sub LoadRelatedArticles()
            If Not _Loaded_Articles Then
                OnPropertyChanging("Articles")
                ' The handler is detached from the previous collection before it is replaced.
                ' Otherwise the old instance would keep raising into
                ' HandleSubCollectionsListChanged alongside the new one.
                If _Articles IsNot Nothing Then
                    ' Same replace-and-reattach pattern as in LoadRelatedArticles.
                    RemoveHandler _Articles.ListChanged, AddressOf HandleSubCollectionsListChanged
                End If
                _Articles = ArticleCollection.Load(Me)
                ' Falls back to an empty instance, so after loading _Articles is never Nothing.
                ' ArticlesHasCleRdoBellemex and DetermineGroupeTva rely on this when they read
                ' Count without a null check.
                If _Articles Is Nothing Then
                    _Articles = ArticleCollection.NewInstance
                End If
                ' Evènements
                AddHandler _Articles.ListChanged, AddressOf HandleSubCollectionsListChanged
                ' The flag is set before the change notification and RecalculTotaux. Any code they
                ' reach that reads the articles then finds them loaded and does not start a second
                ' load.
                _Loaded_Articles = True
                ' Implémentation 06/10/2015
                OnPropertyChangedWithKeepDatastate("Articles")
                ' Diminutions Muse potentiellement à recharger sur données modifiées
                RecalculTotaux()
            End If
        End Sub

#End Region

#Region " Diminutions "

        Protected Sub LoadRelatedDiminutions()
            If Not _Loaded_Diminutions Then
                ' Both the collection and its derived flag are announced together, so bindings on
                ' HasDiminutions refresh when the list is loaded.
                OnPropertyChanging("Diminutions", "HasDiminutions")
                If _Diminutions IsNot Nothing Then
                    RemoveHandler _Diminutions.ListChanged, AddressOf HandleSubCollectionsListChanged
                End If
                _Diminutions = DiminutionCollection.Load(Me)
                If _Diminutions Is Nothing Then
                    ' Falls back to an empty collection, so Diminutions is never Nothing once
                    ' loaded.
                    _Diminutions = DiminutionCollection.NewInstance
                End If
                AddHandler _Diminutions.ListChanged, AddressOf HandleSubCollectionsListChanged
                _Loaded_Diminutions = True
                OnPropertyChangedWithKeepDatastate("Diminutions", "HasDiminutions")
            End If
        End Sub

#End Region

#Region " Bilan des Cotisations Volontaires "
        ''' <summary>
        ''' Chargement du bilan des Cotisations Volontaires de la Facture
        ''' </summary>
        ''' <param name="bRefreshBilan">TRUE si on souhaite recharger les données physiques du bilan depuis la facture
        ''' Utile si le lectorat change pendant la facturation
        ''' </param>
        Protected Sub LoadRelatedBilanCvo(bRefreshBilan As Boolean)
            If Not _Loaded_BilanCvo Then
                ' Every property that reads the bilan is listed here, so bound views refresh them
                ' all when it is loaded. A new property derived from BilanCvo must be added to
                ' this list.
                Dim oProperties As String() = New String() {"BilanCvo", _
                                                            "HasCvo", _
                                                            "TypePiece",
                                                            "LibelleTypePiece",
                                                            "DatePiece",
                                                            "LibellePiece",
                                                            "CvoBovin",
                                                            "CvoForfaitBovin",
                                                            "CvoOvin",
                                                            "CvoCaprin",
                                                            "CvoOvinCaprin",
                                                            "CvoForfaitOC",
                                                            "CvoVolaille",
                                                            "CvoEquin",
                                                            "CvoNombreEspeces",
                                                            "EspeceDictionary"}
                Me.OnPropertyChanging(oProperties)
                ' bRefreshBilan only matters on the first load of this instance, and only when a
                ' stored bilan exists. Once _Loaded_BilanCvo is True, later calls do nothing,
                ' whatever the argument.
                _BilanCvo = BilanCvoFacture.Load(Me.IdFacture)
                If _BilanCvo Is Nothing Then
                    ' No stored bilan for this invoice, so one is built from the invoice itself.
                    _BilanCvo = New BilanCvoFacture(Me)
                ElseIf bRefreshBilan Then
                    ' Chargement des dernières données existantes
                    _BilanCvo.IntegerModificationFacture(Me)
                End If
                _Loaded_BilanCvo = True
                ' A bilan that is dirty after loading (newly built or refreshed) is announced with
                ' plain OnPropertyChanged. A clean one uses the KeepDatastate variant, so a simple
                ' load is reported differently from one that changed the data.
                If _BilanCvo.IsDirty Then
                    Me.OnPropertyChanged(oProperties)

                Else
                    Me.OnPropertyChangedWithKeepDatastate(oProperties)
                End If

            End If
        End Sub
#End Region

#End Region

    End Class

End Namespace
