' Loads, on demand, the objects an invoice refers to: payments, tiers, payment batch, order,
' contribution complement, bordereau, billing request, editions, title, revenue reductions and
' Bellemex orders. It also offers the setters and billing operations that invalidate or recompute
' them. The loaders run only while their _Loaded_ flag is False, except the delete variant for
' editions, which has no flag. They normally bracket the load with OnPropertyChanging and
' OnPropertyChangedWithKeepDatastate for every property derived from the loaded object, and most
' single-object loaders reset a stored code to 0 when it points to nothing.
' SetCodeDemandeFacturation, SetCodeLotPaiements and SetDateValeur clear the matching flag so the
' next load follows the new value, and InvalidateRelatedEditions does the same for editions.
' RecalculTotaux re-evaluates statistics and reloads the CVO balance, while MettreFacturation and
' OterMiseFacturation both go through MajMiseFacturation.
Imports System.ComponentModel

Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren
Imports Lordaren.InterServices
Imports Lordaren.InterServices.Objets
Imports Lordaren.Core

Namespace Objets
  Partial Public Class Facture
    Inherits Lordaren.Core.Objets.BaseLordarenUpdatableDataEntity
    Implements ICopyable(Of Facture)
    Implements ITiersInformation
    Implements IUpdatableAdresse
    Implements IFactureEntity
    Implements IElementBordereauAtm

#Region " LoadRelated Primaires "

#Region " Paiements "

    ''' <summary>
    ''' Loads the payment collection once. The names passed to both notifications are the properties
    ''' whose value depends on the payments, so bound views refresh all of them together.
    ''' </summary>
    Protected Sub LoadRelatedPaiements()

      If Not _Loaded_Paiements Then 

        OnPropertyChanging("Paiements", "HasPaiements", "HasPaiementsValide", "HasPaiementsWithoutDiminutions", "HasIncidentPaiement", "LibelleModePaiement")
        ' The handler is detached from the old collection before it is replaced, so a dropped
        ' collection no longer forwards its ListChanged events to this invoice and the handler is
        ' not attached twice.
        If _Paiements IsNot Nothing Then RemoveHandler _Paiements.ListChanged, AddressOf HandleSubCollectionsListChanged

        _Paiements = PaiementCollection.Load(Me)
        ' PaiementCollection.Load may give Nothing; an empty instance takes its place, so after
        ' this loader _Paiements is never Nothing and the AddHandler below always has a target.
        If _Paiements Is Nothing Then _Paiements = PaiementCollection.NewInstance

        AddHandler _Paiements.ListChanged, AddressOf HandleSubCollectionsListChanged

        _Loaded_Paiements = True
        OnPropertyChangedWithKeepDatastate("Paiements", "HasPaiements", "HasPaiementsValide", "HasPaiementsWithoutDiminutions", "HasIncidentPaiement", "LibelleModePaiement")
      End If
    End Sub


#End Region

#Region " Tiers "

    ''' <summary>
    ''' Resolves the tiers from _NumeroTiers, then aligns _NumeroTiers with the number of the tiers
    ''' actually found, or clears it when none is found.
    ''' </summary>
    Private Sub LoadRelatedTiers()

      If Not _Loaded_Tiers Then

        OnPropertyChanging("Tiers", "AdresseCompleteFormatted", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers", "Departement")

        If _NumeroTiers Is Nothing Then
          _Tiers = Nothing
        Else
          ' An invalid number stops here with no tiers; _Loaded_Tiers stays False, so the next
          ' call tries the lookup again.
          If Not _NumeroTiers.IsValid Then

            _Tiers = Nothing
            Return
          End If

          ' For Cheptel numbers the first lookup uses the value date _DtValeur and then falls back
          ' twice: first without the date but with the same holder, then on number and type only.
          ' Other tiers types are looked up on number and type alone.
          If _NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then

            ' _TiersNotActif is reset before every Cheptel lookup and set again only when both the
            ' dated lookup and the holder-based lookup fail.
            _TiersNotActif = False

            Dim tiersValide As InterServices.Objets.Tiers = InterServices.Objets.Tiers.LoadTiers(_NumeroTiers, _DtValeur)

            ' A tiers found for the date but under another holder number is rejected, and the
            ' lookup is repeated on number, type and holder without a date. Example: number N with
            ' holder H1, where the dated lookup returns N with holder H2; the result then comes
            ' from the undated N/Cheptel/H1 lookup.
            If tiersValide Is Nothing OrElse
               tiersValide.NumeroTiers.NumeroDetenteur <> _NumeroTiers.NumeroDetenteur Then

              _Tiers = InterServices.Objets.Tiers.LoadTiers(New IdentifiantTiers(_NumeroTiers.Numero, _NumeroTiers.TypeTiers, _NumeroTiers.NumeroDetenteur))
            Else
              _Tiers = tiersValide
            End If

            If _Tiers Is Nothing Then

              ' Reaching this point means neither lookup that includes the holder found a tiers;
              ' the flag marks the tiers as not active, and this last lookup ignores the holder.
              _TiersNotActif = True

              _Tiers = InterServices.Objets.Tiers.LoadTiers(New IdentifiantTiers(_NumeroTiers.Numero, _NumeroTiers.TypeTiers))
            End If

          Else

            ' On ne controle pas la date valeur pour un négociant
            _Tiers = InterServices.Objets.Tiers.LoadTiers(New IdentifiantTiers(_NumeroTiers.Numero, _NumeroTiers.TypeTiers))

          End If
        End If

        ' After the lookup, _NumeroTiers follows what was found. It is cleared when nothing was
        ' loaded, or replaced by the loaded tiers' own number when the two are not equal, each
        ' time with its own NumeroTiers notification.
        If _Tiers Is Nothing Then

          If Not Object.Equals(_NumeroTiers, Nothing) Then

            OnPropertyChanging("NumeroTiers")
            _NumeroTiers = Nothing
            OnPropertyChanged("NumeroTiers")

          End If
        Else

          If Not Object.Equals(_NumeroTiers, _Tiers.NumeroTiers) Then

            OnPropertyChanging("NumeroTiers")
            _NumeroTiers = _Tiers.NumeroTiers
            OnPropertyChanged("NumeroTiers")
          End If
        End If

        _Loaded_Tiers = True
        OnPropertyChangedWithKeepDatastate("Tiers", "AdresseCompleteFormatted", "DenominationTiers", "DenominationCourteTiers", "CommuneTiers", "IdentifiantTiers", "Departement")
      End If
    End Sub


#End Region


#Region " LotPaiements "
    ''' <summary>
    ''' Loads the payment batch named by _CdLotPaiements; a code of zero or below is never passed to
    ''' LotPaiements.Load.
    ''' </summary>
    Private Sub LoadRelatedLotPaiements()

      If Not _Loaded_LotPaiements Then

        OnPropertyChanging("LotPaiements", "LibelleLotPaiementsComplet", "HasLotPaiements")

        _LotPaiements = If((_CdLotPaiements <= 0), Nothing, Objets.LotPaiements.Load(_CdLotPaiements))

        ' A code that yields no batch is reset to 0 together with the position in the batch, so
        ' the order is not left pointing into a batch that could not be loaded. Example:
        ' _CdLotPaiements = -4 skips Load and gives Nothing, and both the code and
        ' _OrdreLotPaiements are then set to 0 with notifications.
        If _LotPaiements Is Nothing Then
          If Not Object.Equals(_CdLotPaiements, 0) Then
            OnPropertyChanging("CodeLotPaiements")
            _CdLotPaiements = 0
            OnPropertyChanged("CodeLotPaiements")
          End If
          If Not Object.Equals(_OrdreLotPaiements, 0) Then
            OnPropertyChanging("OrdreLotPaiements")
            _OrdreLotPaiements = 0
            OnPropertyChanged("OrdreLotPaiements")
          End If
        End If

        _Loaded_LotPaiements = True
        OnPropertyChangedWithKeepDatastate("LotPaiements", "LibelleLotPaiementsComplet", "HasLotPaiements")
      End If
    End Sub
#End Region

#Region " Commande "
    ''' <summary>
    ''' Follows the same pattern as the batch loader: codes at or below 0 are not looked up, and a
    ''' nonzero code that yields no order is set back to 0 with CodeCommande notifications.
    ''' </summary>
    Private Sub LoadRelatedCommande()

      If Not _Loaded_Commande Then

        OnPropertyChanging("Commande", "LibelleNumCommandeComplet", "HasCommande", "LotCdeReferenceExterne")

        _Commande = If((_CdCommande <= 0), Nothing, Objets.Commande.Load(_CdCommande))

        If _Commande Is Nothing AndAlso Not Object.Equals(_CdCommande, 0) Then
          OnPropertyChanging("CodeCommande")
          _CdCommande = 0
          OnPropertyChanged("CodeCommande")
        End If

        _Loaded_Commande = True
        OnPropertyChangedWithKeepDatastate("Commande", "LibelleNumCommandeComplet", "HasCommande", "LotCdeReferenceExterne")
      End If
    End Sub
#End Region

#Region " Complément Cotisation "
    ''' <summary>
    ''' Loads the complement contribution through Cotisation.Load; as for the order, a nonzero code
    ''' with no result is cleared to 0.
    ''' </summary>
    Private Sub LoadRelatedComplementCotisation()

      If Not _Loaded_ComplementCotisation Then

        OnPropertyChanging("ComplementCotisation", "HasComplementCotisation", "HasDetteCvoTransfereAtm", "HasCvoRetiree")

        _ComplementCotisation = If((_CdComplementCotisation <= 0), Nothing, Cotisation.Load(_CdComplementCotisation))

        If _ComplementCotisation Is Nothing AndAlso Not Object.Equals(_CdComplementCotisation, 0) Then
          OnPropertyChanging("CodeComplementCotisation")
          _CdComplementCotisation = 0
          OnPropertyChanged("CodeComplementCotisation")
        End If

        _Loaded_ComplementCotisation = True
        OnPropertyChangedWithKeepDatastate("ComplementCotisation", "HasComplementCotisation", "HasDetteCvoTransfereAtm", "HasCvoRetiree")
      End If
    End Sub
#End Region

#Region " Bordereau "
    ''' <summary>
    ''' Reads the code through the CodeBordereau property rather than a field, and unlike the
    ''' loaders above it leaves the code unchanged when no bordereau is found.
    ''' </summary>
    Private Sub LoadRelatedBordereau()

      If Not _Loaded_Bordereau _
      Then

        OnPropertyChanging("Bordereau", "HasBordereau")

        _Bordereau = If((CodeBordereau <= 0), Nothing, Objets.Bordereau.Load(CodeBordereau))

        _Loaded_Bordereau = True
        OnPropertyChangedWithKeepDatastate("Bordereau", "HasBordereau")
      End If

    End Sub
#End Region

#Region " Demande de facturation "
    ''' <summary>
    ''' Loads the billing request for _CdDemFacturation, and a nonzero code with no result is reset
    ''' to 0. SetCodeDemandeFacturation clears _Loaded_DemandeFacturation, so after a code change
    ''' this loader runs again.
    ''' </summary>
    Private Sub LoadRelatedDemandeFacturation()

      If Not _Loaded_DemandeFacturation _
      Then

        OnPropertyChanging("DemandeFacturation", "LibelleNumeroDemandeComplet", "DemandeFacturationEstPrelevement", "DemandeFacturationEstTitres", "DemandeFacturationDateReglement")

        _DemandeFacturation = If((_CdDemFacturation <= 0), Nothing, Objets.DemandeFacturation.Load(_CdDemFacturation))

        If _DemandeFacturation Is Nothing AndAlso Not Object.Equals(_CdDemFacturation, 0) Then
          OnPropertyChanging("CodeDemandeFacturation")
          _CdDemFacturation = 0
          OnPropertyChanged("CodeDemandeFacturation")
        End If

        _Loaded_DemandeFacturation = True
        OnPropertyChangedWithKeepDatastate("DemandeFacturation", "LibelleNumeroDemandeComplet", "DemandeFacturationEstPrelevement", "DemandeFacturationEstTitres", "DemandeFacturationDateReglement")
      End If
    End Sub
#End Region

#End Region ' LoadRelated Primaires

#Region " Éditions "

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    '''   Invalide les informations relative aux éditions d'une facture.
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    Public Sub InvalidateRelatedEditions()

      ' Drops every cached edition field and clears _Loaded_Editions, so the next
      ' LoadRelatedEditions reads the histories again. The notified names match those of
      ' LoadRelatedEditions, so bound views see the same set of properties go stale.
      OnPropertyChanging(
        "EditHistos", "HasEditions", "EditViews",
        "EditionRecu", "HasEditionRecu", "DateEditionRecu", "LibelleDateEditionRecu",
        "EditionLettreAnomalie", "HasEditionLettreAnomalie", "DateEditionLettreAnomalie", "LibelleDateEditionLettreAnomalie",
        "EditionCopieTitre", "HasEditionCopieTitre", "DateEditionCopieTitre", "LibelleDateEditionCopieTitre",
        "EditionAppelCotisation", "HasEditionAppelCotisation",
        "EditionAvisPrelevement", "HasEditionAvisPrelevement", "DateEditionAvisPrelevement", "LibelleDateEditionAvisPrelevement",
        "EditionLettreAbandonCvo", "HasEditionLettreAbandonCvo", "DateEditionLettreAbandonCvo", "LibelleDateEditionLettreAbandonCvo"
      )

      _Loaded_Editions = False
      _EditHistos = Nothing
      _EditViews = Nothing
      _EditionAppelCotisation = Nothing
      _EditionRecu = Nothing
      _EditionLettreAnomalie = Nothing
      _EditionCopieTitre = Nothing
      _EditionAvisPrelevement = Nothing
      _EditionLettreAbandonCvo = Nothing

      OnPropertyChangedWithKeepDatastate(
        "EditHistos", "HasEditions", "EditViews",
        "EditionRecu", "HasEditionRecu", "DateEditionRecu", "LibelleDateEditionRecu",
        "EditionLettreAnomalie", "HasEditionLettreAnomalie", "DateEditionLettreAnomalie", "LibelleDateEditionLettreAnomalie",
        "EditionCopieTitre", "HasEditionCopieTitre", "DateEditionCopieTitre", "LibelleDateEditionCopieTitre",
        "EditionAppelCotisation", "HasEditionAppelCotisation",
        "EditionAvisPrelevement", "HasEditionAvisPrelevement", "DateEditionAvisPrelevement", "LibelleDateEditionAvisPrelevement",
        "EditionLettreAbandonCvo", "HasEditionLettreAbandonCvo", "DateEditionLettreAbandonCvo", "LibelleDateEditionLettreAbandonCvo"
      )

    End Sub


    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    '''   Charge l'information relative aux éditions pour la suppression de la facture.
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    ''' <returns>Booléen indiquant si l'opération a réussi.</returns>
    ''' ---------------------------------------------------------------------------------------------
    Private Function LoadRelatedEditionsForDelete() As Boolean

      ' Builds the same link key that LoadRelatedEditions uses to find this invoice's edition
      ' histories.
      Dim editLink As New Editions.EditLinkedObjectFact(IdFacture, Editions.LinkedObject.Facture)

      ' The per-type edition fields are cleared before deleting, while _Loaded_Editions and
      ' _EditViews are left as they are and no change notification is raised.
      _EditionAppelCotisation = Nothing
      _EditionRecu = Nothing
      _EditionLettreAnomalie = Nothing
      _EditionCopieTitre = Nothing
      _EditionAvisPrelevement = Nothing
      _EditionLettreAbandonCvo = Nothing

      _EditHistos = Editions.EditHistoFactCollection.Load(editLink)

      ' Returns True when there is nothing to delete because Load gave Nothing, or when DeleteAll
      ' reports success; it returns False only when DeleteAll reports failure.
      If _EditHistos Is Nothing OrElse
         _EditHistos.DeleteAll _
      Then

        Return True
      Else

        Return False
      End If

    End Function


    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    '''   Charge l'information relative aux éditions de la facture.
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    Friend Sub LoadRelatedEditions()

      ' Runs once: it loads the histories and views for this invoice, then sorts each history into
      ' the field for its document type.
      If Not _Loaded_Editions Then

        OnPropertyChanging(
          "EditHistos", "HasEditions", "EditViews",
          "EditionRecu", "HasEditionRecu", "DateEditionRecu", "LibelleDateEditionRecu",
          "EditionLettreAnomalie", "HasEditionLettreAnomalie", "DateEditionLettreAnomalie", "LibelleDateEditionLettreAnomalie",
          "EditionCopieTitre", "HasEditionCopieTitre", "DateEditionCopieTitre", "LibelleDateEditionCopieTitre",
          "EditionAppelCotisation", "HasEditionAppelCotisation",
          "EditionAvisPrelevement", "HasEditionAvisPrelevement", "DateEditionAvisPrelevement", "LibelleDateEditionAvisPrelevement",
          "EditionLettreAbandonCvo", "HasEditionLettreAbandonCvo", "DateEditionLettreAbandonCvo", "LibelleDateEditionLettreAbandonCvo"
        )

        Dim editLink As New Editions.EditLinkedObjectFact(IdFacture, Editions.LinkedObject.Facture)

        _EditionAppelCotisation = Nothing
        _EditionRecu = Nothing
        _EditionLettreAnomalie = Nothing
        _EditionCopieTitre = Nothing
        _EditionAvisPrelevement = Nothing
        _EditionLettreAbandonCvo = Nothing

        _EditHistos = Editions.EditHistoFactCollection.Load(editLink)
        ' Without histories, the views become an empty collection rather than Nothing.
        If _EditHistos Is Nothing Then

          _EditViews = Editions.EditHistoViewFactCollection.NewInstance
        Else

          ' Views are loaded with the same link and rebuilt into a new collection ordered by
          ' DateHeureEdition, oldest first.
          Dim editViews_Unsorted As Editions.EditHistoViewFactCollection = Editions.EditHistoViewFactCollection.Load(editLink)

          _EditViews = Editions.EditHistoViewFactCollection.NewInstance(
                         editViews_Unsorted.OrderBy(Function(ed) ed.DateHeureEdition)
                       )

          ' Each history goes to the field for its document type; when several share a type, a
          ' later one in the collection overwrites an earlier one. Example: two Recu histories in
          ' the order R1, R2 leave _EditionRecu = R2.
          For Each edit As Editions.EditHistoFact In _EditHistos
            Select Case edit.Modele.TypeDocument
              Case Editions.TypeDocEdit.Recu
                _EditionRecu = edit

              Case Editions.TypeDocEdit.AvisPrelevement
                _EditionAvisPrelevement = edit

              Case Editions.TypeDocEdit.RenvoiCheque
                _EditionLettreAnomalie = edit

              Case Editions.TypeDocEdit.DetailTitre
                _EditionCopieTitre = edit

              ' The three contribution-call document types share one field, so only the last of
              ' them is kept.
              Case Editions.TypeDocEdit.AppelCotisationBovin,
                   Editions.TypeDocEdit.AppelCotisationOC,
                   Editions.TypeDocEdit.AppelCotisationVolaille
                _EditionAppelCotisation = edit

              Case Editions.TypeDocEdit.LettreAbandonCvo
                _EditionLettreAbandonCvo = edit

              ' A type not handled above throws. The exception leaves _Loaded_Editions False and
              ' skips the closing notification, while any fields already assigned in this loop
              ' stay set.
              Case Editions.TypeDocEdit.BonCommandeFabricant,
                   Editions.TypeDocEdit.GestionPrelAuto,
                   Editions.TypeDocEdit.NonDefini
                Throw New InvalidOperationException(
                            "Une édition de type '{0}' n'est pas prise en charge dans les éditions normales d'une facture.".ToFormatInvariant(
                              edit.Modele.TypeDocument
                            )
                          )

              Case Else
                Throw New InvalidOperationException(
                            "Une édition de type '{0}' n'est pas prise en charge dans les éditions normales d'une facture.".ToFormatInvariant(
                              edit.Modele.TypeDocument
                            )
                          )

            End Select
          Next edit
        End If

        ' The flag is set only after every history has been sorted, so editions count as loaded
        ' only when the whole loop completed.
        _Loaded_Editions = True
        OnPropertyChangedWithKeepDatastate(
          "EditHistos", "HasEditions", "EditViews",
          "EditionRecu", "HasEditionRecu", "DateEditionRecu", "LibelleDateEditionRecu",
          "EditionLettreAnomalie", "HasEditionLettreAnomalie", "DateEditionLettreAnomalie", "LibelleDateEditionLettreAnomalie",
          "EditionCopieTitre", "HasEditionCopieTitre", "DateEditionCopieTitre", "LibelleDateEditionCopieTitre",
          "EditionAppelCotisation", "HasEditionAppelCotisation",
          "EditionAvisPrelevement", "HasEditionAvisPrelevement", "DateEditionAvisPrelevement", "LibelleDateEditionAvisPrelevement",
          "EditionLettreAbandonCvo", "HasEditionLettreAbandonCvo", "DateEditionLettreAbandonCvo", "LibelleDateEditionLettreAbandonCvo"
        )
      End If
    End Sub
#End Region

#Region " TitreMuse "
    ''' <summary>
    ''' Unlike the other single-object loaders, this one calls TitreMuse.Load even when the code is
    ''' 0 or negative; a nonzero code with no result is reset to 0.
    ''' </summary>
    Private Sub LoadRelatedTitreMuse()

      If Not _Loaded_MuseTitre Then

        OnPropertyChanging("TitreMuse", "EstHorsLimite", "DateTitre", "LibelleDateTitre", "HasTitre", "NumeroTitre", "LibelleNumeroTitre", "LibelleNumeroTitreComplet", "LibelleNumeroTitreExhaustif", "AnneeTitre", "LibelleAnneeTitre", "DateDerniereRelance", "HasRelanceCompta", "Sepa", "HasSepa", "IsFirstSepa")

        _MuseTitre = Objets.TitreMuse.Load(_CdMuseTitre)
        If _MuseTitre Is Nothing AndAlso Not Object.Equals(_CdMuseTitre, 0) Then
          OnPropertyChanging("CodeTitreMuse")
          _CdMuseTitre = 0
          OnPropertyChanged("CodeTitreMuse")
        End If

        _Loaded_MuseTitre = True
        OnPropertyChangedWithKeepDatastate("TitreMuse", "EstHorsLimite", "DateTitre", "LibelleDateTitre", "HasTitre", "NumeroTitre", "LibelleNumeroTitre", "LibelleNumeroTitreComplet", "LibelleNumeroTitreExhaustif", "AnneeTitre", "LibelleAnneeTitre", "DateDerniereRelance", "HasRelanceCompta", "Sepa", "HasSepa", "IsFirstSepa")
      End If
    End Sub
#End Region

#Region "MuseDiminutionsRecette"

    ''' <summary>
    ''' Builds the list of revenue reductions tied to the title and a comma-separated string of
    ''' their lettrages. It also picks the single reduction whose budget account starts with "758",
    ''' along with that reduction's own lettrage.
    ''' </summary>
    Protected Sub LoadRelatedMuseDiminutionsRecette()
      If Not _Loaded_MuseDiminutionsRecette Then

        ' Without a title nothing is loaded: the flag is set and the four fields are emptied
        ' directly, with no change notifications.
        If Not HasTitre Then
          _Loaded_MuseDiminutionsRecette = True
          Me._MuseDiminutionsRecette = Nothing
          Me._LettrageMuseDiminutionsRecette = String.Empty

          Me._MuseDiminutionRecetteCVO = Nothing
          Me._LettrageMuseDiminutionRecetteCVO = String.Empty
          Return
        End If

        OnPropertyChanging("MuseDiminutionsRecette", "HasMuseDiminutionsRecette",
                           "LettrageMuseDiminutionsRecette",
                           "MuseDiminutionRecetteCVO", "HasMuseDiminutionRecetteCVO", "LettrageMuseDiminutionRecetteCVO")

        '....Sélection de toutes les diminutions de recettes ou débits d'annulation
        '    liés à cette facture.
        Me._MuseDiminutionsRecette = ComptaMuse.Objets.LiquidationCollection.LoadDiminutionsRecette(Me.TitreMuse)

        '....Chargement du lettrage spécique des diminutions de recettes
        If Me._MuseDiminutionsRecette Is Nothing Then
          ' No reductions leaves both lettrage strings empty and no CVO reduction selected.
          Me._LettrageMuseDiminutionsRecette = String.Empty
          Me._MuseDiminutionRecetteCVO = Nothing
          Me._LettrageMuseDiminutionRecetteCVO = String.Empty

        Else
          Dim strLettrage As New System.Text.StringBuilder
          ' Lettrages are joined with ", " only between items. Example: lettrages "A" then "B"
          ' give "A, B", and a single "A" gives "A".
          For Each museDiminution As ComptaMuse.Objets.Liquidation In Me._MuseDiminutionsRecette
            If strLettrage.Length > 0 _
            Then
              strLettrage.Append(", ")
            End If
            strLettrage.Append(museDiminution.IdentifiantTitre.Lettrage)
          Next
          Me._LettrageMuseDiminutionsRecette = strLettrage.ToString


          '....Sélection de la diminutions de recettes liée à la TVA CVO.
          For Each museDiminution As ComptaMuse.Objets.Liquidation In Me._MuseDiminutionsRecette
            ' The first reduction whose account starts with "758" is kept and the search stops, so
            ' later matches are ignored.
            If museDiminution.CompteBudgetaire.StartsWith("758") Then
              Me._MuseDiminutionRecetteCVO = museDiminution
              Exit For
            End If
          Next museDiminution

          '....Chargement du lettrage spécique de la diminutions de recette TVA CVO.
          If Me._MuseDiminutionRecetteCVO Is Nothing _
          Then
            Me._LettrageMuseDiminutionRecetteCVO = String.Empty
          Else
            Me._LettrageMuseDiminutionRecetteCVO = Me._MuseDiminutionRecetteCVO.IdentifiantTitre.Lettrage
          End If
        End If

        _Loaded_MuseDiminutionsRecette = True
        OnPropertyChangedWithKeepDatastate("MuseDiminutionsRecette", "HasMuseDiminutionsRecette",
                                           "LettrageMuseDiminutionsRecette",
                                           "MuseDiminutionRecetteCVO", "HasMuseDiminutionRecetteCVO", "LettrageMuseDiminutionRecetteCVO")
      End If

    End Sub

#End Region


#Region " Commandes Bellemex "
    ''' <summary>
    ''' Loads the Bellemex orders linked by IdFacture and sums their amounts into
    ''' _MontantCommandesBellemex.
    ''' </summary>
    Private Sub LoadRelatedCommandesBellemex()

      If Not _Loaded_CommandesBellemex Then


        ' An IdFacture of 0 is not looked up. The loader marks itself done with no orders and
        ' returns without notifications, and _MontantCommandesBellemex keeps whatever it held
        ' before.
        If Me.IdFacture = 0 Then

          _Loaded_CommandesBellemex = True
          _CommandesBellemex = Nothing
          Return
        End If

        OnPropertyChanging(
          "CommandesBellemex", "HasCommandesBellemex",
          "CommandesBellemexTotalTtc", "LibelleCommandesBellemexTotalTtc", "CommandesBellemexMontantIncoherent"
        )

        _CommandesBellemex = Bellemex.Objets.CommandeBellemexCollection.LoadFacture(Me.IdFacture)

        ' The total starts from a new Montant on every load, so repeated loads do not accumulate.
        ' Example: orders with HT 100 and 50 and TVA 20 and 10 give HT 150 and TVA 30, and TTC is
        ' the sum of each order's MontantTtc, not HT plus TVA recomputed.
        _MontantCommandesBellemex = New Montant
        If _CommandesBellemex IsNot Nothing _
           AndAlso _CommandesBellemex.Count > 0 _
        Then
          For Each cde As Bellemex.Objets.CommandeBellemex In _CommandesBellemex
            _MontantCommandesBellemex.HT += cde.MontantHT
            _MontantCommandesBellemex.TVA += cde.MontantTVA
            _MontantCommandesBellemex.TTC += cde.MontantTtc
          Next cde
        End If

        _Loaded_CommandesBellemex = True
        OnPropertyChangedWithKeepDatastate(
          "CommandesBellemex", "HasCommandesBellemex",
          "CommandesBellemexTotalTtc", "LibelleCommandesBellemexTotalTtc", "CommandesBellemexMontantIncoherent"
        )

      End If
    End Sub


#End Region


#Region " Calculs "
    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    '''   Recalcule les totaux de la facture.
    ''' </summary>
    ''' ---------------------------------------------------------------------------------------------
    Public Sub RecalculTotaux() Implements IFactureEntity.RecalculTotaux

      ' Statistics are evaluated first. The CVO balance is then forced to reload, in that order,
      ' by clearing its flag before calling LoadRelatedBilanCvo(True).
      Me._stats.Evaluate(Me)

      _Loaded_BilanCvo = False
      Me.LoadRelatedBilanCvo(True)

    End Sub
#End Region

#Region " ReadOnly "
    ''' <summary>
    ''' These public wrappers pass True or False to SetReadOnly.
    ''' </summary>
    Public Sub SetFactureReadOnly()
      SetReadOnly(True)
    End Sub

    Public Sub UnsetFactureReadOnly()
      SetReadOnly(False)
    End Sub
#End Region


    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    '''   Modifie la date valeur de la facture.
    ''' </summary>
    ''' <param name="dt">La nouvelle date valeur.</param>
    ''' <remarks>
    ''' La méthode prend en compte la variation de <see cref="DateValeur">DateValeur</see> pour
    '''   recalculer les montants de la facture.
    ''' </remarks>
    ''' ---------------------------------------------------------------------------------------------
    Public Function SetDateValeur(ByVal dt As Date) As Boolean

      ' The Cheptel lookup in LoadRelatedTiers depends on _DtValeur, so after the change the
      ' cached tiers and its flag are cleared and totals are recalculated last. The function
      ' returns True on every path that does not throw.
      OnPropertyChanging("DateValeur")
      _DtValeur = dt
      OnPropertyChanged("DateValeur")

      _Loaded_Tiers = False
      _Tiers = Nothing

      RecalculTotaux()

      Return True

    End Function

    ''' <summary>
    '''   Modifier la demande de facturation de la facture.
    ''' </summary>
    ''' <param name="codeDemFact">Le code de la nouvelle demande.</param>
    '''------------------------------------------------------------------------------------------------------------------
    Friend Sub SetCodeDemandeFacturation(ByVal codeDemFact As Integer)
      ' Only the flag is cleared, not _DemandeFacturation; the object is replaced on the next
      ' LoadRelatedDemandeFacturation.
      OnPropertyChanging("CodeDemandeFacturation")
      _CdDemFacturation = codeDemFact
      _Loaded_DemandeFacturation = False
      OnPropertyChanged("CodeDemandeFacturation")
    End Sub

    ''' <summary>
    '''   Modifie le lot de paiement de la facture.
    ''' </summary>
    ''' <param name="cdLotPaiements">Le code du lot de paiement.</param>
    Friend Sub SetCodeLotPaiements(ByVal cdLotPaiements As Integer)

      ' As for the billing request, clearing _Loaded_LotPaiements makes the next load follow the
      ' new code. A code of 0 or below then loads as no batch, and the order is reset to 0.
      OnPropertyChanging("CodeLotPaiements")
      _CdLotPaiements = cdLotPaiements
      _Loaded_LotPaiements = False
      OnPropertyChanged("CodeLotPaiements")
    End Sub

    ''' <summary>
    '''   Modifie l'ordre de facture dans le lot de paiement.
    ''' </summary>
    ''' <param name="ordre">Le nouvel ordre de facture dans le lot de paiement</param>
    Friend Sub SetOrdreLotPaiements(ByVal ordre As Int16)

      ' The order is stored as given, without being checked against the batch.
      OnPropertyChanging("OrdreLotPaiements")
      _OrdreLotPaiements = ordre
      OnPropertyChanged("OrdreLotPaiements")
    End Sub

    ''' <summary>
    '''   Modifier la date limite de paiement de cette Facture.
    ''' </summary>
    ''' <param name="dtLimitePaiement">La nouvelle effectivement applicable.</param>
    Public Sub SetDateLimitePaiement(ByVal dtLimitePaiement As Date)

      ' Once the invoice is put into billing, the limit date must be set and must not be earlier
      ' than DateMiseFacturation. Before that, only the default Date, meaning no date, is
      ' accepted. Example: a limit one day before the billing date throws, while a limit equal to
      ' the billing date passes.
      If Me.EstMiseFacturation Then
        If dtLimitePaiement = Nothing Then
          Throw New System.InvalidOperationException(
                        "La nouvelle date limite de paiement ne peut pas être nul car la facture est mise en facturation."
                      )

        ElseIf dtLimitePaiement < Me.DateMiseFacturation Then
          Throw New System.InvalidOperationException(
                        "La nouvelle date limite de paiement ne peut pas être inférieure à la date de mise en facturation."
                      )
        End If
      ElseIf dtLimitePaiement <> Nothing Then
          Throw New System.InvalidOperationException(
                        "Seule une nouvelle date limite de paiement de valeur nulle est acceptée pour une facture qui n'est pas mise en facturation."
                      )
      End If

      OnPropertyChanging("DateLimitePaiement")
      _DtLimitePaiement = dtLimitePaiement
      OnPropertyChanged("DateLimitePaiement")

    End Sub


#Region " Mise en facturation "
    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    '''   Mise en facturation ou modification.
    ''' </summary>
    ''' <param name="dtMiseFact">La date mise en facturation.</param>
    ''' <param name="dtLimite">La date limite de paiement applicable.</param>
    ''' <returns>Booléen indiquant si l'opération a réussi ou non.</returns>
    ''' ---------------------------------------------------------------------------------------------
    Public Function MettreFacturation(ByVal dtMiseFact As Date, ByVal dtLimite As Date, ByVal pCvo As ParamCvo) As Boolean

      ' A default Date for the billing date shows a critical message and returns False without
      ' calling MajMiseFacturation; dtLimite and pCvo are not checked here.
      If dtMiseFact = Nothing Then

        UserMessage.MessageCritical(
          "Donnée manquante [ID: {0}]".ToFormatInvariant(Me.IdFacture.ToNumberInvariantString),
          "La date de mise en facturation est obligatoire dans l'utilisation de la procédure < MettreEnFacturation(DtMiseEnFact,DtLimite) >."
        )
        Return False

      Else

        Dim OctCleRdo As String
        Dim OctCreatedBy As String

        ' The Bellemex key and creator are only determined for Bellemex invoices; other invoices
        ' pass empty strings.
        If EstBellemex Then
          OctCleRdo = Me.DetermineBellemexCleRdo
          OctCreatedBy = Me.DetermineBellemexUserCreation
        Else
          OctCleRdo = String.Empty
          OctCreatedBy = String.Empty
        End If

        ' The result is whatever MajMiseFacturation returns for these values.
        Return Me.MajMiseFacturation(dtMiseFact, dtLimite, OctCleRdo, OctCreatedBy, pCvo)
      End If

    End Function

    ''' ---------------------------------------------------------------------------------------------
    ''' <summary>
    '''   Oter la date de mise en facturation.
    ''' </summary>
    ''' <returns>Booléen indiquant si l'opération a réussi ou non.</returns>
    ''' ---------------------------------------------------------------------------------------------
    Public Function OterMiseFacturation() As Boolean

      ' Withdrawal goes through the same update with empty dates, empty Bellemex values and no CVO
      ' parameters.
      Return Me.MajMiseFacturation(Nothing, Nothing, String.Empty, String.Empty, Nothing)

    End Function

#End Region

  End Class
End Namespace
