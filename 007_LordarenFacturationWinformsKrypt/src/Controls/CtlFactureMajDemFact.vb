' Provides an editing panel for one billing request (DemandeFacturation): it loads the request,
' fills the debit due-date and invoice-grouping combos, and moves the request through save,
' validation, removal of validation, deletion, printing and export. Every action that changes the
' request calls MajCtl afterwards, so which buttons are visible and enabled always follows _Mode,
' TypeFacture and flags such as HasValidation, HasFactureWithTitre and
' HasFactureWithCommandeBellemex. Saved changes are reported through DemandeFacturationUpdated.
' Detail, title and print screens are not opened here; DemandeFacturationActionRequested asks the
' host to open them. Export goes through ExportMuse for types "F" and "P" and through
' ExportBellemex for type "O", and either path can record a transmission with SaveTransmission.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Controls

Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Objets.References

Imports ComponentFactory.Krypton.Toolkit

Imports System.ComponentModel
Imports System.IO
Imports System.Windows.Forms
Imports Lordaren.Facturation.Process.Export
Imports Lordaren.InterServices.Objets
Imports Lordaren.Bellemex.Process

Namespace Controls
''' <summary>
''' Declared NotInheritable, so the button rules in MajCtl and the handlers below cannot be changed
''' by a subclass.
''' </summary>
Public NotInheritable Class CtlFactureMajDemFact
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

#Region " Member variables "

    ''' <summary>
    ''' Carries the request and the action done to it: Update after a save or transmission, Delete
    ''' after a deletion, Abandon when the user clears the panel. It is raised only after
    ''' SaveToDatabase reports success, except for the detail and print requests further down.
    ''' </summary>
    Public Event DemandeFacturationUpdated As EventHandler(Of DemandeFacturationUpdatedEventArgs)
    ''' <summary>
    ''' The listener receives the request and a ControleDemandeFacturationAction value and decides
    ''' itself how to show detail, titles, invoice prints or debit notices.
    ''' </summary>
    Public Event DemandeFacturationActionRequested As EventHandler(Of DemandeFacturationEventArgs)

    ''' <summary>
    ''' Stays Nothing while the panel is empty. LoadDemandeFacturation sets it and Reset clears it.
    ''' The handlers that open other screens check it for Nothing first.
    ''' </summary>
    Private _DemFact As DemandeFacturation
    ''' <summary>
    ''' Starts as Nouveau and becomes Modification only in LoadDemandeFacturation. While it is
    ''' Nouveau, MajCtl hides every input and button.
    ''' </summary>
    Private _Mode As GallaTor.Objets.Core.ModeMajObjet
    ''' <summary>
    ''' Set only in the constructor from DEMFACT_FORCE_EXPORT. It allows export even when titles or
    ''' BELLEMEX orders exist.
    ''' </summary>
    Private ReadOnly _AllowForceExport As Boolean

    ''' <summary>
    ''' Passed to the BELLEMEX export only.
    ''' </summary>
    Private _IgnoredAnomaliesSet As AnomalieTiersSet

#End Region

#Region " Public methods "

    ''' <summary>
    ''' Raises the event only. Btn_Effacer_Click raises the same event directly instead of calling
    ''' this.
    ''' </summary>
    Private Sub OnDemandeFacturationUpdated(ByVal e As DemandeFacturationUpdatedEventArgs)
        RaiseEvent DemandeFacturationUpdated(Me, e)
    End Sub

    Private Sub OnDemandeFacturationActionRequested(ByVal e As DemandeFacturationEventArgs)
        RaiseEvent DemandeFacturationActionRequested(Me, e)
    End Sub

    ''' <summary>
    ''' The parameter read is guarded by DesignMode, so the designer does not query the parameter
    ''' store while it builds the control.
    ''' </summary>
    Public Sub New()
        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        Me._Mode = GallaTor.Objets.Core.ModeMajObjet.Nouveau
        If Not Me.DesignMode Then
            Me._AllowForceExport = RefParamDivers.GetBooleanParam("DEMFACT_FORCE_EXPORT")
        End If

    End Sub

    ''' <summary>
    ''' Callers must set this before the user exports a type "O" request, because
    ''' ExporterVersBellemex passes it unchanged to ExportBellemex.ExporterBellemex. A Nothing value
    ''' is passed on as Nothing.
    ''' </summary>
    Public Property IgnoredAnomaliesSet As AnomalieTiersSet
        Get
            Return Me._IgnoredAnomaliesSet
        End Get
        Set(value As AnomalieTiersSet)
            Me._IgnoredAnomaliesSet = value
        End Set
    End Property

    ''' <summary>
    ''' Passing Nothing does the same as Reset. Any other value becomes the current request: the
    ''' combos are rebuilt, the binding source is pointed at it, the mode switches to Modification,
    ''' and MajCtl recomputes the buttons. The cursor and status are restored at the end.
    ''' </summary>
    Public Sub LoadDemandeFacturation(ByVal demFact As DemandeFacturation)
        ' ************************************************************
        ' Chargement de la demande de facturation
        ' ************************************************************
        If demFact Is Nothing Then
            Me.Reset()
            Exit Sub
        End If

        Me.ParentCursorSetHourglass()

        Me._DemFact = demFact
        Me.ParentStatusSetInfo(FormIcons.Ouvrir, "Chargement de la demande de facturation {0} en cours ...".ToFormatInvariant(Me._DemFact.LibelleNumeroDemandeComplet))
        ' Runs before the combos and bindings are built, so any statistics shown through
        ' dBind_DemFact are already loaded when the binding attaches.
        demFact.LoadStatitiques(False)

        ' Initialisation des listes déroulantes
        Dim intDureeMinPrele As Integer? = RefParamDivers.GetNombreParam("PREL_AUTO_MIN_JOURS")
        ' Both limits are day offsets from the request's creation date. A missing value throws
        ' ParamDiversNotSetException before any combo is filled.
        Dim intDureeMaxPrele As Integer? = RefParamDivers.GetNombreParam("PREL_AUTO_MAX_JOURS")
        Dim colDates As DateComboItemCollection
        Dim eche As EcheancePrelAuto
        Dim dic As RefDiversComboItemCollection

        ' LISTES DES ECHEANCES POSSIBLES
        If Not intDureeMinPrele.HasValue Then Throw New ParamDiversNotSetException("PREL_AUTO_MIN_JOURS", TypeValeurParam.Nombre)
        If Not intDureeMaxPrele.HasValue Then Throw New ParamDiversNotSetException("PREL_AUTO_MAX_JOURS", TypeValeurParam.Nombre)

        ' A new, empty collection is used for every load. Non-"P" requests therefore show no due
        ' dates, and nothing from a previously loaded request remains.
        colDates = New DateComboItemCollection

        ' Only automatic-debit requests ("P") get a list of due dates. For "F" and "O", MajCtl
        ' also disables the list.
        If Me._DemFact.TypeFacture = "P" Then
            ' Example: with PREL_AUTO_MIN_JOURS = 5 and PREL_AUTO_MAX_JOURS = 30, a request
            ' created on day D lists the debit due dates from D+5 to D+30, as returned by
            ' EcheancePrelAutoCollection.Load.
            For Each eche In EcheancePrelAutoCollection.Load(Me._DemFact.DateCreation.AddDays(intDureeMinPrele.Value), Me._DemFact.DateCreation.AddDays(intDureeMaxPrele.Value))
                ' Set before LibelleComplet is read on the next line, because that label is built
                ' relative to the reference date.
                eche.DateReferenceLibelle = Me._DemFact.DateCreation
                ' Each item keeps the EcheancePrelAuto as its model, keyed by DateEchange.
                ' UpdateEcheances later reads it back through SelectedModel to get DateReglement.
                colDates.Add(eche.DateEchange,
                             eche.LibelleComplet,
                             eche)
            Next
        End If

        Me.cmbEchPrelevement.Initialize(colDates)

        ' LISTES DES FACTURES POSSIBLES POUR REGROUPEMENT
        dic = New RefDiversComboItemCollection
        ' Only the grouping choices offered by the request's invoice collection are listed. An
        ' empty collection leaves the combo empty.
        For Each reg As RefFacturationDivers In Me._DemFact.Factures.RegroupementPossibles
            dic.Add(reg)
        Next

        Me.cmbRegroupementFactures.Initialize(dic)

        ' ATTACHEMENT DES DONNEES
        Me.dBind_DemFact.DataSource = Me._DemFact

        ' PASSAGE EN MODIFICATION
        Me._Mode = GallaTor.Objets.Core.ModeMajObjet.Modification

        ' MISE A JOUR DE L'AFFICHAGE
        Me.MajCtl()

        ' Status and cursor are restored only when the load completes. If a parameter exception is
        ' thrown earlier, these lines are not reached.
        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()
    End Sub

    ''' <summary>
    ''' Returns the panel to the empty Nouveau state. Binding to the DemandeFacturation type instead
    ''' of Nothing keeps the bound controls attached to the property layout while no object is
    ''' shown.
    ''' </summary>
    Public Sub Reset()
        Me._DemFact = Nothing
        Me.dBind_DemFact.DataSource = GetType(DemandeFacturation)
        Me.cmbEchPrelevement.Clear()
        Me.cmbRegroupementFactures.Clear()

        Me._Mode = GallaTor.Objets.Core.ModeMajObjet.Nouveau
        Me.MajCtl()
    End Sub

#End Region

#Region " Private methods "

    ''' <summary>
    ''' Recomputes visibility and enabled state from the current request. It is called after every
    ''' load, reset, save, validation and export, so any new button must be handled here in both
    ''' branches.
    ''' </summary>
    Private Sub MajCtl()
        ' When there is no request or it is not loaded yet, every control is hidden and the method
        ' stops. No property of the request is read in this state.
        If Me._DemFact Is Nothing Or Me._Mode = GallaTor.Objets.Core.ModeMajObjet.Nouveau Then
            Me.Btn_Valider.Visible = False
            Me.Btn_OterValidation.Visible = False
            Me.Btn_Supprimer.Visible = False
            Me.Btn_Effacer.Visible = False
            Me.Btn_Modifier.Visible = False
            Me.Btn_Imprimer.Visible = False
            Me.Btn_Exporter.Visible = False
            Me.Btn_MajTitres.Visible = False
            Me.Btn_ViewDetail.Visible = False
            Me.Btn_PrintFacSimile.Visible = False
            Me.Btn_PrintAvisPrel.Visible = False
            Me.Txt_NumDemande.Visible = False
            Me.DtPick_DtCreation.Visible = False
            Me.DtPick_DtValidation.Visible = False
            Me.Lbl_IdDemFact.Visible = False
            Me.Txt_TypeFacture.Visible = False
            Me.txtTotalTtc.Visible = False
            Me.cmbEchPrelevement.Visible = False
            Me.txtTauxRemise.Visible = False
            Me.Txt_LibelleObjet.Visible = False
            Me.cmbRegroupementFactures.Visible = False
            Me.DtPick_DtTransmission.Visible = False
            Me.Txt_UtilisateurTransmission.Visible = False
            Me.Txt_ModeTransmission.Visible = False
            Me.Txt_Observations.Visible = False
            Exit Sub
        End If

        ' TYPE DE FACTURE
        Select Case Me._DemFact.TypeFacture
            ' Type "F": the facsimile print is available once the request is validated and at
            ' least one invoice has a title. The due-date list and debit notices are disabled.
            Case "F"
                ' MUSE
                Me.Btn_Exporter.Text = "Créer un export MUSE"
                Me.Btn_PrintFacSimile.Enabled = Me._DemFact.HasValidation And Me._DemFact.HasFactureWithTitre
                Me.cmbEchPrelevement.ListeEnabled = False
                Me.Btn_PrintAvisPrel.Enabled = False
            ' Type "P": a due date can be chosen only until validation. After validation, debit
            ' notices become printable once some invoice has a title.
            Case "P"
                ' MUSE - PRELEVEMENT AUTO
                Me.Btn_Exporter.Text = "Créer un export MUSE"
                Me.Btn_PrintFacSimile.Enabled = False
                Me.cmbEchPrelevement.ListeEnabled = Not Me._DemFact.HasValidation
                ' si des titres sont créés, permettre les impressions des avis de prélèvement  
                Me.Btn_PrintAvisPrel.Enabled = Me._DemFact.HasValidation And Me._DemFact.HasFactureWithTitre
            ' Type "O" follows the same button rules as "F"; only the export label differs.
            Case "O"
                ' BELLEMEX
                Me.Btn_Exporter.Text = "Créer un export BELLEMEX"
                Me.Btn_PrintFacSimile.Enabled = Me._DemFact.HasValidation And Me._DemFact.HasFactureWithTitre
                Me.cmbEchPrelevement.ListeEnabled = False
                Me.Btn_PrintAvisPrel.Enabled = False
            ' Any other type code throws before the buttons are shown. An unexpected TypeFacture
            ' therefore stops the refresh instead of showing buttons in an undefined state.
            Case Else
                Throw New NotSupportedException("Le type de facture de cette demande ('{0}') n'est pas pris en charge.".ToFormatInvariant(Me._DemFact.TypeFacture))
        End Select

        ' Visibility is set only after the type switch succeeds, so an unsupported type leaves the
        ' buttons as the previous state left them.
        Me.Btn_Valider.Visible = True
        Me.Btn_OterValidation.Visible = True
        Me.Btn_Supprimer.Visible = True
        Me.Btn_Effacer.Visible = True
        Me.Btn_Modifier.Visible = True
        Me.Btn_Imprimer.Visible = True
        Me.Btn_Exporter.Visible = True
        Me.Btn_PrintFacSimile.Visible = True
        Me.Btn_MajTitres.Visible = True
        Me.Btn_ViewDetail.Visible = True
        Me.Btn_PrintAvisPrel.Visible = True
        Me.Txt_NumDemande.Visible = True
        Me.DtPick_DtCreation.Visible = True
        Me.DtPick_DtValidation.Visible = True
        Me.Txt_TypeFacture.Visible = True
        Me.txtTotalTtc.Visible = True
        Me.cmbEchPrelevement.Visible = True
        Me.txtTauxRemise.Visible = True
        Me.Txt_LibelleObjet.Visible = True
        Me.cmbRegroupementFactures.Visible = True
        ' The transmission date, user and mode fields appear only once the request is validated,
        ' because a transmission is recorded only after validation (export or print).
        Me.DtPick_DtTransmission.Visible = Me._DemFact.HasValidation
        Me.Txt_UtilisateurTransmission.Visible = Me._DemFact.HasValidation
        Me.Txt_ModeTransmission.Visible = Me._DemFact.HasValidation
        Me.Txt_Observations.Visible = True

        ' Identifiant table
        If Me._DemFact.IdDemandeFacturation > 0 Then
            Me.Lbl_IdDemFact.Text = "ID : {0}".ToFormatInvariant(Me._DemFact.IdDemandeFacturation)
            Me.Lbl_IdDemFact.Visible = True
        End If

        ' ACTIVER LA MODIF DU REGROUPEMENT DES FACTURES SI PAS ENCORE VALIDE
        Me.cmbRegroupementFactures.ListeEnabled = Not Me._DemFact.HasValidation

        ' GESTION DES BOUTONS
        Me.Btn_Effacer.Enabled = True
        ' Editing, validating and deleting are all allowed only before validation. Validation is
        ' the point after which the request is read-only here.
        Me.Btn_Modifier.Enabled = Not Me._DemFact.HasValidation
        Me.Btn_Valider.Enabled = Not Me._DemFact.HasValidation
        ' Validation can be removed only while no invoice has a title or an BELLEMEX order.
        Me.Btn_OterValidation.Enabled = Me._DemFact.HasValidation And Not Me._DemFact.HasFactureWithTitre And Not Me._DemFact.HasFactureWithCommandeBellemex
        ' Example for export: HasValidation = True and HasFactureWithTitre = True give a disabled
        ' export unless _AllowForceExport is True, in which case only HasValidation counts.
        Me.Btn_Supprimer.Enabled = Not Me._DemFact.HasValidation
        ' Printing and export both require validation. Export also requires no title and no
        ' BELLEMEX order, unless DEMFACT_FORCE_EXPORT allows forcing it.
        Me.Btn_Imprimer.Enabled = Me._DemFact.HasValidation

        ' ACTIVATION DU BOUTON D'EXPORT EN CAS DE VALIDATION (SANS TITRE NI COMMANDE SAUF SI FORCE EXPORT ALLOWED)
        Me.Btn_Exporter.Enabled = If(Me._AllowForceExport, Me._DemFact.HasValidation, Me._DemFact.HasValidation And Not Me._DemFact.HasFactureWithTitre And Not Me._DemFact.HasFactureWithCommandeBellemex)

        Me.Btn_ViewDetail.Enabled = True
        ' Title updates are meaningful only after validation has created the invoices.
        Me.Btn_MajTitres.Enabled = Me._DemFact.HasValidation

        ' The object label is locked once validated, in line with Btn_Modifier being disabled.
        Me.Txt_LibelleObjet.ReadOnly = Me._DemFact.HasValidation

    End Sub

    ''' <summary>
    ''' Records date, mode and current user, then saves and notifies listeners. Modes used here: "M"
    ''' after a MUSE export, "O" after BELLEMEX, "P" after printing.
    ''' </summary>
    Private Sub SaveTransmission(ByVal dtTrans As Date, ByVal mode As String)
        ' Writes the three transmission fields and saves at once. Listeners are notified whatever
        ' SaveToDatabase returns, because its result is not checked.
        With Me._DemFact
            .DateTransmission = dtTrans
            .ModeTransmission = mode
            ' The recorded user is the application user name of the session user, not a value
            ' typed in the panel.
            .UtilisateurTransmission = Me.CurrentUser.ApplicationUserName
            .SaveToDatabase()
        End With

        ' Notifying after the save lets the host refresh its list with the new transmission
        ' fields.
        Me.OnDemandeFacturationUpdated(New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Update))

    End Sub

    ''' <summary>
    ''' Copies the chosen debit due date into the request before a save or validation. It returns
    ''' False only for a "P" request with no due date selected, which makes the caller abort. Other
    ''' types always return True without change.
    ''' </summary>
    Private Function UpdateEcheances() As Boolean
        Dim eche As EcheancePrelAuto

        If Me._DemFact.TypeFacture = "P" Then
            ' The combo returns the EcheancePrelAuto model stored in LoadDemandeFacturation. The
            ' cast expects that type.
            eche = CType(Me.cmbEchPrelevement.SelectedModel, EcheancePrelAuto)

            If eche Is Nothing Then
                Return False
            End If

            ' The request keeps the settlement date of the due date, not the due date itself.
            Me._DemFact.DateReglement = eche.DateReglement
        End If

        Return True

    End Function

#Region " Traitements "

    ''' <summary>
    ''' MUSE export for "F" and "P" requests. It checks third parties, asks for a folder, writes the
    ''' export files, then offers to mail them to accounting and to record a transmission, and
    ''' finally re-evaluates the invoice statuses. Each early stop resets the status and cursor and
    ''' calls MajCtl.
    ''' </summary>
    Private Sub ExporterVersMuse()
        Dim exp As ExportMuse
        Dim usrsett As FacturationUserSettings
        Dim dir As DirectoryInfo
        Dim result As ExportFactureResult
        Dim bTransmissionOK As Boolean
        Dim usr As Lordaren.Progs.Objets.Security.LordarenUser

        ' Does nothing for an empty or unvalidated request, matching the enabled state of
        ' Btn_Exporter.
        If Me._DemFact Is Nothing OrElse Not Me._DemFact.HasValidation Then
            Exit Sub
        End If
        exp = New ExportMuse(Me._DemFact)
        usrsett = New FacturationUserSettings

        Me.ParentCursorSetHourglass()

        ' DOSSIER DESTINATION
        dir = New DirectoryInfo(usrsett.ExportMuseFolder)
        ' A remembered folder that no longer exists is ignored, so the dialog opens at its default
        ' path instead of failing.
        If Not Directory.Exists(dir.FullName) Then
            dir = Nothing
        End If

        ' TEST DES TIERS 
        Me.ParentStatusSetInfo(FormIcons.Processing, "Test de la validité des tiers en cours ...")
        ' Third-party validation runs before the folder dialog, so an invalid request never asks
        ' the user for a destination.
        If Not exp.ValiderTiers() Then
            Me.MajCtl()
            Me.ParentResetAllStatusInfo()
            Me.ParentCursorSetDefaut()
            Exit Sub
        End If

        ' DOSSIER DESTINATION
        Me.ParentStatusSetInfo(FormIcons.Ouvrir, "Sélection du répertoire de destination des fichiers d'export MUSE ...")
        Me.dial_Folder.Description = "Sélectionner le répertoire d'extraction des fichiers MUSE"
        If dir IsNot Nothing Then
            Me.dial_Folder.SelectedPath = dir.FullName
        End If
        ' Cancel or an empty path ends the export without writing any file.
        If Me.dial_Folder.ShowDialog <> DialogResult.OK OrElse String.IsNullOrEmpty(Me.dial_Folder.SelectedPath) Then
            Me.MajCtl()
            Me.ParentResetAllStatusInfo()
            Me.ParentCursorSetDefaut()
            Exit Sub
        End If

        ' The chosen folder is stored in the user settings so the next export starts there.
        usrsett.ExportMuseFolder = Me.dial_Folder.SelectedPath

        ' Création du fichier Munix / Win
        Me.ParentStatusSetInfo(FormIcons.Disquette, "Création des fichiers d'export MUSE ...")

        ' The export's second argument is the size of its check sample (the first cheptels); 0 makes none.
        result = If(GallaTor.Config.ApplicationContext.ModeTest,
                    exp.ExporterInterfaceFacture(Me.dial_Folder.SelectedPath, 0),
                    exp.ExporterInterfaceFacture(Me.dial_Folder.SelectedPath, 0))
        ' A Nothing result and a failed result are handled alike: the export stops before any mail
        ' or transmission step.
        If result Is Nothing OrElse Not result.Passed Then
            Me.MajCtl()
            Me.ParentResetAllStatusInfo()
            Me.ParentCursorSetDefaut()
            Exit Sub
        End If

        ' ***************************************************************************************
        ' TITRE DE RECETTE POUR PRELEVEMENT AUTOMATIQUE
        '   + demande d'envoyer un mail au service comptable
        ' TITRE DE RECETTE POUR FACTURATION
        '   + la bordereau + tous les titres => mail uniquement (pas de transmission papier)
        ' ***************************************************************************************

        ' demande de confirmation pour accomplissement de tâches
        bTransmissionOK = False
        ' CType throws if the current user is not a LordarenUser.
        usr = CType(Me.CurrentUser, Lordaren.Progs.Objets.Security.LordarenUser)
        ' The mail step is optional. If the user declines, bTransmissionOK stays False and the
        ' later question about recording a transmission is asked.
        If UserMessage.MessageQuestion(MessageQuestionType.YesNo,
                                       "Transmission à la comptabilité",
                                       "Voulez-vous transmettre automatiquement par mail le fichier généré au service comptable ?") = UserMessageResponse.Yes Then

            ' Placeholders: {0} invoice count, {1} the kind of document, {2} the request label,
            ' {3} the user's name. Each branch below fills all four and adds its own closing
            ' request.
            Dim body As String = "L'utilisateur '{3}' vient de générer un fichier d'import MUSE à intégrer.<BR/>" &
                                 "Ce fichier en pièce jointe de ce mail correspond à une demande de facturation composée de {0} {1} et référencée sous le n°{2}.<BR/>"

            ' "P" requests describe the content as automatic debits and ask accounting for a
            ' summary slip. Other types ask for original titles as well, which the user then
            ' posts.
            If Me._DemFact.TypeFacture = "P" Then

                body = body.ToFormatInvariant(Me._DemFact.NombreFactures,
                                              "prélèvement(s) automatique(s)",
                                              Me._DemFact.LibelleNumeroDemandeComplet,
                                              usr.NomPrenom)

                body &= "<BR/>Merci de transmettre à l'utilisateur un bordereau récapitulatif comportant les n° de titres affectés à chaque prélèvement." &
                        "<BR/>L'utilisateur se chargera d'envoyer un avis de prélèvement pour chaque titre généré dans ce lot."

            Else

                body = body.ToFormatInvariant(Me._DemFact.NombreFactures,
                                              "factures(s) ",
                                              Me._DemFact.LibelleNumeroDemandeComplet,
                                              usr.NomPrenom)

                body &= "<BR/>Merci de transmettre à l'utilisateur un bordereau récapitulatif comportant les n° de titres affectés ainsi qu'un original de chaque titre." &
                        "<BR/>L'utilisateur se chargera d'envoyer ces titres au courrier."

            End If

            ' The zip produced by the export and its external third parties are attached. The
            ' returned flag decides whether a transmission is recorded.
            bTransmissionOK = ExportMuse.EnvoyerMailFichierExport(usr,
                                                                  "Transmission d'un fichier d'import MUSE - " & Me._DemFact.LibelleNumeroDemandeComplet,
                                                                  body,
                                                                  result.ZipFile,
                                                                  result.TiersExternes)

            ' On failure the user gets a critical message and then the question about recording
            ' the transmission manually.
            If Not bTransmissionOK Then
                UserMessage.MessageCritical("Erreur de transmission de fichier par mail",
                                            "La transmission du fichier par mail a échouée, veuillez réaliser le mail vous-même ou contacter Paul MARTIN.")
            End If

            ' In test mode a successful mail does not record a transmission, so the request keeps
            ' no transmission trace from test runs.
            If bTransmissionOK AndAlso Not GallaTor.Config.ApplicationContext.ModeTest Then
                Me.SaveTransmission(Date.Now.Date, "M")
            End If

        End If

        ' Reached after a failed mail, after declining the mail, and also after a successful mail
        ' in test mode, because bTransmissionOK is True only in that last case and the question is
        ' skipped.
        If Not bTransmissionOK AndAlso UserMessage.MessageQuestion(MessageQuestionType.YesNo,
                                                                   "Enregistrement de la transmission à la comptabilité",
                                                                   "En l'absence d'envoi automatique du fichier par mail au service comptable, voulez-vous malgré tout enregistrer une date de transmission pour cette demande ?") = UserMessageResponse.Yes Then
            Me.SaveTransmission(Date.Now.Date, "M")
        End If

        ' MISE A JOUR STATUT DES FACTURES
        Me._DemFact.EvaluateStatutFactures()

        ' ************************************
        ' FIN DU PROCESSUS 
        Me.MajCtl()
        ' The statuses are re-evaluated before this refresh, so HasFactureWithTitre-based buttons
        ' reflect any change made by the export.
        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()

    End Sub

    ''' <summary>
    ''' BELLEMEX export for "O" requests. It uses the same folder selection and settings memory as
    ''' the MUSE path but does no third-party check and sends no mail. The user only chooses whether
    ''' to record a transmission with mode "O".
    ''' </summary>
    Private Sub ExporterVersBellemex()
        Dim exp As ExportBellemex
        Dim usrsett As FacturationUserSettings
        Dim dir As DirectoryInfo
        Dim result As ExportFactureResult

        If Me._DemFact Is Nothing OrElse Not Me._DemFact.HasValidation Then
            Exit Sub
        End If
        exp = New ExportBellemex(Me._DemFact)
        usrsett = New FacturationUserSettings

        Me.ParentCursorSetHourglass()

        ' DOSSIER DESTINATION
        dir = New DirectoryInfo(usrsett.ExportBellemexFolder)
        ' A stale remembered folder is dropped so the dialog does not open on a missing path.
        If Not Directory.Exists(dir.FullName) Then
            dir = Nothing
        End If
        Me.ParentStatusSetInfo(FormIcons.Ouvrir, "Sélection du répertoire de destination des fichiers d'export BELLEMEX ...")
        Me.dial_Folder.Description = "Sélectionner le répertoire d'extraction des fichiers BELLEMEX"
        If dir IsNot Nothing Then
            Me.dial_Folder.SelectedPath = dir.FullName
        End If
        If Me.dial_Folder.ShowDialog <> DialogResult.OK OrElse String.IsNullOrEmpty(Me.dial_Folder.SelectedPath) Then
            Me.MajCtl()
            Me.ParentResetAllStatusInfo()
            Me.ParentCursorSetDefaut()
            Exit Sub
        End If

        ' Stored before the export runs, so the folder is remembered even if the export then
        ' fails.
        usrsett.ExportBellemexFolder = Me.dial_Folder.SelectedPath

        Me.ParentStatusSetInfo(FormIcons.Disquette, "Création des fichiers d'export BELLEMEX ...")
        ' The anomaly set from IgnoredAnomaliesSet is passed unchanged to the exporter.
        result = exp.ExporterBellemex(Me.dial_Folder.SelectedPath, Me.IgnoredAnomaliesSet)

        ' On success, ZipFile.FullName is shown to the user, who may then record the transmission.
        If result IsNot Nothing AndAlso result.Passed Then
            UserMessage.MessageInformation("Création de l'export BELLEMEX terminé.",
                                            "L'export BELLEMEX a été généré avec succès." & Environment.NewLine & "Le fichier est disponible sous {0}.",
                                            result.ZipFile.FullName)
            If UserMessage.MessageQuestion(MessageQuestionType.YesNo,
                                           "Enregistrement de la transmission vers BELLEMEX",
                                           "Voulez-vous enregistrer le fait que cette demande a été transmise vers BELLEMEX ?") = UserMessageResponse.Yes Then
                Me.SaveTransmission(Date.Now.Date, "O")
            End If
        Else
            ' Failure only shows a message. No transmission is recorded, and the statuses are
            ' still re-evaluated below.
            UserMessage.MessageCritical("Erreur dans l'export BELLEMEX",
                                        "La génération de l'export BELLEMEX a échoué.")
        End If


        ' MISE A JOUR STATUT DES FACTURES
        Me._DemFact.EvaluateStatutFactures()

        ' ************************************
        ' FIN DU PROCESSUS 
        Me.MajCtl()
        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()

    End Sub

#End Region

#End Region

#Region " Events handler "

    ''' <summary>
    ''' Tells listeners the edit was abandoned, with the current request (possibly Nothing), then
    ''' empties the panel without saving anything.
    ''' </summary>
    Private Sub Btn_Effacer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Effacer.Click
        RaiseEvent DemandeFacturationUpdated(Me, New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Abandon))
        Me.Reset()
    End Sub

    ''' <summary>
    ''' Saves the edits made through the bound controls and the chosen due date, then empties the
    ''' panel. If no due date is chosen for a "P" request, nothing is saved and the panel stays
    ''' loaded.
    ''' </summary>
    Private Sub Btn_Modifier_Click(sender As Object, e As EventArgs) Handles Btn_Modifier.Click
        Dim modif As Boolean

        Me.ParentCursorSetHourglass()

        If Me.UpdateEcheances() Then

            Me.ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement des modifications de la demande de facturation {0} en cours ...".ToFormatInvariant(Me._DemFact.LibelleNumeroDemandeComplet))
            ' SaveToDatabase returns whether a change was written. Listeners are notified only
            ' when it returns True.
            modif = Me._DemFact.SaveToDatabase()

            ' RAFRAICHISSEMENT ET MISE A JOUR DES CONTROLES
            Me.MajCtl()

            If modif Then
                Me.OnDemandeFacturationUpdated(New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Update))
            End If

            Me.ParentResetAllStatusInfo()
            Me.ParentCursorSetDefaut()

            ' The panel is cleared after every attempt to save, whether or not anything was
            ' written.
            Me.Reset()

        Else
            Me.ParentCursorSetDefaut()
        End If

    End Sub

    ''' <summary>
    ''' Prints the request through PrintEtatDemandeFacturation. An invalid third-party check only
    ''' asks for confirmation here, whereas the MUSE export stops on it.
    ''' </summary>
    Private Sub Btn_Imprimer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Imprimer.Click
        Dim exp As ExportMuse

        If Me._DemFact Is Nothing OrElse Not Me._DemFact.HasValidation Then
            Exit Sub
        End If

        exp = New ExportMuse(Me._DemFact)

        Me.ParentCursorSetHourglass()

        ' TEST DES TIERS 
        Me.ParentStatusSetInfo(FormIcons.Processing, "Test de la validité des tiers en cours ...")
        ' Answering No ends the process; answering Yes goes on to the print dialog.
        If Not exp.ValiderTiers() Then
            If UserMessage.MessageQuestion(MessageQuestionType.YesNo,
                                           "Continuer l'impression ?",
                                           "La demande de facturation n'est pas valide pour le service Comptabilité, voulez-vous poursuivre quand même ?") = UserMessageResponse.No Then
                ' FIN DU PROCESSUS 
                Me.ParentResetAllStatusInfo()
                Me.ParentCursorSetDefaut()
                Exit Sub
            End If
        End If

        Me.ParentStatusSetInfo(FormIcons.Imprime, "Impression de la demande de facturation en cours ...")
        ' The print form is disposed by Using once the modal dialog and the transmission question
        ' are done.
        Using winf As New Lordaren.Facturation.Winforms.Krypton.Forms.Editions.PrintEtatDemandeFacturation(Me._DemFact, "Impression d'une demande de facturation")
            ' AFFICHAGE MODAL
            winf.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent, Me.ParentForm)

            ' The question is asked only when more than the cover page was printed and the request
            ' has no transmission yet. Answering Yes records mode "P" for today.
            If Not winf.UniquementPageGarde And Not Me._DemFact.HasTransmission AndAlso UserMessage.MessageQuestion(MessageQuestionType.YesNo,
                                                                                                              "Enregistrement de la transmission à la comptabilité",
                                                                                                              "L'impression que vous venez de réaliser sera-t'elle le document transmis au service comptabilité pour cette demande ?") = UserMessageResponse.Yes Then
                Me.SaveTransmission(Date.Now.Date, "P")

            End If
        End Using

        ' FIN DU PROCESSUS 
        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()

    End Sub

    ''' <summary>
    ''' "F" and "P" export to MUSE, "O" to BELLEMEX.
    ''' </summary>
    Private Sub Btn_Exporter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_Exporter.Click
        ' ***************************************************************************************
        ' GÉNÉRATION DE L'EXPORT DE LA FACTURE
        ' ***************************************************************************************
        Select Case Me._DemFact.TypeFacture
            ' Routes to the export that matches the type code, using the same codes as MajCtl.
            Case "F", "P"
                Me.ExporterVersMuse()
            Case "O"
                Me.ExporterVersBellemex()
            Case Else
                ' Same message as in MajCtl for an unsupported type code.
                Throw New NotSupportedException("Le type de facture de cette demande ('{0}') n'est pas pris en charge.".ToFormatInvariant(Me._DemFact.TypeFacture))
        End Select

    End Sub

    ''' <summary>
    ''' Removing validation makes the due dates and invoice grouping editable again. Nothing is
    ''' saved unless OterValidationDemande returns True.
    ''' </summary>
    Private Sub Btn_OterValidation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OterValidation.Click
        '******************************************************************************
        ' OTER LA VALIDATION POUR MODIFICATION DES ECHEANCES OU REGROUPEMENT FACTURES
        '******************************************************************************
        Dim strMess As String

        If Me._DemFact.OterValidationDemande Then
            Me.ParentCursorSetHourglass()

            strMess = "Enregristrement de la suppression de la validation de la demande de facturation {0} en cours ...".ToFormatInvariant(Me._DemFact.LibelleNumeroDemandeComplet)
            Me.ParentStatusSetInfo(FormIcons.Disquette, strMess)
            ' On a successful save listeners are notified. On failure the request is reloaded so
            ' it shows the stored state instead of the in-memory change.
            If Me._DemFact.SaveToDatabase() Then
                Me.OnDemandeFacturationUpdated(New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Update))
            Else
                Me._DemFact.Reload()
            End If

            ' MISE A JOUR STATUT DES FACTURES
            Me._DemFact.EvaluateStatutFactures()

            ' FIN DU PROCESSUS 
            Me.MajCtl()
            Me.ParentResetAllStatusInfo()
            Me.ParentCursorSetDefaut()
        End If
    End Sub

    ''' <summary>
    ''' Validates the request, which creates its invoices when they do not exist yet. The chosen due
    ''' date is copied first, so a "P" request without a due date is never validated.
    ''' </summary>
    Private Sub Btn_Valider_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Valider.Click
        '******************************************************************
        ' VALIDATION DE LA DEMANDE DE FACTURATION
        ' => CREATION DES FACTURES SI ELLES N'EXISTENT PAS
        '******************************************************************
        Dim strMess As String

        Me.ParentCursorSetHourglass()

        ' AndAlso keeps ValiderDemande from running when UpdateEcheances returns False.
        If Me.UpdateEcheances() AndAlso Me._DemFact.ValiderDemande Then

            strMess = "Enregristrement de la validation de la demande de facturation {0} en cours ...".ToFormatInvariant(Me._DemFact.LibelleNumeroDemandeComplet)
            Me.ParentStatusSetInfo(FormIcons.Disquette, strMess)
            ' As with removing validation, a failed save is followed by Reload so the in-memory
            ' request returns to its stored state.
            If Me._DemFact.SaveToDatabase Then
                Me.OnDemandeFacturationUpdated(New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Update))
            Else
                Me._DemFact.Reload()
            End If

            ' MISE A JOUR STATUT DES FACTURES
            Me._DemFact.EvaluateStatutFactures()

        End If

        ' FIN DU PROCESSUS 
        Me.MajCtl()
        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()

    End Sub

    ''' <summary>
    ''' Marks the request deleted and saves it, then empties the panel. Listeners get a Delete
    ''' notice only when the save reports a write.
    ''' </summary>
    Private Sub Btn_Supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Supprimer.Click
        Dim strMess As String
        Dim modif As Boolean

        Me.ParentCursorSetHourglass()

        Me._DemFact.Delete()
        ' The save runs only if Delete actually set the state to Deleted. Otherwise modif stays
        ' False and no notice is raised.
        If Me._DemFact.DataState = GallaTor.Objets.Core.DataState.Deleted Then
            strMess = "Enregristrement de la suppression de la demande de facturation {0} en cours ...".ToFormatInvariant(Me._DemFact.LibelleNumeroDemandeComplet)
            Me.ParentStatusSetInfo(FormIcons.Disquette, strMess)
            modif = Me._DemFact.SaveToDatabase
        End If

        If modif Then
            Me.OnDemandeFacturationUpdated(New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Delete))
        End If

        ' FIN DU PROCESSUS 
        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()

        ' The panel is emptied whatever the outcome, so a deleted request is never left displayed.
        Me.Reset()

    End Sub

    ''' <summary>
    ''' Asks the host to show the invoice detail. The panel stays loaded afterwards, unlike the
    ''' print and title handlers below.
    ''' </summary>
    Private Sub Btn_ViewDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ViewDetail.Click
        Dim strMess As String

        ' An empty panel is just reset, so no request is sent with a Nothing request.
        If Me._DemFact Is Nothing Then
            ' cas où le bouton est activé automatiquement à la création du contrôle
            Me.Reset()
            Exit Sub
        End If

        Me.ParentCursorSetHourglass()

        strMess = "Chargement et ouverture du détail de la demande de facturation {0} en cours ...".ToFormatInvariant(Me._DemFact.LibelleNumeroDemandeComplet)
        Me.ParentStatusSetInfo(FormIcons.Ouvrir, strMess)

        ' Listeners handle this before the next line runs, so the Update notice that follows
        ' reflects any change made in the detail view.
        Me.OnDemandeFacturationActionRequested(New DemandeFacturationEventArgs(Me._DemFact, ControleDemandeFacturationAction.ShowDetailFactures))

        If Me._DemFact IsNot Nothing Then
            Me.OnDemandeFacturationUpdated(New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Update))
        End If

        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()

    End Sub

    ''' <summary>
    ''' Asks the host to open the invoice facsimile prints, sends an Update notice, then empties the
    ''' panel.
    ''' </summary>
    Private Sub Btn_PrintFacSimile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_PrintFacSimile.Click
        Dim strMess As String

        If Me._DemFact Is Nothing Then
            ' cas où le bouton est activé automatiquement à la création du contrôle
            Me.Reset()
            Exit Sub
        End If

        Me.ParentCursorSetHourglass()

        strMess = "Chargement et ouverture des factures (pour l'impression) de la demande de facturation {0} en cours ...".ToFormatInvariant(Me._DemFact.LibelleNumeroDemandeComplet)
        Me.ParentStatusSetInfo(FormIcons.Ouvrir, strMess)

        ' The host opens the print view. The status and cursor are reset only after the listener
        ' returns.
        Me.OnDemandeFacturationActionRequested(New DemandeFacturationEventArgs(Me._DemFact, ControleDemandeFacturationAction.ShowPrintFactures))

        ' FIN DU PROCESSUS 
        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()

        If Me._DemFact IsNot Nothing Then
            Me.OnDemandeFacturationUpdated(New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Update))
        End If

        ' The panel is cleared after the print request, so the user has to reload the request to
        ' continue.
        Me.Reset()

    End Sub

    ''' <summary>
    ''' Asks the host to open the title update screen, sends an Update notice, then empties the
    ''' panel, so the request must be reloaded to see the new titles.
    ''' </summary>
    Private Sub Btn_MajTitres_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_MajTitres.Click
        Dim strMess As String

        If Me._DemFact Is Nothing Then
            ' cas où le bouton est activé automatiquement à la création du contrôle
            Me.Reset()
            Exit Sub
        End If

        Me.ParentCursorSetHourglass()

        strMess = "Chargement et ouverture de la mise à jour des titres de la demande de facturation {0} en cours ...".ToFormatInvariant(Me._DemFact.LibelleNumeroDemandeComplet)
        Me.ParentStatusSetInfo(FormIcons.Ouvrir, strMess)

        ' Requests ShowDetailTitres. Btn_MajTitres is enabled only after validation, so listeners
        ' receive validated requests from this button.
        Me.OnDemandeFacturationActionRequested(New DemandeFacturationEventArgs(Me._DemFact, ControleDemandeFacturationAction.ShowDetailTitres))

        ' FIN DU PROCESSUS 
        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()

        If Me._DemFact IsNot Nothing Then
            Me.OnDemandeFacturationUpdated(New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Update))
        End If

        ' Clearing here drops the old title flags; the next load reads them again through
        ' LoadDemandeFacturation and MajCtl.
        Me.Reset()
    End Sub

    ''' <summary>
    ''' Asks the host to print the debit notices of a "P" request, sends an Update notice, then
    ''' empties the panel. The button is enabled only for validated "P" requests with titled
    ''' invoices.
    ''' </summary>
    Private Sub Btn_PrintAvisPrel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_PrintAvisPrel.Click
        Dim strMess As String

        If Me._DemFact Is Nothing Then
            ' cas où le bouton est activé automatiquement à la création du contrôle
            Me.Reset()
            Exit Sub
        End If

        Me.ParentCursorSetHourglass()

        strMess = "Chargement et ouverture de l'impression des avis de prélèvement de la demande de facturation {0} en cours ...".ToFormatInvariant(Me._DemFact.LibelleNumeroDemandeComplet)
        Me.ParentStatusSetInfo(FormIcons.Ouvrir, strMess)

        ' Uses ShowPrintAvisPrelevement, so the host can tell notice printing apart from facsimile
        ' printing.
        Me.OnDemandeFacturationActionRequested(New DemandeFacturationEventArgs(Me._DemFact, ControleDemandeFacturationAction.ShowPrintAvisPrelevement))

        ' FIN DU PROCESSUS 
        Me.ParentResetAllStatusInfo()
        Me.ParentCursorSetDefaut()

        If Me._DemFact IsNot Nothing Then
            Me.OnDemandeFacturationUpdated(New DemandeFacturationUpdatedEventArgs(Me._DemFact, GallaTor.Objets.Core.ActionRealiseSurObjet.Update))
        End If

        ' Same ending as the other host-driven actions: the panel is emptied after the Update
        ' notice.
        Me.Reset()
    End Sub

#End Region

End Class
End Namespace
