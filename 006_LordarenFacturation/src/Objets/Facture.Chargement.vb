' Builds an invoice from a contribution (Cotisation) and keeps its derived state in step.
' LoadFactureFromCotisation copies the header, address and cancellation fields, then either syncs
' article lines (no titre) or, once a titre exists, creates or removes CVO diminutions and their
' offsetting payments. Each successful load ends with RecalculTotaux, which the list-change
' handler also calls for edits to Articles or Paiements. Other members attach or detach an ATM
' reversal bordereau, track the Musé titre and its adjustment, resolve type and origin labels from
' reference dictionaries, find first and last edition dates, and relay _stats notifications as the
' invoice's own.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core.Documents
Imports System.ComponentModel
Imports Lordaren.Core.Objets
Imports Lordaren.Core.Objets.Data
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.Facturation.Objets.Publipostage
Imports Lordaren.Facturation.Editions
Imports Lordaren.Core.Objets.References
Imports Lordaren.InterServices.Objets

Namespace Objets
Partial Public Class Facture
    Inherits BaseLordarenUpdatableDataEntity

#Region " Champs "

#End Region

#Region " Chargement "
    ''' <summary>
    ''' Returns False without touching the invoice when a required reference is missing, when
    ''' TypeFacture is "R", or when valid payments exist with neither a titre nor bModeSpecial.
    ''' Otherwise returns True after recalculating totals.
    ''' </summary>
    Friend Function LoadFactureFromCotisation(cotis As Cotisation, bModeSpecial As Boolean) As Boolean
        If cotis Is Nothing Then Return False
        If cotis.Annee Is Nothing Then Return False
        If cotis.Tiers Is Nothing Then Return False
        If cotis.Organisme Is Nothing Then Return False
        If cotis.TypeCotisation Is Nothing Then Return False
        If cotis.Prestation Is Nothing Then Return False
        If cotis.TypeFacture = "R" Then Return False
        ' VB's And does not short-circuit, so all three properties are read. Not binds tighter
        ' than And, so each Not applies to one operand only.
        If HasPaiementsValide And Not HasTitre And Not bModeSpecial Then Return False

        ' Reads as (Not HasTitre) Or bModeSpecial, so an invoice that has a titre keeps its header
        ' and address unless special mode is requested.
        If Not HasTitre Or bModeSpecial Then
            NumeroTiers = cotis.NumeroTiers
            Me.Prestation = cotis.Prestation
            Annee = cotis.Annee
            ' A new invoice takes its address from the third party, or its mail address depending
            ' on the type setting, plus the value date. An existing one takes the invoice address
            ' stored on the contribution.
            If Me.DataState = DataState.Added Then
                ' The CType gives both branches of If a common IAdresse type, so the With block
                ' reads the same members from either source.
                With If(cotis.TypeCotisation.TypeAdresseFacturation = CotisTypeAdresseFact.Courrier, CType(cotis.Tiers.AdresseCourrier, IAdresse), cotis.Tiers)
                    Destinataire1 = .Destinataire1
                    Destinataire2 = .Destinataire2
                    ComplementAdresse = .ComplementAdresse
                    AdresseVoie = .AdresseVoie
                    DistributionSpeciale = .DistributionSpeciale
                    CodePostal = .CodePostal
                    Commune = .Commune
                    Pays = .Pays
                End With
                SetDateValeur(cotis.DateValeur)
            Else
                With cotis
                    Destinataire1 = .FactureDestinataire1
                    Destinataire2 = .FactureDestinataire2
                    ComplementAdresse = .FactureComplementAdresse
                    AdresseVoie = .FactureAdresseVoie
                    DistributionSpeciale = .FactureDistributionSpeciale
                    CodePostal = .FactureCodePostal
                    Commune = .FactureCommune
                    Pays = .FacturePays
                End With
            End If
            Organisme = cotis.Organisme
            OrigineCreation = "T"
            TypeFacture = cotis.TypeFacture
            SecteurCL = cotis.SecteurCL
            Observations = cotis.Commentaire
        End If

        ' Cancellation data and the complement-contribution id are copied even when the header
        ' block was skipped. Clearing the loaded flag makes the complement reload for the new id.
        Annule = cotis.FactureAnnule
        DateAnnulation = cotis.FactureDateAnnulation
        UserAnnulation = cotis.FactureUserAnnulation
        MotifAnnulation = cotis.FactureMotifAnnulation
        _CdComplementCotisation = cotis.IdComplementCotisation
        _Loaded_ComplementCotisation = False

        ' A cancelled invoice skips all line and diminution syncing but still has its totals
        ' recalculated below.
        If Not Annule Then
            If Not HasTitre Then
                ' Lines created for an invoice not yet stored (IdFacture 0) get -1 as their
                ' invoice code.
                Dim cdFacture As Integer = -1
                If IdFacture <> 0 Then
                    cdFacture = IdFacture
                End If

                For Each art As Article In Articles
                    art.Tag = "TODO"
                Next

                For Each cotArt As CotisationArticle In cotis.ArticlesTous.Articles
                    Dim cdTarifArticle = cotArt.CodeTarifArticle
                    Dim lstArticles As IEnumerable(Of Article) = From art In Articles Where art.CodeTarifArticle = cdTarifArticle Select art

                    If Not lstArticles.Any() And cotArt.Selectionne And cotArt.NombreElement <> 0 Then
                        Dim nouvArticle As New Article With {.CodeFacture = cdFacture, .NombreElement = cotArt.NombreElement, .TarifArticle = cotArt.TarifArticle, .Observations = cotArt.Observations, .TauxRemise = cotArt.TauxRemise, .Tag = String.Empty}
                        Articles.Add(nouvArticle)
                    ElseIf lstArticles.Count = 1 And cotArt.Selectionne And cotArt.NombreElement <> 0 Then
                        With lstArticles(0)
                            .CodeFacture = cdFacture
                            .NombreElement = cotArt.NombreElement
                            .TarifArticle = cotArt.TarifArticle
                            .TauxRemise = cotArt.TauxRemise
                            .Tag = String.Empty
                        End With
                    ElseIf lstArticles.Count = 1 And Not cotArt.Selectionne Then
                        ' The index is taken by ObjectId so the same instance that was marked
                        ' deleted is the one removed from the collection.
                        Dim idxArticle As Integer = Articles.FindObjectIndexByGuid(lstArticles(0).ObjectId)
                        lstArticles(0).Tag = String.Empty
                        lstArticles(0).Delete()
                        Articles.RemoveAt(idxArticle)
                    End If
                Next

                ' The ids are copied into a list first, because removing lines while the deferred
                ' query is still being enumerated would change its source. Each index is looked up
                ' again by id, since earlier removals shift positions.
                Dim lstIds As List(Of String) = (From art In Articles Where art.Tag.ToString() = "TODO" Select art.ObjectId).ToList()
                For idx As Integer = lstIds.Count - 1 To 0 Step -1
                    Dim sGuid As String = lstIds(idx)
                    Dim idxSuppr As Integer = Articles.FindObjectIndexByGuid(sGuid)
                    With Articles(idxSuppr)
                        .Tag = String.Empty
                        .Delete()
                    End With
                    Articles.RemoveAt(idxSuppr)
                Next

            ElseIf cotis.HasCvoRetiree Then
                ' With a titre and CVO withdrawn, per-species CVO amounts come from the
                ' contribution invoice's article balance. Key "Z" is dropped, each existing
                ' diminution whose species is still listed is updated and its key removed, and the
                ' species left over get new entries.
                Dim dicoEspeces As EspeceCvoDictionary = cotis.Facture.Articles.BilanCvo.EspeceDictionary
                dicoEspeces.Remove("Z")

                For Each dimin As Diminution In Diminutions
                    MyBase.OnPropertyChanging("Diminutions")
                    If Not String.IsNullOrEmpty(dimin.EspeceCvo) AndAlso dicoEspeces.ContainsKey(dimin.EspeceCvo) Then
                        dimin.MajDiminution(dicoEspeces(dimin.EspeceCvo))
                        dimin.Commentaire = "Transfert CVO à l'ATM"
                        dicoEspeces.Remove(dimin.EspeceCvo)
                        MyBase.OnPropertyChanged("Diminutions")
                    End If
                Next

                ' Each remaining species gets a new diminution and a same-day automatic payment of
                ' type "Z" that offsets it. For a species with Ttc 120, MontantPaye is -120.
                For Each kvp As KeyValuePair(Of String, MontantCvo) In dicoEspeces
                    MyBase.OnPropertyChanging("Diminutions")
                    Dim nouvDiminution As New Diminution()
                    nouvDiminution.CodeFacture = IdFacture
                    nouvDiminution.MajDiminution(kvp.Value)
                    nouvDiminution.EspeceCvo = kvp.Key
                    nouvDiminution.Commentaire = "Transfert CVO à l'ATM"
                    Diminutions.Add(nouvDiminution)
                    MyBase.OnPropertyChanged("Diminutions")

                    MyBase.OnPropertyChanging("Paiements")
                    Dim nouvPaiement As New Paiement()
                    nouvPaiement.CodeFacture = IdFacture
                    With nouvPaiement
                        .DatePaiement = Date.Now.Date
                        .CodeTypePaiement = "Z"
                        .MontantPaye = kvp.Value.Ttc * -1D
                        .EstAutomatique = True
                        .Origine = "MUSE"
                    End With
                    Paiements.Add(nouvPaiement)
                    MyBase.OnPropertyChanged("Paiements")
                Next

            Else
                ' With a titre but no CVO withdrawn, diminutions that carry a species and payments
                ' flagged IsPaiementDiminution are deleted, which removes what the branch above
                ' creates.
                For Each dimin As Diminution In Diminutions
                    If Not String.IsNullOrEmpty(dimin.EspeceCvo) Then
                        MyBase.OnPropertyChanging("Diminutions")
                        dimin.Delete()
                        MyBase.OnPropertyChanged("Diminutions")
                    End If
                Next

                For Each paie As Paiement In Paiements
                    If paie.IsPaiementDiminution Then
                        MyBase.OnPropertyChanging("Paiements")
                        paie.Delete()
                        MyBase.OnPropertyChanged("Paiements")
                    End If
                Next
            End If
        End If

        RecalculTotaux()
        Return True
    End Function
#End Region

#Region " Reversement ATM / Musé "
    ''' <summary>
    ''' Attaches the invoice to bord, or detaches it when bord is Nothing. On refusal it shows a
    ''' critical message and returns False without changing the code.
    ''' </summary>
    Private Function MajReversementATM(bord As BordereauAtm) As Boolean
        Dim sTitre As String = "Facture - Donnée incohérente [ID: {0}]".ToFormatInvariant(IdFacture)
        ' The start-date parameter is required even when only detaching.
        Dim dtDemarrage As Date? = RefParamDivers.GetDateParam("DT_QUALIAC_DEMARRAGE")
        If Not dtDemarrage.HasValue Then
            UserMessage.MessageCritical("Erreur de chargement d'un paramètre", "Le paramètre 'DT_QUALIAC_DEMARRAGE' n'a pas pu être chargé correctement.")
            Return False
        End If

        Dim anneeDemarrage As New Annee(dtDemarrage.Value)
        If bord IsNot Nothing Then
            If Me.DemandeFacturation Is Nothing Then
                UserMessage.MessageCritical(sTitre, "Cette facture ne peut être reversé car elle n'est pas rattachée à une demande de facturation.")
                Return False
            End If
            ' A titre is needed only for billing requests from before the start year. If the
            ' parameter gives year N, a request from N-1 with no titre is refused, while one from
            ' year N passes this check.
            If Not HasTitre And Me.DemandeFacturation.Annee < anneeDemarrage Then
                UserMessage.MessageCritical(sTitre, "Cette facture ne peut être reversé car elle n'est pas rattachée à un titre.")
                Return False
            End If
            ' Any nonzero bordereau code is refused, including one equal to bord's own id.
            If CodeBordereauAtm <> 0 Then
                UserMessage.MessageCritical(sTitre, "Cette facture ne peut être reversé car elle appartient déjà à un autre bordereau de reversement ATM.")
                Return False
            End If
        End If

        If bord Is Nothing Then
            ' Change notifications are raised only when the stored code actually differs from the
            ' new value.
            If Not Object.Equals(_CdBordereauATM, 0) Then
                MyBase.OnPropertyChanging("BordereauAtm", "CodeBordereauAtm")
                _CdBordereauATM = 0
                MyBase.OnPropertyChanged("BordereauAtm", "CodeBordereauAtm")
            End If
        ElseIf Not Object.Equals(_CdBordereauATM, bord.IdBordereauAtm) Then
            MyBase.OnPropertyChanging("BordereauAtm", "CodeBordereauAtm")
            _CdBordereauATM = bord.IdBordereauAtm
            MyBase.OnPropertyChanged("BordereauAtm", "CodeBordereauAtm")
        End If
        Return True
    End Function

    ''' <summary>
    ''' A new titre code clears the loaded flag for Musé recette diminutions so they reload for that
    ''' titre. The status is re-determined even when the code is unchanged.
    ''' </summary>
    Protected Friend Sub SetTitreMuse(cdMuseTitre As Integer)
        If Not Object.Equals(_CdMuseTitre, cdMuseTitre) Then
            MyBase.OnPropertyChanging("CodeTitreMuse")
            _CdMuseTitre = cdMuseTitre
            _Loaded_MuseDiminutionsRecette = False
            MyBase.OnPropertyChanged("CodeTitreMuse")
        End If
        _stats.DetermineStatut(Me)
    End Sub

    ''' <summary>
    ''' When the adjustment changes and bCheckPaiements is set, the first payment that equals
    ''' MontantTotal once the adjustment is added is raised to MontantTotal. With a total of 100 and
    ''' an adjustment of 5, a payment of 95 becomes 100 and later payments are left alone. bEvaluate
    ''' runs even when the adjustment is unchanged.
    ''' </summary>
    Protected Friend Sub SetAjustementTitreMuse(ajustement As Decimal, bCheckPaiements As Boolean, bEvaluate As Boolean)
        If Not Object.Equals(_stats.AjustementSuiteTitre, ajustement) Then
            MyBase.OnPropertyChanging("AjustementSuiteTitre")
            _stats.AjustementSuiteTitre = ajustement
            If bCheckPaiements Then
                For Each paie As Paiement In Paiements
                    If paie.MontantPaye + ajustement = MontantTotal Then
                        paie.MontantPaye = MontantTotal
                        Exit For
                    End If
                Next
            End If
            MyBase.OnPropertyChanged("AjustementSuiteTitre")
        End If
        If bEvaluate Then
            _stats.Evaluate(Me)
        End If
    End Sub
#End Region

#Region " Libellés "
    ''' <summary>
    ''' Both labels come from their codes: each code is looked up in a fresh reference dictionary,
    ''' and an empty or null code gives an empty label.
    ''' </summary>
    Private Sub MajLibelleDivers()
        MyBase.OnPropertyChanging("LibelleTypeFacture")
        If Not String.IsNullOrEmpty(_TypeFacture) Then
            Dim dicoTypes As TypeFactureDictionary = TypeFactureDictionary.NewInstance()
            _LibTypeFacture = dicoTypes(_TypeFacture).LibRef
        Else
            _LibTypeFacture = String.Empty
        End If
        MyBase.OnPropertyChangedWithKeepDatastate("LibelleTypeFacture")

        MyBase.OnPropertyChanging("LibelleOrigineCreation")
        If Not String.IsNullOrEmpty(_OrigineCreation) Then
            Dim dicoOrigines As OrigineFactureDictionary = OrigineFactureDictionary.NewInstance()
            _LibOrigineCreation = dicoOrigines(_OrigineCreation).LibRef
        Else
            _LibOrigineCreation = String.Empty
        End If
        MyBase.OnPropertyChangedWithKeepDatastate("LibelleOrigineCreation")
    End Sub
#End Region

#Region " Propriétés avancées "
    ''' <summary>
    ''' Both wrappers reject a null or empty id list and return Date.MinValue when no edition uses
    ''' any of the given models.
    ''' </summary>
    Public Function GetDateFirstEdition(ParamArray idEdit() As IdPublipostage) As Date
        If (idEdit Is Nothing) OrElse (Not idEdit.Any) Then Throw New ArgumentException("Le tableau <idEdit> doit comporter au moins un élément.")
        Return GetDateEdition(TypeDateFind.First, idEdit)
    End Function
    Public Function GetDateLastEdition(ParamArray idEdit() As IdPublipostage) As Date
        If (idEdit Is Nothing) OrElse (Not idEdit.Any) Then Throw New ArgumentException("Le tableau <idEdit> doit comporter au moins un élément.")
        Return GetDateEdition(TypeDateFind.Last, idEdit)
    End Function

    ''' <summary>
    ''' Joins EditViews to the requested model codes, sorts by edition date-time ascending for First
    ''' or descending otherwise, and takes the first row. Passing the same id twice duplicates rows
    ''' but gives the same date.
    ''' </summary>
    Protected Friend Function GetDateEdition(eTypeDate As TypeDateFind, ParamArray idEdit() As IdPublipostage) As Date
        If (idEdit Is Nothing) OrElse (Not idEdit.Any) Then Throw New ArgumentException("Le tableau <idEdit> doit comporter au moins un élément.")

        If eTypeDate = TypeDateFind.First Then
            Dim lstAsc = From ed In EditViews
                         Join id In idEdit On ed.Modele.CodeModele Equals CInt(id)
                         Select ed
                         Order By ed.DateHeureEdition
            Return If(Not lstAsc.Any, Date.MinValue, lstAsc(0).DateHeureEdition)
        Else
            Dim lstDesc = From ed In EditViews
                          Join id In idEdit On ed.Modele.CodeModele Equals CInt(id)
                          Select ed
                          Order By ed.DateHeureEdition Descending
            Return If(Not lstDesc.Any, Date.MinValue, lstDesc(0).DateHeureEdition)
        End If
    End Function
#End Region

#Region " Événements "
    ''' <summary>
    ''' For Articles, outside a save, the cached VAT groups are cleared and the totals recalculated.
    ''' For Paiements, only the totals are recalculated. When the change comes from sync processing
    ''' (bMajSync), the KeepDatastate variant of the notification is raised.
    ''' </summary>
    Private Sub HandleSubCollectionsListChanged(sender As Object, e As ListChangedEventArgs)
        Dim bMajSync As Boolean = UpdatableDataEntity.GetElementIsProcessingMajSync(e)
        If sender Is _Articles Then
            If Not MyBase.IsDataSaving Then
                _Loaded_GroupesTva = False
                _GroupesTva = Nothing
                RecalculTotaux()
            End If
            If bMajSync Then
                MyBase.OnPropertyChangedWithKeepDatastate("Articles")
            Else
                MyBase.OnPropertyChanged("Articles")
            End If
        End If
        If sender Is _Paiements Then
            If Not MyBase.IsDataSaving Then
                RecalculTotaux()
            End If
            If bMajSync Then
                MyBase.OnPropertyChangedWithKeepDatastate("Paiements")
            Else
                MyBase.OnPropertyChanged("Paiements")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The statistics object asks the invoice to persist it, and the result of saving only the
    ''' statistics is handed back through e.SaveResult.
    ''' </summary>
    Private Sub _stats_NeedSaveToBatabase(sender As Object, e As NeedSaveToDatabaseEventArgs) Handles _stats.NeedSaveToBatabase
        e.SaveResult = SaveOnlyStatistiqueToDatabase()
    End Sub

    ''' <summary>
    ''' Statistics property changes are re-raised under the same property name, so listeners see
    ''' them as changes to the invoice.
    ''' </summary>
    Private Sub _stats_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _stats.PropertyChanged
        MyBase.OnPropertyChangedWithKeepDatastate(e.PropertyName)
    End Sub

    ''' <summary>
    ''' Pending statistics changes are relayed through the variant that skips the data-state check.
    ''' </summary>
    Private Sub _stats_PropertyChanging(sender As Object, e As PropertyChangingEventArgs) Handles _stats.PropertyChanging
        MyBase.OnPropertyChangingWithoutDatastateCheck(e.PropertyName)
    End Sub
#End Region

End Class
End Namespace
