' A dialog for finding services that still need orders and turning the ticked ones into orders.
' The user sets the year, period, department, maximum breeder count and breeder categories, runs a
' search, ticks rows and generates orders. All data work goes through the injected extractor: the
' form passes the filter values to Rechercher and GenerateCommandes, and it binds the grid to the
' extractor's Data. Changing the year, period or department calls ResetGrid, which discards the
' results. Each action ends with CompteElements to refresh the counts.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Windows.Forms

Imports GallaTor.Objets.References
Imports GallaTor.Winforms.Krypton
Imports GallaTor.Data
Imports Lordaren.Facturation.Process.Extractions
Imports Lordaren.Facturation.Objets


Namespace Forms.Commandes
Public NotInheritable Class ExtractCommandes
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm


    ''' <summary>
    ''' Set once in the constructor, which rejects Nothing, so it is never Nothing after
    ''' construction.
    ''' </summary>
    Private ReadOnly _PrsExtract As IWinformsCommandeExtractor


    Public Sub New(ByVal clsExtraction As IWinformsCommandeExtractor)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        If clsExtraction Is Nothing Then Throw New ArgumentNullException("clsExtraction")

        ' On garde la référence à l'objet métier "Prestations"
        _PrsExtract = clsExtraction

        ' Impression du titre de la fiche
        If _PrsExtract.Prestation Is Nothing Then
            ' The form still opens without a Prestation, but Btn_Rechercher then does nothing
            ' because it requires one.
            Me.Text = "Prestations - Extraction"
            Txt_Prestation.Text = "## ERREUR !! ##"
        Else
            Me.Text = "Prestations - Extraction - " & _PrsExtract.Prestation.LibellePrestation
            Txt_Prestation.Text = _PrsExtract.Prestation.LibellePrestation
        End If

    End Sub


    ''' <summary>
    ''' The period control is hidden when PeriodeFacturation is 0. ResetGrid runs last so FieldsInfo
    ''' sees the year and period set up here.
    ''' </summary>
    Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Not _PrsExtract Is Nothing Then
            ctlAnnee.FillAnnees(_PrsExtract.Annees)
            Pan_CategorieEleveur.Visible = _PrsExtract.UseCategorieCheptelPanel
            ctlPeriode.TypePeriode = _PrsExtract.PeriodeFacturation
            ctlPeriode.Visible = _PrsExtract.PeriodeFacturation <> 0
            ctlOrganisme.Organisme = _PrsExtract.Organisme
            ctlDepartement.InitializeFromOrganisme(_PrsExtract.Organisme)
            split.Panel2Collapsed = Not _PrsExtract.ShowErrorsPanel
        End If

        ResetGrid()
    End Sub


    Private Sub dGrid_CommandesAFaire_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dGrid_CommandesAFaire.CellFormatting
        ' Header cells have index -1 and are skipped; every data cell's formatting is handed to
        ' the extractor together with its column name and bound item.
        If Not _PrsExtract Is Nothing AndAlso Not (e.ColumnIndex < 0 Or e.RowIndex < 0) Then
            _PrsExtract.CellFormatting( _
                        Me.dGrid_CommandesAFaire, _
                        Me.dGrid_CommandesAFaire.Columns(e.ColumnIndex).Name, _
                        Me.dGrid_CommandesAFaire.Rows(e.RowIndex).DataBoundItem, _
                        e)
        End If
    End Sub

    ' Cette opération est nécessaire pour catcher les coches sur les Checkbox
    Private Sub dGrid_CommandesAFaire_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_CommandesAFaire.CurrentCellDirtyStateChanged
        ' ### D - Seulement si la cellule courante est de type Checkbox
        If TypeOf (CType(sender, DataGridView).CurrentCell) Is DataGridViewCheckBoxCell Then
            ' Committing right away pushes the tick into the bound item instead of waiting for the
            ' cell to be left. This way the selected count and the order button update on each
            ' click, and ResetCurrentItem redraws the row.
            dGrid_CommandesAFaire.CommitEdit(DataGridViewDataErrorContexts.Commit)
            CompteElements()
            dBindData.ResetCurrentItem()
        End If
    End Sub

    Private Sub dGrid_CommandesAFaire_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dGrid_CommandesAFaire.DataError
        ' Cela permet de retourner plus rapidement dans le code exécutant le binding
        e.Cancel = True
    End Sub


    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub


	Private Sub Btn_Rechercher_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Rechercher.Click
        If Not _PrsExtract Is Nothing AndAlso _
           Not _PrsExtract.Prestation Is Nothing AndAlso _
           Not ctlAnnee.Annee Is Nothing Then

            ' "0" is prepended so an empty box gives 0 (e.g. "" -> "0" -> 0, "25" -> "025" -> 25).
            ' Any text other than digits makes CInt throw, and the search is then not started.
            Dim intMaxElev As Integer
            Try
                ' A number above the Integer range, such as "9999999999", raises OverflowException
                ' and is reported the same way as non-digit text.
                intMaxElev = CInt("0" & Txt_MaxElev.Text)
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                GallaTor.UI.Core.UserMessage.MessageWarning("Saisie non valide", "Nombre maximum d'éleveurs invalide : {0}", Txt_MaxElev.Text)
                Return
            End Try

            ' On affiche un CurseurSablier
            CursorSetHourglass()

            ' ### D --- Connecter les évènements
            ConnectBaseFormEvents(_PrsExtract)

            ' The four checkboxes pass the breeder categories to include in the search.
            _PrsExtract.Rechercher( _
                        ctlAnnee.Annee, _
                        ctlPeriode.Periode, _
                        ctlDepartement.Departement, _
                        intMaxElev, _
                        Ck_ElevHCP.Checked, _
                        Ck_ElevCPL.Checked, _
                        Ck_ElevCPV.Checked, _
                        Ck_ElevCPLV.Checked)

            ' After a search no row is ticked, so the order button stays disabled until the user
            ' selects rows.
            _PrsExtract.SelectNone()

            ' ### D --- Déconnecter les évènements
            DisconnectBaseFormEvents(_PrsExtract)

            ' ### 001 - Décompter le nbr d'éléments retrouvés
            CompteElements()

            ' On restaure le Curseur par défaut
            CursorSetDefaut()
        End If
    End Sub


	Private Sub Btn_CreerCde_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_CreerCde.Click
        If Not _PrsExtract Is Nothing AndAlso Not ctlAnnee.Annee Is Nothing Then
            ' On affiche un CurseurSablier
            CursorSetHourglass()

            ' Uses the year and period currently shown. Changing either of them clears the data
            ' through ResetGrid, so the rows being ordered always match these values.
            _PrsExtract.GenerateCommandes(ctlAnnee.Annee, ctlPeriode.Periode)

            ' ### 001 - Décompter le nbr d'éléments retrouvés
            CompteElements()

            ' On restaure le Curseur par défaut
            CursorSetDefaut()
        End If
	End Sub


    ''' <summary>
    ''' The columns depend on the year and period from FieldsInfo, so they are rebuilt here and the
    ''' old rows are dropped. Unbinding first keeps the grid from showing rows while its columns are
    ''' regenerated.
    ''' </summary>
    Private Sub ResetGrid()
        dBindData.DataSource = Nothing

        ' ### D - L'ajout de la condition "ByVal IncludeStaticColumns As Boolean"
        '         permet de ne pas effacer les colonnes non-sources de données (ex: Boutons)
        dGrid_CommandesAFaire.ClearGeneratedColumns(False)

        If Not _PrsExtract Is Nothing Then
            dGrid_CommandesAFaire.GenerateColumns(_PrsExtract.FieldsInfo(ctlAnnee.Annee, ctlPeriode.Periode))
            _PrsExtract.ClearData()
        End If

        CompteElements()
    End Sub


    ''' <summary>
    ''' Example: NombreTotal 12 and NombreSelectionne 3 give a status of 12 and 3 and enable the
    ''' button. With NombreTotal 0, the grid is unbound and 0 and 0 are shown, whatever the
    ''' selection count.
    ''' </summary>
    Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
        MyBase.OnCompteElements(e)

        If Not _PrsExtract Is Nothing AndAlso _PrsExtract.NombreTotal > 0 Then
            dBindData.DataSource = _PrsExtract.Data
            StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb prestations totales : {0}  -  Nb prestations sélect. : {1}", _PrsExtract.NombreTotal, _PrsExtract.NombreSelectionne)
            Btn_CreerCde.Enabled = _PrsExtract.NombreSelectionne > 0
        Else
            dBindData.DataSource = Nothing
            StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb prestations totales : {0}  -  Nb prestations sélect. : {1}", 0, 0)
            Btn_CreerCde.Enabled = False
        End If

        ' The multi-select control gets the number of bound rows, which is 0 when nothing is
        ' bound.
        MultiSel_Liste.LinkedElementsCount = dBindData.Count
    End Sub

    Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        ' Status message for the query phase of the search.
        StatusSetInfo(GallaTor.UI.Core.FormIcons.Loupe, "Recherche des prestations à faire ...")
    End Sub

    Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        ' Status message for the loading phase after the query.
        StatusSetInfo(GallaTor.UI.Core.FormIcons.Import, "Chargement des prestations à faire ...")
    End Sub


    Private Sub dBindData_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dBindData.CurrentChanged
        ' The errors panel is only fed when it is shown.
        If _PrsExtract.ShowErrorsPanel Then
            Dim objProcessing As IProcessErrors = TryCast(dBindData.Current, IProcessErrors)
            If objProcessing Is Nothing Then
                ' Binding to the type gives an empty list that keeps the ProcessError columns.
                ' This covers the case of no current row or an item without errors.
                dBindErrors.DataSource = GetType(ProcessError)
            Else
                dBindErrors.DataSource = objProcessing.Errors
            End If
        End If
    End Sub


    Private Sub MultiSel_Liste_SelectAll(ByVal sender As Object, ByVal e As EventArgs) Handles MultiSel_Liste.SelectAll
        ' Selection is changed in the extractor's data, then recounted to refresh the grid, the
        ' status and the button.
        _PrsExtract.SelectAll()
        CompteElements()
    End Sub

    Private Sub MultiSel_Liste_SelectNone(ByVal sender As Object, ByVal e As EventArgs) Handles MultiSel_Liste.SelectNone
        _PrsExtract.SelectNone()
        CompteElements()
    End Sub

    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged
        ' Any filter change throws away the current results, so a new search is needed before
        ' generating orders.
        ResetGrid()
    End Sub

    Private Sub ctlDepartement_DepartementChanged(sender As Object, e As EventArgs) Handles ctlDepartement.DepartementChanged
        ResetGrid()
    End Sub

    Private Sub ctlPeriode_PeriodeChanged(sender As Object, e As EventArgs) Handles ctlPeriode.PeriodeChanged
        ResetGrid()
    End Sub

End Class
End Namespace
