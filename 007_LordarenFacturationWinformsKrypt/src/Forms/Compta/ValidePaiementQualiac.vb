' Lists the payments of invoices on QUALIAC titles, either read-only or in a mode where the user
' can record or remove a payment row by row. The user picks an organisme, a year, a display mode
' and a prestation. The "validate mode" button then locks those criteria and loads, filters and
' sorts the invoices into the binding source behind the grid. The "change mode" button empties the
' grid and unlocks the criteria. MajAffiche is called after every change to keep the controls'
' enabled state, the BELLEMEX sync group and the status count in line with _ModeLocked and the
' current selection.
Imports Lordaren.Facturation.Objets
Imports GallaTor.UI.Core
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.Editions
Imports GallaTor.Data
Imports GallaTor.Objets.References

Namespace Forms.Compta
Public NotInheritable Class ValidePaiementQualiac

#Region " Constructeur / Objets internes "

    ''' <summary>
    ''' canValider decides the window title, whether the info group and last-payment column are
    ''' shown, and where the grid sits; it cannot change after construction.
    ''' </summary>
    Public Sub New(ByVal canValider As Boolean)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Propriétés par défaut
        Me._CanValider = canValider

        ' Ajustement de l'affichage
        grpInfoUtilisation.Visible = canValider
        Me.colDerniereDatePaiement.Visible = canValider
        ' The grid's top edge goes 5 px below whichever control stays visible above it, and its
        ' height runs to 5 px above grpMajEtatRestes. For example, with the info group at Top 40
        ' and Height 60, fTop is 105; with grpMajEtatRestes at Top 500, the height is 500 - 5 -
        ' 105 = 390.
        Dim fTop As Integer
        Dim fHeight As Integer
        If Me._CanValider Then
            ' --- Mode validation des paiements
            Me.Text = "Facturation - Validation des paiments sur titre QUALIAC"
            fTop = grpInfoUtilisation.Top + grpInfoUtilisation.Height + 5
            fHeight = grpMajEtatRestes.Top - 5 - (fTop)
        Else
            ' --- Mode lecture seule
            Me.Text = "Facturation - Liste des paiments sur titre QUALIAC"
            fTop = lblGridFactures.Top + lblGridFactures.Height + 5
            fHeight = grpMajEtatRestes.Top - 5 - (fTop)
        End If
        Me.dGrid_Factures.Top = fTop
        Me.dGrid_Factures.Height = fHeight

    End Sub
#End Region
#Region " Propriétés / Records internes "

    ''' <summary>
    ''' Holds the loaded and sorted invoices while the criteria are locked; it is reset to Nothing
    ''' when the user changes mode.
    ''' </summary>
    Private _ValidFactures As FacturePaiementBellemexCollection
    ''' <summary>
    ''' True between a successful "validate mode" and "change mode"; gates double-click editing and
    ''' the enabled state of the criteria.
    ''' </summary>
    Private _ModeLocked As Boolean

    Private ReadOnly _CanValider As Boolean

#End Region

#Region " Chargement des objets, actualisaiton de l'affichage "

    ''' <summary>
    ''' The year list is filled before MajAffiche runs. The organisme handler is then called
    ''' directly because the initial organisme raises no change event, and the mode and prestation
    ''' combos would otherwise stay empty.
    ''' </summary>
    Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' --- Initialisation du contrôle de sélection de période
        Me.ctlAnnee.FillAnnees(2023)

        ' Affichage
        Me.MajAffiche()

        ' Synchroniser les contrôles avec les objets chargés
        Me.ctlOrganisme_OrganismeChanged(Me, EventArgs.Empty)

    End Sub

    ''' <summary>
    ''' A new organisme changes both the available display modes and the prestations, so both combos
    ''' are rebuilt.
    ''' </summary>
    Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged

        Me.LoadComboTypeVisualisation()
        Me.LoadComboPrestation()

        ' Affichage
        Me.MajAffiche()

    End Sub

    ''' <summary>
    ''' Only the prestations depend on the year, because they are loaded for its first day.
    ''' </summary>
    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged

        Me.LoadComboPrestation()

        ' Affichage
        Me.MajAffiche()

    End Sub

#End Region
#Region " Commandes diverses "

    ''' <summary>
    ''' Handling the event and cancelling keeps the grid from showing its default error dialog when
    ''' a cell value cannot be displayed or parsed.
    ''' </summary>
    Private Sub dGrid_Factures_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_Factures.DataError
        e.Cancel = True
    End Sub
    ''' <summary>
    ''' Works only in validation mode with locked criteria. Each double-click toggles the current
    ''' row: a row with an amount still due gets a payment recorded, and otherwise its payment is
    ''' removed. The row is then saved, reloaded, and redrawn through ResetCurrentItem.
    ''' </summary>
    Private Sub dGrid_Factures_DoubleClick(sender As Object, e As EventArgs) Handles dGrid_Factures.DoubleClick
        If Me._CanValider AndAlso Me._ModeLocked Then
            If Me.dBind_Paiements.Current IsNot Nothing Then
                Dim oPaiement As FacturePaiementBellemex = CType(Me.dBind_Paiements.Current, FacturePaiementBellemex)
                ' --- Dans le cadre du mode Qualiac avec oPaiement il faut Enregstrer un paiement pour le REAL_SOLDE
                If oPaiement.RestePayer > 0 Then
                    oPaiement.EnregistrePaiementBellemex()
                Else
                    oPaiement.OterPaiementBellemex()
                End If
                oPaiement.SaveToDatabase()
                oPaiement.Reload()
                'Actualisation de l'affichage
                Me.dBind_Paiements.ResetCurrentItem()
            End If
        End If
    End Sub

    Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Locking and calling MajAffiche before loading disables the criteria during the load.
    ''' </summary>
    Private Sub Btn_ValiderMode_Click(sender As Object, e As EventArgs) Handles Btn_ValiderMode.Click

        ' --- Lock des paramètres de recherches et chargement des données
        Me._ModeLocked = True
        Me.MajAffiche()

        ' --- Chargement des factures
        Me.CursorSetHourglass()
        Me.LoadFactures()
        Me.CursorSetDefaut()

        ' --- Aucune facture ? alors on ne garde pas ce mode de visualisation !
        If Me.dBind_Paiements.Count = 0 Then
            Call UserMessage.MessageInformation("Aucune facture trouvée !", "La recherche s'est terminée et aucune facture ne répondant aux critères n'a été trouvée.")
            Me.Btn_ChangerMode_Click(Me, EventArgs.Empty)
        End If

    End Sub

    Private Sub Btn_ChangerMode_Click(sender As Object, e As EventArgs) Handles Btn_ChangerMode.Click

        ' Binding to the type instead of a list keeps the grid's columns while showing no rows.
        Me._ValidFactures = Nothing
        Me.dBind_Paiements.DataSource = GetType(FacturePaiementBellemex)

        Me._ModeLocked = False
        Me.MajAffiche()

    End Sub

#End Region
    Private Sub Btn_PrintListe_Click(sender As Object, e As EventArgs) Handles Btn_PrintListe.Click

        If Me._ValidFactures IsNot Nothing Then
            ' Choix du type de tri (remis 7/11/2022)
            Dim oCombo As New GallaTor.UI.Specialized.StringComboItemCollection
            oCombo.Add(New GallaTor.UI.Specialized.StringComboItem("1", "Tri par numéro de tiers", Etats.TriListe.NumTiers))
            oCombo.Add(New GallaTor.UI.Specialized.StringComboItem("2", "Tri par numéro de titre", Etats.TriListe.NumPieceComptable))
        End If

    End Sub

#Region " Initialisation des contrôles "

    Private Sub LoadComboTypeVisualisation()

        ' The values 0, -1 and -2 are cast straight to TriState in LoadFactures. The value -3 is
        ' not a TriState and instead triggers the IPG-only filter.
        Dim oCombo As New GallaTor.UI.Specialized.IntegerComboItemCollection From {{0, "Factures non payés uniquement"}, {-1, "Factures payés uniquement"}, {-2, "Tous les factures"}, {-3, "Factures non payés IPG uniquement"}}
        Me.cmbModeVisualisation.Initialize(oCombo)

    End Sub

    ''' <summary>
    ''' With both an organisme and a year, the list starts with -1 for all prestations, followed by
    ''' each loaded prestation's id and label. If either is missing, the combo is simply cleared.
    ''' </summary>
    Private Sub LoadComboPrestation()

        '' --- Obtention des objets sélectionnés
        Dim oOrg As Lordaren.InterServices.Objets.Organisme = Me.ctlOrganisme.Organisme
        Dim oAnnee As Annee = Me.ctlAnnee.Annee
        If oOrg Is Nothing Or oAnnee Is Nothing Then
            Me.cmbPrestation.Clear()
        Else
            Dim opres As Facturation.Objets.PrestationCollection
            opres = Facturation.Objets.PrestationCollection.Load(oOrg, oAnnee.PremierJour)
            Dim oCmbItems As New GallaTor.UI.Specialized.IntegerComboItemCollection From {{-1, "[Toutes prestations]"}}
            For Each p As Facturation.Objets.Prestation In opres
                oCmbItems.Add(p.IdPrestation, p.LibellePrestation)
            Next
            cmbPrestation.Initialize(oCmbItems)
        End If

    End Sub

#End Region
#Region " Affichage "

    ''' <summary>
    ''' Every criteria control and the validate button are enabled only when unlocked, and the
    ''' change button only when locked. The print button is always disabled here.
    ''' </summary>
    Private Sub MajAffiche()

        ' --- Inhibition des contrôles
        Me.ctlOrganisme.ListeEnabled = Not Me._ModeLocked
        Me.ctlAnnee.ListeEnabled = Not Me._ModeLocked
        Me.cmbModeVisualisation.ListeEnabled = Not _ModeLocked
        Me.cmbPrestation.ListeEnabled = Not _ModeLocked

        ' --- Activation du contrôle "Valider ce mode de visualisation"
        Me.Btn_ValiderMode.Enabled = Not Me._ModeLocked
        Me.Btn_ChangerMode.Enabled = Me._ModeLocked

        ' --- Contrôle d'impression des listes 
        Me.Btn_PrintListe.Enabled = False

        ' --- Contrôle des info utilisation
        Dim oOrg As Lordaren.InterServices.Objets.Organisme = Me.ctlOrganisme.Organisme
        Dim oAnnee As Annee = Me.ctlAnnee.Annee
        ' The sync group needs an organisme with an accounting and a year, because the options are
        ' read for the year's first day.
        If oOrg Is Nothing OrElse oOrg.Comptabilite Is Nothing OrElse oAnnee Is Nothing Then
            Me.grpMajEtatRestes.Visible = False
        Else
            Dim oCompta As Lordaren.InterServices.Objets.Comptabilite = Me.ctlOrganisme.Organisme.Comptabilite
            Dim oOptions As Lordaren.InterServices.Objets.OptionsComptabilite = oCompta.GetOptions(oAnnee.PremierJour)
            Me.grpMajEtatRestes.Values.Heading = "Dernière synchronisation des paiements avec BELLEMEX"
            ' And evaluates both sides; the group shows only for a Qualiac accounting that is also
            ' CAQuarelia.
            If oOptions.EstComptabiliteQualiac And oCompta.EstComptabiliteCAQuarelia Then
                Me.grpMajEtatRestes.Visible = True
                Dim oDt As Date = oCompta.GetLastSyncDate("OCTA")
                Dim sUser As String = oCompta.GetLastSyncUser("OCTA")
                ' A default Date from GetLastSyncDate is treated as no synchronisation yet, and
                ' both the date and the user are shown as N/A.
                If oDt = CDate(Nothing) Then
                    Me.txtDtDernMajRestes.Text = "N/A"
                    Me.txtUserMajRestes.Text = "N/A"
                Else
                    Me.txtDtDernMajRestes.Text = oDt.ToShortDateString & " " & oDt.ToShortTimeString
                    Me.txtUserMajRestes.Text = sUser
                End If
            Else
                Me.grpMajEtatRestes.Visible = False
            End If

        End If

        ' --- Compte et affiche le nombre d'éléments dans une liste, le cas échéant
        Call Me.CompteElements()

    End Sub

#End Region
#Region " Recherche et chargement des factures "

    Private Sub LoadFactures()

        ' --- Obtention des critères
        Dim oMode As Integer = CType(Me.cmbModeVisualisation.SelectedValue, Integer)
        Dim eVis As GallaTor.Objets.Core.TriState
        Dim IPG As Boolean
        If oMode >= -2 Then
            eVis = CType(oMode, GallaTor.Objets.Core.TriState)
            IPG = False
        Else
            eVis = GallaTor.Objets.Core.TriState.Indifferent
            IPG = True
        End If

        Dim oIDPrestation As Integer
        oIDPrestation = CType(cmbPrestation.SelectedValue, Integer)
        Dim oPres As Prestation
        ' Any value of 0 or less, including the -1 "all prestations" entry, loads without a
        ' prestation filter.
        If oIDPrestation > 0 Then
            oPres = Prestation.GetPrestation(oIDPrestation)
        Else
            oPres = Nothing
        End If

        '' --- Activation de la surveillance de la progression, et autre
        Me.ResetActions()

        ' The callback passes the long-running load's events to the form base class; the overrides
        ' at the end of the file set the status text for the query and load phases.
        _ValidFactures = FacturePaiementBellemexCollection.Load(ctlAnnee.Annee, ctlOrganisme.Organisme, eVis, oPres, AddressOf Me.HandleBaseFormEvents)
        Me.StatusSetInfo(FormIcons.Processing, "Tri et filtrage des factures en cours ...")
        Me.CursorSetHourglass()

        If IPG Then
            ' Both branches sort by BellemexCleRdoFirstArticle; only mode -3 also keeps IPG
            ' invoices alone.
            _ValidFactures = FacturePaiementBellemexCollection.NewInstance(From f As FacturePaiementBellemex In _ValidFactures Where f.IsIpg Order By f.BellemexCleRdoFirstArticle)
        Else
            _ValidFactures = FacturePaiementBellemexCollection.NewInstance(From f As FacturePaiementBellemex In _ValidFactures Order By f.BellemexCleRdoFirstArticle)
        End If

        ' --- Actualisation de l'affichage
        If Me._ValidFactures Is Nothing Then
            Me.dBind_Paiements.DataSource = GetType(FacturePaiementBellemex)
        Else
            ' SelectNone is called on the collection before binding, so rows start unselected.
            Me._ValidFactures.SelectNone()
            Me.dBind_Paiements.DataSource = Me._ValidFactures
        End If

        ' --- Fermeture de la surveillance des actions
        Me.StatusClearInfo()
        Me.CursorSetDefaut()

        Me.MajAffiche()

    End Sub

    ''' <summary>
    ''' Adds the bound row count to the status bar, so the count reflects the current filter rather
    ''' than the raw load.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(e As EventArgs)

        MyBase.OnCompteElements(e)
        StatusSetInfo(FormIcons.Information, "Nb factures Bellemex : {0}", Me.dBind_Paiements.Count)

    End Sub


#End Region
#Region " Actions longues "

    ''' <summary>
    ''' Status text for the query phase of the invoice load.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        StatusSetInfo(FormIcons.Loupe, "Recherche des factures Bellemex ...")
    End Sub

    ''' <summary>
    ''' Status text for the data-load phase that follows the query.
    ''' </summary>
    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        StatusSetInfo(FormIcons.Import, "Chargement des factures Bellemex ...")
    End Sub

#End Region

End Class
End Namespace
