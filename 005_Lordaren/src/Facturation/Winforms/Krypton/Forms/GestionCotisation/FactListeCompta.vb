' Lets the user choose a year, an organisme and a species, then a cotisation type, and print,
' preview or export to Excel the cotisation invoices of that type. Changing the year, organisme or
' species rebuilds the type combo through LoadTypeCotisation, and every path ends in
' MajLblVersion, which shows the zone label and the last saved list version. Printing passes both
' the last version and a new unsaved version to the report, and the new version is written to the
' database only if the user confirms afterwards. Progress from loading and exporting reaches the
' status bar through the base form's event hooks and the two overrides at the end.
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Editions.Etats
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.Facturation.Process.Export

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Public NotInheritable Class FactListeCompta

    ''' <summary>
    ''' True while LoadTypeCotisation rebuilds or clears the type combo, so the ValueChanged events
    ''' this raises do not each reload the version label; LoadTypeCotisation refreshes the label
    ''' once itself.
    ''' </summary>
    Private _BypassTypeCotisationChangedEvent As Boolean

    Private Sub Form_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        _BypassTypeCotisationChangedEvent = False
        ctlAnnee.FillAnnees(2004)
        Dim collCotisEspece As CotisationEspeceDictionary = CotisationEspeceDictionary.NewInstance
        Dim collEspecesForForm As GallaTor.UI.Specialized.RefDiversComboItemCollection = New GallaTor.UI.Specialized.RefDiversComboItemCollection
        ' The species dictionary values are turned into RefFacturationDivers items, because that
        ' is the item type the species combo is initialized with.
        For Each especeComtabType As RefFacturationDivers In RefFacturationDiversCollection.NewInstance(collCotisEspece.Values)
            collEspecesForForm.Add(especeComtabType)
        Next
        cmbEspece.Initialize(collEspecesForForm)
        '
        ctlPrinter.ReloadPrinters()
        ' With no printer the form closes here, before the export file filter and the version
        ' label are set, so the Excel export cannot be reached either.
        If (ctlPrinter.Count = 0) Then
            UserMessage.MessageCritical("Pas d'imprimante installée !",
                            "L'impression demandée va être annulée car aucune imprimante n'est installée sur cet ordinateur.")
            Me.Close()
            Return
        End If
        ctlSaveFichier.Filter = "Classeur Excel (*.xls)|*.xls"
        MajLblVersion()
    End Sub

    Private Sub For_FormLoaded(sender As Object, e As System.EventArgs) Handles MyBase.FormLoaded
        ' The type combo depends on the species combo, which Load has already filled by the time
        ' FormLoaded runs.
        LoadTypeCotisation()
    End Sub

    Private Sub Btn_Fermer_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The preview and print buttons share this handler, and the sender decides which report action
    ''' runs.
    ''' </summary>
    Private Sub Btn_Print_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Print.Click,
                                                                                        Btn_Apercu.Click
        ' Answering No cancels before any invoice is loaded.
        If (UserMessage.MessageQuestion(MessageQuestionType.YesNo, "CONSEIL !",
                            "Il est recommandé d'imprimer les liste pour la comptabilité sous forme de fichier PDF." & Environment.NewLine &
                            "Voulez-vous poursuivre ?") = UserMessageResponse.No) Then
            Exit Sub
        End If
        ':: Impression de la liste
        Dim typeCotis As TypeCotisation = CType(cmbTypeCotis.SelectedModel, TypeCotisation)
        If (typeCotis Is Nothing) Then
            Exit Sub
        End If
        '
        Dim collFacts As FactureCollection = LoadFactures(typeCotis)
        If (collFacts Is Nothing) Then
            Exit Sub
        End If
        '
        Dim dernVersion As VersionListeCompta = VersionListeCompta.LoadLast(typeCotis)
        Dim nouvelleVersion As VersionListeCompta = New VersionListeCompta(typeCotis)
        Using rpt_ListeCompta As ListeCotisationCompta = New ListeCotisationCompta(typeCotis, collFacts, ctlPrinter.SelectedPrinterName, dernVersion, nouvelleVersion)
            ' Hooks the report's progress into the form's status display for the duration of the
            ' print or preview.
            ConnectBaseFormEvents(rpt_ListeCompta)
            If (sender Is Btn_Apercu) Then
                rpt_ListeCompta.Apercu()
            Else
                rpt_ListeCompta.Imprimer()
            End If
            DisconnectBaseFormEvents(rpt_ListeCompta)
        End Using
        ' The confirmation follows a preview as well as a print, and without a Yes the new version
        ' is never saved.
        If (UserMessage.MessageQuestion(MessageQuestionType.YesNo,
                                        "Enregistrer la nouvelle version ?",
                                        "L'impression est terminée." & Environment.NewLine &
                                        "Voulez-vous valider l'enregistrement de cette nouvelle version ?") = UserMessageResponse.Yes) Then
            nouvelleVersion.SaveToDatabase()
        End If
        ' Refreshes the label so that a version saved just above shows as the latest.
        MajLblVersion()
    End Sub

    Private Sub Btn_ExtractXLS_Click(sender As System.Object, e As System.EventArgs) Handles Btn_ExtractXLS.Click
        ' Without a chosen file name the handler returns before the status or the cursor is
        ' touched.
        If (String.IsNullOrEmpty(ctlSaveFichier.NomFichier)) Then
            Exit Sub
        End If
        ' The status is reset before and after the export, and the cursor is restored on every
        ' path, because a missing type or an empty invoice list falls through to the end instead
        ' of returning.
        ResetAllStatusInfo()
        CursorSetHourglass()
        ':: Extraction vers fichier Excel
        Dim typeCotis As TypeCotisation = CType(cmbTypeCotis.SelectedModel, TypeCotisation)
        If (typeCotis IsNot Nothing) Then
            Dim collFacts As FactureCollection = LoadFactures(typeCotis)
            If (collFacts IsNot Nothing) Then
                Dim cotisationListeComptaVersXLS As CotisationListeComptaVersXls = New CotisationListeComptaVersXls(ctlSaveFichier.NomFichier, typeCotis, collFacts)
                ConnectBaseFormEvents(cotisationListeComptaVersXLS)
                cotisationListeComptaVersXLS.CreateFile()
                DisconnectBaseFormEvents(cotisationListeComptaVersXLS)
                UserMessage.MessageInformation("Export vers Excel terminé !", "L'export des factures vers le fichier '{0}' est terminé.", ctlSaveFichier.NomFichier)
            End If
        End If
        '
        ResetAllStatusInfo()
        CursorSetDefaut()
    End Sub

    ''' <summary>
    ''' The species, organisme and year changes all rebuild the type list the same way.
    ''' </summary>
    Private Sub cmbEspece_ValueChanged(sender As Object, e As System.EventArgs) Handles cmbEspece.ValueChanged
        LoadTypeCotisation()
    End Sub

    Private Sub cmbTypeCotis_ValueChanged(sender As Object, e As System.EventArgs) Handles cmbTypeCotis.ValueChanged
        If (Not _BypassTypeCotisationChangedEvent) Then
            MajLblVersion()
        End If
    End Sub

    Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged
        LoadTypeCotisation()
    End Sub

    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged
        LoadTypeCotisation()
    End Sub

    Private Sub LoadTypeCotisation()
        _BypassTypeCotisationChangedEvent = True
        ' A missing year or organisme empties the type combo instead of querying with a partial
        ' selection.
        If (ctlAnnee.Annee Is Nothing) OrElse (ctlOrganisme.Organisme Is Nothing) Then
            GoTo Clear
        End If
        Dim especeSelect As RefFacturationDivers = TryCast(cmbEspece.SelectedModel, RefFacturationDivers)
        If (especeSelect Is Nothing) Then
            GoTo Clear
        End If
        Dim collTypeCotis = New GallaTor.UI.Specialized.IntegerComboItemCollection()
        ' Types are filtered by the species ValRef, the year and the organisme, and each one is
        ' stored under its IdTypeCotisation with its Libelle as the displayed text.
        For Each cotisType As TypeCotisation In TypeCotisationCollection.Load(especeSelect.ValRef, ctlAnnee.Annee, ctlOrganisme.Organisme)
            collTypeCotis.Add(cotisType.IdTypeCotisation, cotisType.Libelle, cotisType)
        Next
        ' An empty result also jumps to Clear, so types from an earlier selection do not stay in
        ' the combo.
        If collTypeCotis IsNot Nothing AndAlso collTypeCotis.Count > 0 Then
            cmbTypeCotis.Initialize(collTypeCotis)
            GoTo _End
        End If
Clear:
        cmbTypeCotis.Clear()
_End:
        ' Both the filled and the cleared path reach this single label refresh while the bypass
        ' flag is still set.
        MajLblVersion()
        _BypassTypeCotisationChangedEvent = False
    End Sub

    Private Sub MajLblVersion()
        ' With no selected type, the zone text is emptied and the version label shows only its
        ' prefix.
        Dim typeCotis As TypeCotisation = TryCast(cmbTypeCotis.SelectedModel, TypeCotisation)
        If (typeCotis Is Nothing) Then
            txtLibelleZone.Text = String.Empty
            Lbl_DerniereVersion.Text = "Dernière version de la liste : "
            Return
        End If
        txtLibelleZone.Text = typeCotis.LibelleDepartementSelection
        ' The last version is read again from storage on each call, so the label follows versions
        ' saved in the meantime.
        Dim verLast As VersionListeCompta = VersionListeCompta.LoadLast(typeCotis)
        If (verLast IsNot Nothing) Then
            Lbl_DerniereVersion.Text = "Dernière version de la liste : Version {0} éditée le {1}".ToFormatInvariant(verLast.NumeroVersion, verLast.DateEditionVersion)
        Else
            Lbl_DerniereVersion.Text = "Dernière version de la liste : [Néant]"
        End If
    End Sub

    Private Function LoadFactures(typeCotis As TypeCotisation) As FactureCollection
        ' Nothing is returned both for a null type and for an empty result, and callers treat it
        ' as a cancel; the warning is shown only for the empty result.
        If (typeCotis Is Nothing) Then
            Return Nothing
        End If
        ' The form's own handler is passed as the progress callback, so the query's start and
        ' loading steps reach the two status overrides below.
        Dim factColl As FactureCollection = FactureCollection.LoadCotisations(typeCotis, tsAlreadyCom:=GallaTor.Objets.Core.TriState.Faux, boolLivrePapier:=GallaTor.Objets.Core.TriState.Null, tsEncaisse:=GallaTor.Objets.Core.TriState.Null,
                                                                                boolAcompte:=False, boolTIP:=True,
                                                                                boolManquantExtournee:=True,
                                                                                boolLoadLignes:=True,
                                                                                handlerProgression:=New EventHandler(Of DataProcessingEventArgs)(AddressOf HandleBaseFormEvents))
        If (factColl Is Nothing) OrElse (factColl.Count = 0) Then
            UserMessage.MessageWarning("Pas de cotisation trouvée !",
                            "Il n'y a aucune cotisation pour le type de cotisation sélectionné. L'opération est annulée.")
            Return Nothing
        End If
        Return factColl
    End Function

    Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
        ' The base action runs first, then the status text for the search phase is set.
        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des cotisations extraites ...")
    End Sub

    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
        ' The base action runs first, then the status text switches to the loading phase.
        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des données ...")
    End Sub

End Class
End Namespace
