' Lists livestock holdings flagged as Bellemex anomalies, filtered by department and species, and
' lets the user set a follow-up status on the selected row or open its Bellemex link. On load, the
' species combo and department selector are filled and an empty collection is bound, so the grid
' and the counter start at zero. The search button replaces _Cheptels through
' CheptelAnoBellemexCollection.Load and rebinds dBindCheptels to it. The binding source's current
' item drives MajAffiche and all status buttons. _Cheptels is shared by the search and the
' OnCompteElements counter, so it must be replaced before CompteElements runs.
Imports Lordaren.Winforms.Krypton.Forms
Imports Lordaren.Elevage.Winforms.Krypton.Forms.Common
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Statistiques

Imports GallaTor.Data.Factory
Imports GallaTor.Data.SqlServer
Imports GallaTor.Data
Imports GallaTor.Data.DataAccess
Imports GallaTor.Common
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Management
Imports GallaTor.Printing
Imports GallaTor.Printing.Core
Imports GallaTor.Objets.References
Imports GallaTor.Objets.SqlServer
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized

Imports Lordaren.Objets.References
Imports Lordaren.Objets.SqlServer
Imports Lordaren.Elevage.Belterex.DAL

Imports GallaTor.Winforms.Krypton.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.Winforms.Krypton.Controls

Namespace Elevage.Winforms.Krypton.Forms.Ipg

Public NotInheritable Class VerifCheptelsBellemex
    Inherits BaseForm

    ''' <summary>
    ''' Must match the Name of the grid column whose clicks open the link; if no column has this
    ''' name, the name lookup returns Nothing and reading Index fails on every cell click.
    ''' </summary>
    Private Const COL_CODEENTREPRISE_BELLEMEX_NAME As String = "colCodeEntrepriseBellemex"
    ''' <summary>
    ''' The current result set, replaced as a whole by each search and read by the row counter; it
    ''' can be Nothing if Load returns Nothing.
    ''' </summary>
    Private _Cheptels As CheptelAnoBellemexCollection

    Public Sub New()
        MyBase.New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Dim iconSet As New LordarenDatagridViewIconSet
        ' A single icon set instance is shared by the status column and the five species flag
        ' columns.
        colIconeStatut.DefineIconSet(iconSet)
        colEstBovins.DefineIconSet(iconSet)
        colEstOvins.DefineIconSet(iconSet)
        colEstCaprins.DefineIconSet(iconSet)
        colEstPorcins.DefineIconSet(iconSet)
        colEstVolailles.DefineIconSet(iconSet)

        ' The detail header starts collapsed, and the arrow button type is set to match that
        ' state.
        Me.hdrGrDetail.Collapsed = True
        Me.btnSpecDetailCheptel.Type = PaletteButtonSpecStyle.ArrowUp

    End Sub

    Private Sub For_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'Remplit les espèces
        Dim listeEspece As New StringComboItemCollection
        Dim dict As Elevage.Objets.Belterex.DictionarySpecialized.EspeceDictionary
        dict = Elevage.Objets.Belterex.DictionarySpecialized.EspeceDictionary.NewInstance
        ' The third argument is the model that RechercheMasse reads back. An empty code means
        ' every species, "Z" selects both ovins and caprins, and "X" selects holdings with no
        ' known species.
        listeEspece.Add("", "[Toute espèce]", "")
        listeEspece.Add("B", "Bovins", "B")
        listeEspece.Add("Z", "Ovins/Caprins", "Z")
        listeEspece.Add("O", "Ovins", "O")
        listeEspece.Add("C", "Caprins", "C")
        listeEspece.Add("P", "Porcins", "P")
        listeEspece.Add("V", "Volailles", "V")
        listeEspece.Add("X", "[Aucune espèce]", "X")

        Me.cmbEspece.Initialize(listeEspece)

        'Initialise le contrôle de sélection des départements sur la zone de la chambre
        Me.ctlDepartement.InitializeFromZone(GallaTor.Objets.References.Departement.Quarelia)

        'Initialisation du binding source avec un objet vide
        Me._Cheptels = CheptelAnoBellemexCollection.NewInstance
        ' Binding an empty collection rather than nothing lets CompteElements report 0. Current is
        ' Nothing, so MajAffiche hides the bottom area.
        Me.dBindCheptels.DataSource = Me._Cheptels

        Me.CompteElements()

        Me.MajAffiche()

    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
        '--- Procédure de fermeture du formulaire ---

        Me.Close()

    End Sub

    Private Sub Btn_Rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Rechercher.Click

        Me.CursorSetHourglass()
        ' The detail area is hidden while the list is rebuilt. MajAffiche shows it again once rows
        ' are bound.
        Me.HideBottom()

        Me.RechercheMasse()

        Me.CursorSetDefaut()

    End Sub

    Private Sub btnGotoBellemex_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGotoBellemex.Click
        Me.ShowBellemex()
    End Sub

    ''' <summary>
    ''' Each status button below follows the same pattern: Current is Nothing when the list is
    ''' empty, and a False return from the holding's status method is the only failure this form
    ''' reports.
    ''' </summary>
    Private Sub btnOterStatut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOterStatut.Click

        Dim cheptel As CheptelAnoBellemex = DirectCast(Me.dBindCheptels.Current, CheptelAnoBellemex)
        If cheptel Is Nothing Then Exit Sub

        If Not cheptel.OterStatut(True) Then
            UserMessage.MessageCritical("Mise à jour du statut en erreur", "Une erreur s'est produite lors de la mise à jour " & _
                                        "du statut de cette ligne.")
        End If

    End Sub

    Private Sub btnMarkTraite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMarkTraite.Click

        Dim cheptel As CheptelAnoBellemex = DirectCast(Me.dBindCheptels.Current, CheptelAnoBellemex)
        If cheptel Is Nothing Then Exit Sub

        If Not cheptel.MarkStatutTraite(True) Then
            UserMessage.MessageCritical("Mise à jour du statut en erreur", "Une erreur s'est produite lors de la mise à jour " & _
                                        "du statut de cette ligne.")
        End If

    End Sub

    Private Sub btnMarkContacter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMarkContacter.Click

        Dim cheptel As CheptelAnoBellemex = DirectCast(Me.dBindCheptels.Current, CheptelAnoBellemex)
        If cheptel Is Nothing Then Exit Sub

        If Not cheptel.MarkStatutContacter(True) Then
            UserMessage.MessageCritical("Mise à jour du statut en erreur", "Une erreur s'est produite lors de la mise à jour " & _
                                        "du statut de cette ligne.")
        End If

    End Sub

    Private Sub btnMarkDossierEnvoye_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMarkDossierEnvoye.Click

        Dim cheptel As CheptelAnoBellemex = DirectCast(Me.dBindCheptels.Current, CheptelAnoBellemex)
        If cheptel Is Nothing Then Exit Sub

        If Not cheptel.MarkStatutDossierEnvoye(True) Then
            UserMessage.MessageCritical("Mise à jour du statut en erreur", "Une erreur s'est produite lors de la mise à jour " & _
                                        "du statut de cette ligne.")
        End If

    End Sub

    Private Sub btnMarkExpertise_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMarkExpertise.Click

        Dim cheptel As CheptelAnoBellemex = DirectCast(Me.dBindCheptels.Current, CheptelAnoBellemex)
        If cheptel Is Nothing Then Exit Sub

        If Not cheptel.MarkStatutExpertiser(True) Then
            UserMessage.MessageCritical("Mise à jour du statut en erreur", "Une erreur s'est produite lors de la mise à jour " & _
                                        "du statut de cette ligne.")
        End If

    End Sub

    Private Sub btnMarkVoirInterne_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMarkVoirInterne.Click

        Dim cheptel As CheptelAnoBellemex = DirectCast(Me.dBindCheptels.Current, CheptelAnoBellemex)
        If cheptel Is Nothing Then Exit Sub

        If Not cheptel.MarkStatutVoirInterne(True) Then
            UserMessage.MessageCritical("Mise à jour du statut en erreur", "Une erreur s'est produite lors de la mise à jour " & _
                                        "du statut de cette ligne.")
        End If

    End Sub

    Private Sub btnMarkIgnorer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMarkIgnorer.Click

        Dim cheptel As CheptelAnoBellemex = DirectCast(Me.dBindCheptels.Current, CheptelAnoBellemex)
        If cheptel Is Nothing Then Exit Sub

        If Not cheptel.MarkStatutIgnorer(True) Then
            UserMessage.MessageCritical("Mise à jour du statut en erreur", "Une erreur s'est produite lors de la mise à jour " & _
                                        "du statut de cette ligne.")
        End If

    End Sub

    Private Sub Grid_Eleveur_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGridCheptels.CurrentCellDirtyStateChanged
        '--- Procédure d'actualisation lorsque la valeur change dans le grid ---
        Dim GR As GallaTor.Winforms.Krypton.Controls.DataGridView = CType(sender, GallaTor.Winforms.Krypton.Controls.DataGridView)

        ' A checkbox cell only pushes its value to the bound object once the edit is committed.
        ' Committing on the dirty state applies the change at the click rather than when the cell
        ' loses focus. The count is then refreshed, and ResetCurrentItem makes the bound controls
        ' re-read the current holding.
        If (TypeOf GR.CurrentCell Is DataGridViewCheckBoxCell) Then

            Me.dGridCheptels.CommitEdit(DataGridViewDataErrorContexts.Commit)
            Me.CompteElements()
            Me.dBindCheptels.ResetCurrentItem()

        End If

    End Sub

    Private Sub dGridCheptels_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dGridCheptels.CellContentClick

        ' Clicks on the column header arrive with row index -1 and must not open a link.
        If e.RowIndex = -1 Then
            Exit Sub
        End If

        If Me.dGridCheptels.Columns(COL_CODEENTREPRISE_BELLEMEX_NAME).Index = e.ColumnIndex Then
            Me.ShowBellemex()
        End If

    End Sub

    Private Sub dBindCheptels_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dBindCheptels.CurrentChanged
        Me.MajAffiche()
    End Sub

    Private Sub ShowBellemex()

        Dim cheptel As CheptelAnoBellemex = TryCast(Me.dBindCheptels.Current, CheptelAnoBellemex)
        ' A holding with no registry link opens nothing. MajAffiche applies the same rule to
        ' enable btnGotoBellemex.
        If cheptel Is Nothing OrElse cheptel.LienHttpBellemex Is Nothing Then Exit Sub

        ' The object returned by OpenUrl is disposed right after the call, so the form keeps
        ' nothing open.
        Using GallaTor.Common.Navigateur.OpenUrl(cheptel.LienHttpBellemex)

        End Using

    End Sub

    Private Sub HideBottom()

        Me.hdrGrDetail.Visible = False
        Me.panBoutonsStatut.Visible = False

    End Sub

    Private Sub MajAffiche()

        ' Runs on load and on every change of the current item. Current is Nothing whenever the
        ' bound list is empty.
        If Me.dBindCheptels.Current Is Nothing Then
            Me.HideBottom()
            Exit Sub
        Else
            Me.hdrGrDetail.Visible = True
            Me.panBoutonsStatut.Visible = True
        End If


        Dim chepAnoBellemex As CheptelAnoBellemex = DirectCast(Me.dBindCheptels.Current, CheptelAnoBellemex)

        ' Uses the same condition as ShowBellemex, so the button is only enabled when there is a
        ' link to open.
        Me.btnGotoBellemex.Enabled = chepAnoBellemex.LienHttpBellemex IsNot Nothing

        ' The species pictures mirror the flags of the selected holding.
        Me.picBovins.Visible = chepAnoBellemex.EstBovins
        Me.picOvins.Visible = chepAnoBellemex.EstOvins
        Me.picCaprins.Visible = chepAnoBellemex.EstCaprins
        Me.picPorcins.Visible = chepAnoBellemex.EstPorcins
        Me.picVolailles.Visible = chepAnoBellemex.EstVolailles

    End Sub

    Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
        MyBase.OnCompteElements(e)

        ' Nothing and an empty collection both show 0, so the status text never depends on a
        ' successful load.
        If Me._Cheptels Is Nothing OrElse Me._Cheptels.Count = 0 Then
            Me.StatusSetInfo(FormIcons.Information, "Nb cheptels : {0}", 0)
        Else
            Me.StatusSetInfo(FormIcons.Information, "Nb cheptels : {0}", Me._Cheptels.Count)
        End If

    End Sub

    ''' <summary>
    ''' The binding source is first set to the item type, which empties the grid while keeping its
    ''' columns during the load. Species codes become six flags passed to Load.
    ''' </summary>
    Private Sub RechercheMasse()

        'On Lie les cheptels en anomalie dans bellemex au DataGrid
        Me.dBindCheptels.DataSource = GetType(CheptelAnoBellemex)
        Dim departementChoisi As Departement
        Dim espece As String
        Dim estBovins As Boolean
        Dim estOvins As Boolean
        Dim estCaprins As Boolean
        Dim estPorcins As Boolean
        Dim estVolailles As Boolean
        Dim estInconnue As Boolean

        departementChoisi = Me.ctlDepartement.Departement
        espece = Me.cmbEspece.GiveSelectedModel(Of String)()

        ' Worked example: "Z" gives estOvins and estCaprins True and the other four False. An
        ' empty code gives all six True, and "X" gives only estInconnue True.
        estBovins = (espece = "B") Or (espece = "")
        estOvins = (espece = "O") Or (espece = "Z") Or (espece = "")
        estCaprins = (espece = "C") Or (espece = "Z") Or (espece = "")
        estPorcins = (espece = "P") Or (espece = "")
        estVolailles = (espece = "V") Or (espece = "")
        estInconnue = (espece = "X") Or (espece = "")

        ' Actions are reset before Load, which receives HandleBaseFormEvents as its callback so
        ' that the base form handles the events raised during the query.
        Me.ResetActions()
        ' The checkbox value is passed as a filter alongside the department and the six species
        ' flags.
        Me._Cheptels = CheptelAnoBellemexCollection.Load(departementChoisi, Me.ckOnlyWithoutStatut.Checked, estBovins, estOvins, _
                                                   estCaprins, estPorcins, estVolailles, estInconnue, _
                                                   AddressOf Me.HandleBaseFormEvents)

        ' Only a warning is shown. Binding still goes ahead, so the previous rows are cleared even
        ' when nothing was found.
        If Me._Cheptels Is Nothing OrElse Me._Cheptels.Count = 0 Then
            UserMessage.MessageWarning("Fin d'extraction des cheptels en anomalie", "Aucun cheptel en anomalie n'a été chargé " & _
                                       "sur la base des critères choisis.")
        End If

        ' Rebinding changes the current item, which triggers MajAffiche again through
        ' CurrentChanged.
        Me.dBindCheptels.DataSource = Me._Cheptels

        ' This clears the status text left by the BeginExecQueryAction and BeginLoadDataAction
        ' overrides, then resets the progress bar. The counter is written last so that clearing
        ' does not erase it.
        Me.StatusClearInfo()
        Me.ProgressBarReset()

        Me.CompteElements()

    End Sub

    ''' <summary>
    ''' Shows a search message while the query runs; RechercheMasse clears it after loading.
    ''' </summary>
    Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des éléments ...")
    End Sub

    ''' <summary>
    ''' Shows a loading message while rows are read; it is replaced by the count at the end of
    ''' RechercheMasse.
    ''' </summary>
    Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des éléments ...")
    End Sub

End Class
End Namespace
