' Lists invoices with a title for the chosen organisme and year, filtered by a view mode, and
' optionally lets the user record or remove title payments. The user picks criteria, and
' Btn_ValiderMode locks them and loads a FacturePaiementMuseCollection into dBind_Paiements. While
' locked, and only when the form was built with canValider, a double-click toggles the payment on
' the current invoice and saves it. Btn_ChangerMode drops the collection and unlocks the criteria.
' MajAffiche derives all control states from _ModeLocked and _ValidFactures, so it is called again
' after either one changes.
Imports GallaTor.Data
Imports GallaTor.Objets
Imports GallaTor.Objets.References
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Winforms.Core
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Objets
Imports Lordaren.Facturation.Editions.Etats

Namespace Forms.Compta
Public NotInheritable Class ValidePaiementMuse
    Inherits BaseForm

    ''' <summary>
    ''' Loaded collection, reset to Nothing on unlock; the print button and printing only work while
    ''' it is set.
    ''' </summary>
    Private _ValidFactures As Objets.FacturePaiementMuseCollection
    ''' <summary>
    ''' True between validating the criteria and changing mode; it blocks the criteria controls and
    ''' gates double-click editing.
    ''' </summary>
    Private _ModeLocked As Boolean
    ''' <summary>
    ''' Fixed at construction; it decides whether the validation group and last payment date column
    ''' show, and whether rows can be edited.
    ''' </summary>
    Private ReadOnly _CanValider As Boolean

#Region " Constructeurs  "

    Public Sub New(canValider As Boolean)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _CanValider = canValider

        ' Layout fenêtre
        grpInfoUtilisation.Visible = canValider
        colDerniereDatePaiement.Visible = canValider

        ' The grid starts 5 px below the info group or the label and ends 5 px above
        ' grpMajEtatRestes; e.g. group top 10, height 60 gives top 75, and with grpMajEtatRestes
        ' at 400 the height is 320.
        Dim gridTop, gridHeight As Integer
        If _CanValider Then
            Me.Text = "Facturation - Validation des paiments sur titre MUSE"
            gridTop = Me.grpInfoUtilisation.Top + Me.grpInfoUtilisation.Height + 5
            gridHeight = Me.grpMajEtatRestes.Top - 5 - gridTop
        Else
            Me.Text = "Facturation - Liste des paiments sur titre MUSE"
            gridTop = Me.lblGridFactures.Top + Me.lblGridFactures.Height + 5
            gridHeight = Me.grpMajEtatRestes.Top - 5 - gridTop
        End If

        Me.dGrid_Factures.Top = gridTop
        Me.dGrid_Factures.Height = gridHeight

    End Sub

#End Region

#Region " Eléments de la fenêtre "

    Private Sub For_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Me.ctlAnnee.FillAnnees(2000, 2022)

        ' Maj
        Me.MajAffiche()
        ' Calls the handler directly so the view-mode combo is filled at load through the same
        ' path as a later organisme change.
        Me.ctlOrganisme_OrganismeChanged(Me, EventArgs.Empty)

    End Sub

    Private Sub ctlOrganisme_OrganismeChanged(sender As System.Object, e As System.EventArgs) Handles ctlOrganisme.OrganismeChanged

        Me.LoadComboTypeVisualisation()
        Me.MajAffiche()

    End Sub

    Private Sub dGrid_Factures_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_Factures.DataError

        ' Cancelling the event keeps grid data errors from reaching the user.
        e.Cancel = True

    End Sub

    Private Sub dGrid_Factures_DoubleClick(sender As System.Object, e As System.EventArgs) Handles dGrid_Factures.DoubleClick

        If Me._CanValider AndAlso Me._ModeLocked AndAlso dBind_Paiements.Current IsNot Nothing Then
            ' Variables
            Dim facture As Objets.FacturePaiementMuse = CType(dBind_Paiements.Current, Objets.FacturePaiementMuse)
            ' Traitement
            If facture.RestePayer > 0 Then
                facture.EnregistrePaiementTitre()
            Else
                facture.OterPaiementTitre()
            End If
            ' Saved and then reloaded so RestePayer reflects the stored state before the row is
            ' redrawn by ResetCurrentItem.
            facture.SaveToDatabase()
            facture.Reload()
            dBind_Paiements.ResetCurrentItem()
        End If

    End Sub

    Private Sub Btn_Fermer_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Fermer.Click

        Me.Close()

    End Sub

    Private Sub Btn_ValiderMode_Click(sender As System.Object, e As System.EventArgs) Handles Btn_ValiderMode.Click

        ' Traitements
        Me._ModeLocked = True
        ' Refreshing before the load disables the criteria while the search runs.
        MajAffiche()

        Me.LoadFactures()

        ' An empty result unlocks again through the change-mode handler, so other criteria can be
        ' tried at once.
        If dBind_Paiements.Count = 0 Then
            UserMessage.MessageInformation("Aucune facture trouvée !", "La recherche s'est terminée et aucune facture ne répondant aux critères n'a été trouvée.")
            Btn_ChangerMode_Click(Me, EventArgs.Empty)
        End If

    End Sub

    Private Sub Btn_ChangerMode_Click(sender As System.Object, e As System.EventArgs) Handles Btn_ChangerMode.Click

        ' Traitements
        Me._ValidFactures = Nothing
        ' Binding to the type empties the grid but keeps its FacturePaiementMuse columns.
        dBind_Paiements.DataSource = GetType(Objets.FacturePaiementMuse)
        Me._ModeLocked = False
        MajAffiche()

    End Sub

    Private Sub Btn_PrintListe_Click(sender As System.Object, e As System.EventArgs) Handles Btn_PrintListe.Click

        ' Variables nécessaires
        If Me._ValidFactures Is Nothing Then Exit Sub

        ' Two sort choices passed to the print dialog, each pairing a key and label with a
        ' TriListe value.
        Dim sortCol As New StringComboItemCollection
        With sortCol
            .Add(New StringComboItem("1", "Tri par numéro de tiers", TriListe.NumTiers))
            .Add(New StringComboItem("2", "Tri par numéro de titre", TriListe.NumPieceComptable))
        End With
        Dim sortBy As StringComboItemCollection = sortCol

        ' Maj
        Using p As New Editions.PrintEtatFacturePaiementTitreCollection(Me._ValidFactures, "Facturation - Impression d'une liste de titres", sortBy)
            p.ShowDialog(InitialFormPosition.CenterOnParent, Me)
        End Using

    End Sub

#End Region

#Region "Affichage"

    Private Sub LoadComboTypeVisualisation()

        ' Values are read by LoadFactures: 0, -1 and -2 become TriState values, while -3 triggers
        ' the extra IsIpg filtering.
        Dim c As New GallaTor.UI.Specialized.IntegerComboItemCollection
        c.Add(0, "Titres non payés uniquement")
        c.Add(-1, "Titres payés uniquement")
        c.Add(-2, "Tous les titres")
        c.Add(-3, "Titres non payés IPG uniquement")
        Me.cmbModeVisualisation.Initialize(c)

    End Sub

    Private Sub MajAffiche()

        ' Disponibilité des champs
        Me.ctlOrganisme.ListeEnabled = Not _ModeLocked
        Me.ctlAnnee.ListeEnabled = Not _ModeLocked
        Me.cmbModeVisualisation.ListeEnabled = Not _ModeLocked
        Me.Btn_ValiderMode.Enabled = Not _ModeLocked
        Me.Btn_ChangerMode.Enabled = _ModeLocked
        ' Printing needs a locked mode and a loaded collection with at least one invoice.
        Me.Btn_PrintListe.Enabled = (Me._ValidFactures IsNot Nothing AndAlso (_ModeLocked And _ValidFactures.Count > 0))

        ' Read variables
        Dim o As Organisme = Me.ctlOrganisme.Organisme
        Dim a As Annee = Me.ctlAnnee.Annee

        ' Without an organisme, its accounting, or a year, the sync group stays hidden.
        If o Is Nothing OrElse o.Comptabilite Is Nothing OrElse a Is Nothing Then
            Me.grpMajEtatRestes.Visible = False
        Else
            With o.Comptabilite
                ' Options are taken as of the first day of the selected year.
                With .GetOptions(a.PremierJour)
                    Me.grpMajEtatRestes.Values.Heading = "Dernière intégration d'un état des restes MUSE fournit par le service comptable"
                    ' The last import block appears only for accounts that are both MUSE and CA
                    ' Quarelia.
                    If .EstComptabiliteMuse And o.Comptabilite.EstComptabiliteCAQuarelia Then
                        Me.grpMajEtatRestes.Visible = True
                        Dim syncDate As Date = o.Comptabilite.GetLastSyncDate("MUSE")
                        Dim syncUser As String = o.Comptabilite.GetLastSyncUser("MUSE")
                        ' A Date equal to Nothing is the default Date, treated here as no recorded
                        ' sync.
                        If syncDate = Nothing Then
                            Me.txtDtDernMajRestes.Text = "N/A"
                            Me.txtUserMajRestes.Text = "N/A"
                        Else
                            Me.txtDtDernMajRestes.Text = syncDate.ToShortDateString & " " & syncDate.ToShortTimeString
                            Me.txtUserMajRestes.Text = syncUser
                        End If
                    Else
                        Me.grpMajEtatRestes.Visible = False
                    End If
                End With
            End With
        End If

        Me.CompteElements()

    End Sub

    Private Sub LoadFactures()

        ' Variables
        Dim validMode As Integer = CType(Me.cmbModeVisualisation.SelectedValue, Integer)
        Dim statutMode As TriState
        Dim selectionMuse As Boolean
        ' Example: -3 gives TriState.False plus the IsIpg filter; 0 maps to TriState.False, -1 to
        ' TriState.True, -2 to TriState.UseDefault.
        If validMode < -2 Then
            statutMode = TriState.False
            selectionMuse = True
        Else
            statutMode = CType(validMode, TriState)
            selectionMuse = False
        End If

        ' Maj
        Me.ResetActions()
        Me._ValidFactures = Objets.FacturePaiementMuseCollection.Load(Me.ctlAnnee.Annee, Me.ctlOrganisme.Organisme, statutMode, AddressOf HandleBaseFormEvents)
        If selectionMuse AndAlso Me._ValidFactures IsNot Nothing Then
            ' Keeps only IsIpg invoices, ordered by NumeroCheptel, in a new collection instance.
            Me._ValidFactures = Objets.FacturePaiementMuseCollection.NewInstance(_ValidFactures.Where(Function(f) f.IsIpg).OrderBy(Function(f) f.NumeroCheptel))
        End If
        If Me._ValidFactures Is Nothing Then
            dBind_Paiements.DataSource = GetType(Objets.FacturePaiementMuse)
        Else
            ' Clears any selection before the collection is bound.
            Me._ValidFactures.SelectNone()
            dBind_Paiements.DataSource = Me._ValidFactures
        End If
        ' Refreshes after loading so the print button follows the new count.
        MajAffiche()

    End Sub

    Protected Overrides Sub OnCompteElements(e As System.EventArgs)

        MyBase.OnCompteElements(e)
        ' Shows the binding count, which is 0 while the source is bound to the type.
        Me.StatusSetInfo(FormIcons.Information, "Nb factures avec titre : {0}", Me.dBind_Paiements.Count)

    End Sub

    Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)

        Call MyBase.BeginExecQueryAction(e)
        ' Status text for the query stage of a load.
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des factures avec titre ...")

    End Sub

    Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)

        Call MyBase.BeginLoadDataAction(e)
        ' Status text for the data-loading stage that follows the query.
        Me.StatusSetInfo(FormIcons.Import, "Chargement des factures avec titre ...")

    End Sub

#End Region

End Class
End Namespace
