' Drives a form that creates or edits one Commande, either from a single prestation, from a
' BonCommande, from a year-to-prestation dictionary or from an existing Commande. Each constructor
' sets the mode (Ajout or Modif), stores the invoice UI worker and passes a year-keyed prestation
' dictionary to InitializeValues, which fills the year selector and the combos. When the form
' loads, and on its first activation, Reset builds the working Commande through
' GiveCommandeInitiale, binds it to dBindCommande and refreshes tariffs and display. Buttons save
' through Valider, which then closes, starts a new commande or reloads in Modif mode. The print
' buttons make sure the commande is saved, run a publipostage through _Bon, raise CommandeUpdated,
' then reload the commande and Reset.
#Region "Imports"

Option Explicit On
Option Strict On

Imports System.Globalization
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Winforms.Krypton.Controls
Imports Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Winforms.Core
Imports Lordaren.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit

#End Region

Namespace Forms.Commandes

    Partial Public NotInheritable Class MajCommande
        Inherits BaseForm
        Implements IMajCommandeForm

#Region "Membres privés"

        ' Variables privées
        Private WithEvents _Bon As BonCommande

#End Region

#Region "Contrôles"

#End Region

#Region "Propriétés privées"

        ''' <summary>
        ''' Commande en cours d'édition dans cette form.
        ''' </summary>
        ''' <value>n'agisse aucunement sur le binding</value>
        Private Property _Commande() As Commande

#End Region

#Region "Events"

        ''' <summary>
        ''' Single place that raises CommandeUpdated, so every save, print and abandon reaches
        ''' listeners with this form as sender.
        ''' </summary>
        Private Sub OnCommandeUpdated(ByVal e As CommandeUpdatedEventArgs)
            RaiseEvent CommandeUpdated(Me, e)
        End Sub

#End Region

#Region "Constructeurs"

        ''' <summary>
        ''' Créé un nouveau formulaire de création de commande sur la chambre
        ''' </summary>
        ''' <param name="prest">Prestation à installer pour la saisie</param>
        Public Sub New(ByVal prest As Prestation, ByVal factureUIWorker As IEditionFactureUIWorker)
            ' Delegates with no initial year, so the year selector keeps whatever selection
            ' FillAnnees leaves.
            Me.New(prest, Nothing, factureUIWorker)
        End Sub

        ''' <summary>
        ''' Créé un nouveau formulaire de création de commande sur la chambre
        ''' </summary>
        ''' <param name="prest">Prestation à installer pour la saisie</param>
        ''' <param name="initAnnee">Année initiale à mettre à jour</param>
        Public Sub New(ByVal prest As Prestation, ByVal initAnnee As Annee, ByVal factureUIWorker As IEditionFactureUIWorker)
            MyBase.New()

            'Cet appel est requis par le concepteur.
            InitializeComponent()

            'Tests
            If prest Is Nothing Then Throw New ArgumentNullException(NameOf(prest))
            If factureUIWorker Is Nothing Then Throw New ArgumentNullException(NameOf(factureUIWorker))

            'Initialisation
            _Mode = ModeMajObjet.Ajout
            _FactureUIWorker = factureUIWorker

            Dim dictParams As New MajCommandeInitDictionary
            ' The dictionary receives year 2000, the year after the current one and the single
            ' prestation; the resulting keys become the years the selector offers.
            dictParams.Fill(New Annee(2000), Annee.CurrentAnnee + 1, prest)
            InitializeValues(dictParams, initAnnee)
        End Sub

        ''' <summary>
        ''' Créé un nouveau formulaire de création de commande sur chambre
        ''' </summary>
        ''' <param name="bon">bon de commande servant de base à la commande</param>
        Public Sub New(ByVal bon As BonCommande, ByVal factureUIWorker As IEditionFactureUIWorker)
            MyBase.New()

            'Cet appel est requis par le concepteur.
            InitializeComponent()

            'Tests
            If bon Is Nothing Then Throw New ArgumentNullException(NameOf(bon))
            ' A BonCommande without a prestation or a year is rejected because both are used just
            ' below as the only dictionary entry and the initial year.
            If bon.Prestation Is Nothing Then Throw New ArgumentNullException(NameOf(bon))
            If bon.Annee Is Nothing Then Throw New ArgumentNullException(NameOf(bon))
            If factureUIWorker Is Nothing Then Throw New ArgumentNullException(NameOf(factureUIWorker))

            'Initialisation
            _Mode = ModeMajObjet.Ajout
            ' The bon passed in is kept here.
            _InitBon = bon
            _FactureUIWorker = factureUIWorker

            ' One entry maps the bon's year to its prestation, so only that year can be chosen.
            Dim dictParams As New MajCommandeInitDictionary From {{bon.Annee, bon.Prestation}}
            InitializeValues(dictParams, bon.Annee)
        End Sub

        ''' <summary>
        ''' Créé un nouveau formulaire de création de commande
        ''' </summary>
        ''' <param name="params">paramètres passés pour l'initialisation des prestations pour les différentes années</param>
        Public Sub New(ByVal params As MajCommandeInitDictionary, ByVal factureUIWorker As IEditionFactureUIWorker)
            Me.New(params, Nothing, factureUIWorker)
        End Sub

        ''' <summary>
        ''' Créé un nouveau formulaire de création de commande
        ''' </summary>
        ''' <param name="params">paramètres passés pour l'initialisation des prestations pour les différentes années</param>
        ''' <param name="initAnnee">Initial annee à mettre à jour</param>
        Public Sub New(ByVal params As MajCommandeInitDictionary, ByVal initAnnee As Annee, ByVal factureUIWorker As IEditionFactureUIWorker)
            MyBase.New()

            'Cet appel est requis par le concepteur.
            InitializeComponent()

            'Tests
            If factureUIWorker Is Nothing Then Throw New ArgumentNullException(NameOf(factureUIWorker))

            'Initialisation
            _Mode = ModeMajObjet.Ajout
            _FactureUIWorker = factureUIWorker
            ' A null params is rejected inside InitializeValues, not here.
            InitializeValues(params, initAnnee)
        End Sub

        ''' <summary>
        ''' Créé un nouveau formulaire de modification de commande
        ''' </summary>
        ''' <param name="cde">Commande à mettre à jour</param>
        Public Sub New(ByVal cde As Commande, ByVal factureUIWorker As IEditionFactureUIWorker)
            MyBase.New()

            'Cet appel est requis par le concepteur.
            InitializeComponent()

            'Tests
            If cde Is Nothing Then Throw New ArgumentNullException(NameOf(cde))
            If factureUIWorker Is Nothing Then Throw New ArgumentNullException(NameOf(factureUIWorker))

            'Initialisation
            _Mode = ModeMajObjet.Modif
            ' The form keeps a copy, and GiveCommandeInitiale copies it again on every Reset, so
            ' discarding edits restarts from this state without touching the caller's object.
            _InitCommande = cde.Copy
            _FactureUIWorker = factureUIWorker

            ' Edit mode offers only the commande's own year.
            Dim dictParams As New MajCommandeInitDictionary From {{cde.Annee, cde.Prestation}}
            InitializeValues(dictParams, cde.Annee)
        End Sub

#End Region

#Region "Events"

        Private Sub For_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormLoaded
            ' Full rebuild of the controls once the form reports it is loaded; Reset does nothing
            ' before that.
            Reset(Date.MinValue, True)
        End Sub

        Private Sub For_Activated(sender As Object, e As EventArgs) Handles Me.Activated
            ' The flag limits the Activated rebuild to the first activation, so later activations
            ' keep the user's edits.
            If _ResetExecutedOnActivated = True Then Exit Sub

            Reset(Date.MinValue, True)
            _ResetExecutedOnActivated = True
        End Sub
#End Region

#Region "Propriétés publiques"

        ''' <summary>
        ''' Form is read only
        ''' </summary>
        Public Property LectureSeule() As Boolean = False Implements IMajCommandeForm.LectureSeule

#End Region

#Region "Méthodes privées"

        Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
            Close()
        End Sub

        ''' <summary>
        ''' Opens the linked invoice; an unsaved commande must be saved or confirmed first.
        ''' </summary>
        Private Sub btnVoirFacture_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnVoirFacture.Click
            ' Tests
            If _Commande Is Nothing Then Exit Sub
            If _Commande.Facture Is Nothing Then Exit Sub

            ' La commande doit être enregistrée avant d'accéder à l'édition
            If Not _Commande.CommandeValidee Then
                ' CheckSaveState answers None when nothing needs saving or editing is not allowed;
                ' that falls to Case Else, which only reloads the invoice.
                Select Case CheckSaveState()
                    Case UserMessageResponse.No
                        Exit Sub

                    Case UserMessageResponse.Yes
                        ' Saving reloads the form in Modif mode; if the save fails the invoice is
                        ' not opened.
                        If Not Valider(AfterValidateAction.LoadForModif) Then Exit Sub

                    Case Else
                        _Commande.Facture.Reload()

                End Select
            End If

            ' Accès à l'édition
            Using frm As New MajFacture(_Commande.Facture, _FactureUIWorker)
                ' Finit le boulot
                frm.LectureSeule = Me.LectureSeule
                ' The invoice editor is modal, so the lines after it run only once it is closed.
                frm.ShowDialog(InitialFormPosition.CenterParent, Me)
            End Using

            ' The invoice may have changed the commande, so it is reloaded from storage and the
            ' form is reset from that reloaded state.
            GotoModifMode()
            Reset()
        End Sub

        Private Sub btn_Reinitialiser_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_Reinitialiser.Click
            If _Commande IsNot Nothing Then
                ' Listeners receive Abandon before the edits are discarded. Nothing is raised when
                ' no commande is loaded.
                OnCommandeUpdated(New CommandeUpdatedEventArgs(_Commande, ActionRealiseSurObjet.Abandon))
            End If

            ' Reset without rebuilding controls restarts from a fresh commande (Ajout) or from the
            ' saved snapshot (Modif), dropping unsaved edits.
            Reset()
        End Sub

        Private Sub Btn_Valider_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Valider.Click
            ' The result is not needed: on success Valider closes the form itself, and on failure
            ' the form stays open.
            Valider(AfterValidateAction.CloseForm)
        End Sub

        Private Sub Btn_ValiderNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_ValiderNew.Click
            ' On success Valider switches back to Ajout and clears the snapshot, so the form is
            ' ready for the next commande.
            Valider(AfterValidateAction.NewCommande)
        End Sub

        Private Sub Btn_ImprimerRecu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_ImprimerRecu.Click
            If _Commande Is Nothing Then Exit Sub
            If _Bon Is Nothing Then Exit Sub

            Dim bonEditable As ICommandePublipostage = TryCast(_Bon, ICommandePublipostage)
            ' Printing works only when the bon supports publipostage; otherwise the click does
            ' nothing.
            If bonEditable Is Nothing Then Exit Sub

            ' An unsaved commande is saved first, through LoadForModif, so the receipt is printed
            ' from stored data; a failed save stops here.
            If Not _Commande.CommandeValidee AndAlso Not Valider(AfterValidateAction.LoadForModif) Then Exit Sub
            If _Commande.Facture Is Nothing Then
                UserMessage.MessageCritical("Impossible d'imprimer le reçu", "Le reçu correspondant à cette commande ne peut être imprimé car aucune facture rattachée n'a pû être chargée.")
                Exit Sub
            End If

            Dim fact As Facture = _Commande.Facture
            ' Loads the receipt template for this invoice; if no publipostage results, nothing is
            ' printed.
            bonEditable.LoadPublipostageRecu(fact)

            If bonEditable.Publipostage Is Nothing Then
                Exit Sub
            End If

            ' Base form events are connected only for the print and disconnected right after,
            ' before the publipostage is reset.
            ConnectBaseFormEvents(bonEditable.Publipostage)

            ' First print adds the invoice as an element; once editions exist, the first edit view
            ' is re-edited instead of creating a new one.
            If Not fact.HasEditions Then
                bonEditable.AjouterElement(fact)
                bonEditable.Print()
            Else
                bonEditable.Reedition(fact.EditViews(0))
            End If

            DisconnectBaseFormEvents(bonEditable.Publipostage)
            bonEditable.ResetPublipostage()

            ' Printing records an edition, so listeners are told of a modification and the
            ' commande is reloaded to show it.
            OnCommandeUpdated(New CommandeUpdatedEventArgs(_Commande, ActionRealiseSurObjet.Modification))

            GotoModifMode()
            Reset()
        End Sub

        Private Sub Btn_PrintAnomalieCheque_Click(sender As Object, e As EventArgs) Handles Btn_PrintAnomalieCheque.Click
            If _Commande Is Nothing Then Exit Sub
            If _Bon Is Nothing Then Exit Sub

            Dim bonEditable As ICommandePublipostage = TryCast(_Bon, ICommandePublipostage)
            If bonEditable Is Nothing Then Exit Sub

            If Not _Commande.CommandeValidee AndAlso Not Valider(AfterValidateAction.LoadForModif) Then Exit Sub
            If _Commande.Facture Is Nothing Then
                UserMessage.MessageCritical("Impossible d'imprimer la lettre d'anomalie", "La lettre d'anomalie chèque correspondant à cette commande ne peut être imprimé car aucune facture rattachée n'a pû être chargée.")
                Exit Sub
            End If

            Dim fact As Facture = _Commande.Facture
            If fact.EditionLettreAnomalie IsNot Nothing Then
                ' Asks for confirmation when a letter already exists, showing the date of its last
                ' follow-up; answering No cancels the print.
                If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "ATTENTION", "Une lettre d'anomalie chèque a déjà été éditée le {0}. Etes-vous sûr de vouloir éditer une nouvelle lettre d'anomalie chèque ?", _Commande.Facture.EditionLettreAnomalie.DernierSuivi.DateHeureEdition.ToShortDateString) = UserMessageResponse.No Then
                    Exit Sub
                End If
            End If

            bonEditable.LoadPublipostageRenvoiCheque(fact)

            If bonEditable.Publipostage Is Nothing Then
                Exit Sub
            End If

            ConnectBaseFormEvents(bonEditable.Publipostage)

            ' The anomaly letter is always printed as a new element, with no re-edition branch as
            ' in the other print buttons.
            bonEditable.AjouterElement(fact)
            bonEditable.Print()

            DisconnectBaseFormEvents(bonEditable.Publipostage)
            bonEditable.ResetPublipostage()

            OnCommandeUpdated(New CommandeUpdatedEventArgs(_Commande, ActionRealiseSurObjet.Modification))

            GotoModifMode()
            Reset()
        End Sub

        Private Sub Btn_ImprimerCdeFabricant_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_ImprimerCdeFabricant.Click
            If _Commande Is Nothing Then Exit Sub
            If _Bon Is Nothing Then Exit Sub

            Dim bonEditable As ICommandePublipostage = TryCast(_Bon, ICommandePublipostage)
            If bonEditable Is Nothing Then Exit Sub

            If Not _Commande.CommandeValidee AndAlso Not Valider(AfterValidateAction.LoadForModif) Then Exit Sub
            ' Either right is enough: the print goes ahead if the bon can be edited or re-edited.
            ' And evaluates both properties.
            If Not _Commande.CanEditBonCommandeFabricant And Not _Commande.CanReeditBonCommandeFabricant Then Exit Sub

            bonEditable.LoadPublipostageBonFabricant(_Commande)

            If bonEditable.Publipostage Is Nothing Then
                Exit Sub
            End If

            ConnectBaseFormEvents(bonEditable.Publipostage)

            If Not _Commande.HasEditionsBonFabricant Then
                ' The commande is marked selected before being added as an element of the print.
                _Commande.Selected = True
                bonEditable.AjouterElement(_Commande)
                bonEditable.Print()
            Else
                ' With existing fabricant editions, the first one is re-edited instead of a new
                ' one being produced.
                bonEditable.Reedition(_Commande.EditionsBonFabricant(0))
            End If

            DisconnectBaseFormEvents(bonEditable.Publipostage)
            bonEditable.ResetPublipostage()

            OnCommandeUpdated(New CommandeUpdatedEventArgs(_Commande, ActionRealiseSurObjet.Modification))

            GotoModifMode()
            Reset()
        End Sub

        Private Sub Ck_Annule_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Ck_Annule.CheckedChanged
            If _Commande Is Nothing Then Exit Sub

            ' Writes straight into the commande, then refreshes the display; Valider later drops
            ' the bon validator for a cancelled commande.
            _Commande.FactureAnnule = Ck_Annule.Checked
            MajAffiche()

            ' Checking the box moves focus to the reason field; unchecking leaves focus where it
            ' is.
            If Ck_Annule.Checked Then txtMotifAnnulation.Focus()
        End Sub

#End Region

#Region "Methodes Privées"

        ' Initialisation des composants
        Private Sub InitializeValues(ByVal params As MajCommandeInitDictionary, ByVal initAnnee As Annee)
            ' Every constructor ends here, so this is where a null dictionary is rejected.
            If params Is Nothing Then Throw New ArgumentNullException(NameOf(params))

            hgr_Articles.Dock = DockStyle.Fill
            hgr_Articles.Panel.AutoScroll = True

            ' The selector offers exactly the dictionary's years; GiveCommandeInitiale later looks
            ' up the prestation by the selected year, so that year must be a key.
            ctlAnnee.FillAnnees(AnneeCollection.NewInstance(params.Keys))
            If initAnnee IsNot Nothing Then ctlAnnee.Annee = initAnnee

            LoadCombos()

            _Prestations = params
            ' A copy of the initial year is stored; in Ajout mode it overrides the selector's year
            ' each time a commande is built.
            If initAnnee IsNot Nothing Then _InitAnnee = initAnnee.Copy
        End Sub

        ' Initialisation des combos
        Private Sub LoadCombos()
            Dim fact As RefDiversComboItemCollection

            ' Without a bon, the invoice-type combo stays empty.
            If _Bon IsNot Nothing Then
                Dim discGr As String = _Bon.AllowedTypeFacture
                If String.IsNullOrEmpty(discGr) Then
                    cmbTypeFacture.Clear()
                Else
                    fact = New RefDiversComboItemCollection

                    Dim lstGr As New List(Of String)
                    ' Each character of AllowedTypeFacture is one type code; for example "FO"
                    ' becomes the list "F", "O", which filters the "FATYFA" reference load.
                    For Each c As Char In discGr.ToArray
                        lstGr.Add(c.ToString(CultureInfo.InvariantCulture))
                    Next

                    For Each gr As RefFacturationDivers In RefFacturationDiversCollection.Load("FATYFA", lstGr)
                        fact.Add(gr)
                    Next

                    cmbTypeFacture.Initialize(fact)
                End If
            Else
                cmbTypeFacture.Clear()
            End If

            Dim pai As New RefDiversComboItemCollection
            ' Payment types are limited to these five codes of the "FATYPA" reference.
            Dim disc As New List(Of String) From {"C", "E", "A", "V", "M"}
            For Each p As RefFacturationDivers In RefFacturationDiversCollection.Load("FATYPA", disc)
                pai.Add(p)
            Next
            cmbTypePaiement.Initialize(pai)

            Dim fabri As New RefDiversComboItemCollection
            ' Manufacturers are the full "CDFABR" reference list, with no filter.
            For Each f As RefFacturationDivers In RefFacturationDiversCollection.Load("CDFABR")
                fabri.Add(f)
            Next
            cmbFabricant.Initialize(fabri)

            MajAfficheTypeFacture()
        End Sub

        ' Initialisation des valeurs par défaut
        Private Sub Reset()
            ' Keeps the commande's current value date and reconnects the existing controls instead
            ' of rebuilding them.
            Reset(Date.MinValue, False)
        End Sub

        ' Initialisation des valeurs par défaut
        Private Sub Reset(ByVal dtValeur As Date, ByVal rebuildControls As Boolean)
            'Protections
            If Not Loaded Then Exit Sub
            ' Guards against reentry, because the binding and control changes below can trigger
            ' events that call Reset again.
            If _IsProcessing_Reset Then Exit Sub
            _IsProcessing_Reset = True

            'Mise en veille des events
            RemoveHandler lblDateValeur.Enter, AddressOf lblDateSaisie_Enter
            ' Date handlers are removed so that rebuilding and rebinding do not run them; they are
            ' added back near the end.
            RemoveHandler lblDateValeur.Validated, AddressOf lblDateSaisie_Validated
            ctlPeriode.DataBindings.Clear()
            ' Setting the data source to the type detaches the old commande from the binding while
            ' a new one is built.
            dBindCommande.DataSource = GetType(Commande)

            'Initialisation
            _Commande = Nothing
            SelectTiers.Reset()
            ' In Modif mode this is a new copy of the snapshot, so any unsaved edits are dropped.
            _Commande = GiveCommandeInitiale()

            'Locking the DataStateValue
            Dim stateValue As Guid = _Commande.LockDateStateValue

            'Application des valeurs
            Do
                ' Date.MinValue compares equal to Nothing, so a caller passing MinValue keeps the
                ' date the new commande already has.
                If Not dtValeur = Nothing Then _Commande.DateValeur = dtValeur
                If rebuildControls = False Then
                    ReconnectControls()
                    Exit Do
                End If

                ' Loading the bon and building controls can change the value date; the loop
                ' repeats until one pass leaves it unchanged. For example, if a pass moves it from
                ' the 3rd to the 10th, a second pass runs with the 10th and stops if that stays.
                Dim oldDV As Date = _Commande.DateValeur
                ChargeBonDeCommande()
                BuildControls()
                If oldDV = _Commande.DateValeur Then Exit Do
            Loop

            If _Bon IsNot Nothing Then
                ' Keeps the value date inside the bon's range; with MinDate on the 1st and MaxDate
                ' on the 31st, a date of the 40th-day case is set to the 31st and a date before
                ' the 1st becomes the 1st.
                If _Commande.DateValeur < _Bon.MinDate Then _Commande.DateValeur = _Bon.MinDate
                If _Commande.DateValeur > _Bon.MaxDate Then _Commande.DateValeur = _Bon.MaxDate
            End If
            ' An empty string marks a commande that has no bon.
            _Commande.BonCommandeUid = If(_Bon Is Nothing, String.Empty, _Bon.UniqueId)

            'Initialisation du binding
            dBindCommande.DataSource = _Commande
            ' False refreshes the bound values without re-reading the property layout.
            dBindCommande.ResetBindings(False)

            'Majs
            MajToutTarifs()
            MajAffiche()

            'Focus
            If dtValeur = Nothing Then
                ' Focus goes to the tiers selector, or to the comment box if the selector cannot
                ' take it; when a date was passed in, focus is not moved.
                If Not SelectTiers.Focus() Then
                    Txt_Commentaire.Focus()
                End If
            End If

            ' A missing or invalid tiers number clears the selector so that it shows no stale
            ' tiers.
            If _Commande.NumeroTiers Is Nothing OrElse (Not _Commande.NumeroTiers.IsValid) Then SelectTiers.Reset()

            'Restart les events
            AddHandler lblDateValeur.Enter, AddressOf lblDateSaisie_Enter
            AddHandler lblDateValeur.Validated, AddressOf lblDateSaisie_Validated
            ' Unlocks with the same Guid that the lock returned, once all programmatic changes are
            ' done.
            _Commande.UnlockDataStateValue(stateValue)
            _IsProcessing_Reset = False
            ' Runs after the guard is cleared, so any Reset it triggers is not blocked.
            MajAfficheTypeFacture()
        End Sub

        Private Function GiveCommandeInitiale() As Commande
            ' No year selected means no commande can be built.
            If ctlAnnee.Annee Is Nothing Then Return Nothing

            Dim typeFacInit As String
            ' Without a bon the default invoice type depends on the year: "F" before 2021 and "O"
            ' from 2021 on; with a bon, the bon's default is used in both cases.
            If ctlAnnee.Annee < 2021 Then
                typeFacInit = If(_Bon Is Nothing, "F", _Bon.TypeFactureDefaut)
            Else
                typeFacInit = If(_Bon Is Nothing, "O", _Bon.TypeFactureDefaut)
            End If

            Dim res As Commande
            If _Mode = ModeMajObjet.Ajout Then
                Dim c As New Commande
                ' The initial year, when set, takes precedence over the selector; it also picks
                ' the prestation and its organisme from the dictionary.
                c.Annee = If(_InitAnnee IsNot Nothing, _InitAnnee.Copy, ctlAnnee.Annee)
                c.Organisme = _Prestations(c.Annee).Organisme
                c.Prestation = _Prestations.Item(c.Annee)
                c.TypeFacture = typeFacInit
                ' Only type "R" gets a default payment type, "C"; every other type starts with
                ' none.
                c.TypePaiement = If(typeFacInit = "R", "C", String.Empty)
                c.BonCommandeUid = If(_Bon Is Nothing, String.Empty, _Bon.UniqueId)
                res = c
            ElseIf _Mode = ModeMajObjet.Modif Then
                ' Each Reset starts from a new copy, so the snapshot itself is never edited.
                res = _InitCommande.Copy
            Else
                ' A mode other than Ajout or Modif is refused.
                Throw New InvalidOperationException("Le mode de mise à jour n'est pas initialisé correctement.")
            End If

            ' Related data is loaded for both modes before the commande is bound.
            res.LoadAllRelated()

            Return res
        End Function

        Private Sub GotoModifMode()
            _Mode = ModeMajObjet.Modif
            ' Reloads the saved commande and its editions, then snapshots it, so later Resets
            ' restart from what is stored.
            _Commande.Reload()
            _Commande.ReloadRelatedEditions()
            _InitCommande = _Commande.Copy
        End Sub

        Private Function CommandeValidator() As Boolean
            ' Without a bon, any commande passes this check.
            If _Bon Is Nothing Then Return True
            Return _Bon.ValidateCommande(_Commande)
        End Function

        ' Validation de la saisie
        Private Function Valider(ByVal action As AfterValidateAction) As Boolean
            'On force la validation de la datasource
            Dim st As String = _Commande.Commentaire
            ' Two assignments that end on the original value run the setter without changing the
            ' comment.
            _Commande.Commentaire = "ABCDEFGHIJKLMNOPQRSTUVWXYZ"
            _Commande.Commentaire = st

            'On force la validation du dbind
            dBindCommande.EndEdit()

            ' On supprime les articles à 0
            For Each art In _Commande.Articles
                ' Articles with a count of zero are deleted; ones deleted earlier but now nonzero
                ' are restored, so each save reflects the current counts.
                If art.NombreElement = 0 Then
                    art.Delete()
                Else
                    If art.DataState = DataState.Deleted Then art.Undelete()
                End If
            Next

            'MAJ
            _Commande.Validator = If(_Commande.FactureAnnule, Nothing, New ExternalEntityValidationFunc(AddressOf CommandeValidator))

            ' A commande with no active article is neither saved nor reported; false is returned
            ' without a message.
            If _Commande.Articles.ActiveItems.Count = 0 Then Return False

            _Commande.BonCommandeUid = If(_Bon Is Nothing, String.Empty, _Bon.UniqueId)

            Dim res As Boolean
            ' The event kind follows the mode at save time, before any action below switches it.
            If _Commande.SaveToDatabase Then
                If _Mode = ModeMajObjet.Ajout Then
                    OnCommandeUpdated(New CommandeUpdatedEventArgs(_Commande, ActionRealiseSurObjet.Creation))
                Else
                    OnCommandeUpdated(New CommandeUpdatedEventArgs(_Commande, ActionRealiseSurObjet.Modification))
                End If

                Select Case action
                    Case AfterValidateAction.CloseForm
                        Close()

                    Case AfterValidateAction.NewCommande
                        _Mode = ModeMajObjet.Ajout
                        ' Clearing the snapshot makes the following Reset build a fresh commande
                        ' in Ajout mode.
                        _InitCommande = Nothing
                        Reset()

                    Case AfterValidateAction.LoadForModif
                        GotoModifMode()
                        ' Reset follows the reload so the bindings show the stored state.
                        Reset()

                End Select

                res = True
            Else
                res = False
            End If

            ' Bindings are refreshed whether the save succeeded or not, so the fields show the
            ' commande's current values.
            dBindCommande.ResetBindings(False)

            Return res
        End Function

        ''' <summary>
        ''' Vérifie l'état de sauvegarde d'un objet et propose sa sauvegarde si nécessaire
        ''' </summary>
        Private Function CheckSaveState() As UserMessageResponse
            ' Vérifs
            If _Commande Is Nothing Then Return UserMessageResponse.None

            ' Mise à jour
            If _Commande.IsDirty AndAlso (_Commande.IsAllowedModification And (Not _Commande.IsReadOnly) And (Not LectureSeule)) Then
                ' The question is asked only for a dirty commande that may be modified and is not
                ' read-only in either the object or the form.
                Return UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Valider les modifications ?", "Cette commande a été modififiée. Voulez-vous enregistrer ces modifications avant de poursuivre ?")
            End If

            ' None means no question was asked; callers handle it apart from Yes and No.
            Return UserMessageResponse.None
        End Function

#End Region

    End Class

End Namespace
