' Lets the user pick a year and an organisation, load the matching letter templates, search for
' reminders to send, and print the selected ones. Changing the year or organisation reloads the
' templates into dBind_Courrier. The current template makes the worker load its Publipostage and
' bind its Items to the grid. Searching and printing attach Publipostage to the base form's events
' only for the length of the call. OnCompteElements sets the status line and control states from
' the template count and selection counts.
Imports GallaTor.Objets.Editions
Imports GallaTor.UI.Core
Imports Lordaren.Core.UI

Namespace Forms.Editions
Public NotInheritable Class EditionRelances
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Private ReadOnly _UiWorker As IEditionRelancesUIWorker

    Public Sub New(titreFenetre As String, uiWorker As IEditionRelancesUIWorker)
        MyBase.New()

        InitializeComponent()
        ' Every handler uses _UiWorker without a null check, so a null worker is rejected here.
        If uiWorker Is Nothing Then Throw New ArgumentNullException("uiWorker")

        _UiWorker = uiWorker
        Me.Text = titreFenetre
    End Sub

#Region "Form events handlers"

    Private Sub For_Activated(sender As Object, e As System.EventArgs) Handles Me.Activated
        'Donne le focus au premier controle
        Txt_MaxElev.Focus()
    End Sub

    Private Sub For_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ctlAnnee.FillAnnees(2000)
        ' Must follow FillAnnees, because LoadEditions exits while no year is set.
        LoadEditions()
    End Sub
#End Region

#Region "Button event handler"
    Private Sub Btn_Rechercher_Click(sender As Object, e As System.EventArgs) Handles Btn_Rechercher.Click

        If _UiWorker.Publipostage Is Nothing Then Exit Sub
        ConnectBaseFormEvents(_UiWorker.Publipostage)
        Dim maxElev As Integer = 0
        Dim nbJours As Integer
        ' An empty Max field leaves maxElev at 0. For example, "" and "30" give
        ' RechercheRelance(0, 30). If either parse fails, the search is skipped, but the grid is
        ' still rebound and the counts refreshed.
        If (String.IsNullOrEmpty(Txt_MaxElev.Text) OrElse Integer.TryParse(Txt_MaxElev.Text, maxElev)) AndAlso Integer.TryParse(Txt_NbJours.Text, nbJours) Then
            Try
                _UiWorker.RechercheRelance(maxElev, nbJours)
            Catch
                ' Detaches events before rethrowing; the success path detaches only after
                ' rebinding, so a Finally cannot be used here.
                DisconnectBaseFormEvents(_UiWorker.Publipostage)
                Throw
            End Try
        End If
        dBind_Elements.DataSource = _UiWorker.Items

        DisconnectBaseFormEvents(_UiWorker.Publipostage)
        CompteElements()
    End Sub

    Private Sub Btn_Print_Click(sender As Object, e As System.EventArgs) Handles Btn_Print.Click
        If _UiWorker.Publipostage Is Nothing Then Exit Sub

        ConnectBaseFormEvents(_UiWorker.Publipostage)
        ' Finally keeps the events from staying attached when printing throws.
        Try
            _UiWorker.Publipostage.PrintRelance()
        Finally
            DisconnectBaseFormEvents(_UiWorker.Publipostage)
        End Try
    End Sub

    Private Sub Btn_Fermer_Click(sender As Object, e As System.EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub
#End Region

    Private Sub Textbox_Numeric_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_NbJours.KeyPress, Txt_MaxElev.KeyPress

        ' Digits and control keys such as Backspace pass. The minus sign is punctuation, so
        ' negative values cannot be typed, and Enter counts as whitespace.
        If Char.IsLetter(e.KeyChar) Or Char.IsPunctuation(e.KeyChar) Or Char.IsSymbol(e.KeyChar) Or Char.IsWhiteSpace(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub Txt_NbJours_Leave(sender As System.Object, e As System.EventArgs) Handles Txt_NbJours.Leave
        If String.IsNullOrEmpty(Txt_NbJours.Text) Then
            ' Restores a default on leaving so the NbJours parse in the search can succeed.
            Txt_NbJours.Text = "30"
        End If
    End Sub

#Region "Gridview event handler"


    Private Sub Grid_Eleveur_CurrentCellDirtyStateChanged(sender As Object, e As System.EventArgs) Handles Grid_Eleveur.CurrentCellDirtyStateChanged
        ' Commits checkbox edits at once, so the selection count changes on click rather than when
        ' the cell loses focus.
        If TypeOf CType(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
            Grid_Eleveur.CommitEdit(DataGridViewDataErrorContexts.Commit)
            CompteElements()
            dBind_Elements.ResetCurrentItem()
        End If
    End Sub
#End Region

    Protected Overrides Sub OnCompteElements(e As EventArgs)

        MyBase.OnCompteElements(e)
        ' Filters and search stay disabled until at least one template is loaded.
        Combo_Document.Enabled = (dBind_Courrier.Count > 0)
        Btn_Rechercher.Enabled = (dBind_Courrier.Count > 0)
        Txt_MaxElev.Enabled = (dBind_Courrier.Count > 0)
        Txt_NbJours.Enabled = (dBind_Courrier.Count > 0)
        MultiSel_Liste.LinkedElementsCount = dBind_Elements.Count

        ' Without a Publipostage, the counts show zero and both buttons are disabled, overriding
        ' the state set above.
        If _UiWorker.Publipostage Is Nothing Then
            StatusSetInfo(FormIcons.Information, "Nb éditions : {0}  -  Nb éditions sélect. : {1}", 0, 0)
            Btn_Print.Enabled = False
            Btn_Rechercher.Enabled = False
            Exit Sub
        End If

        ' While printing, search and print are both disabled; otherwise print needs at least one
        ' selected item.
        If Not _UiWorker.Publipostage.IsPrinting Then
            StatusSetInfo(FormIcons.Information, "Nb éditions : {0}  -  Nb éditions sélect. : {1}", _UiWorker.Publipostage.NombreTotalRelance, _UiWorker.Publipostage.NombreTotalRelanceSelectionne)
            Btn_Print.Enabled = (_UiWorker.Publipostage.NombreTotalRelanceSelectionne > 0)
            Btn_Rechercher.Enabled = True
        Else
            Btn_Print.Enabled = False
            Btn_Rechercher.Enabled = False
        End If

    End Sub

#Region "Combobox events handler"
    Private Sub LoadEditions()
        ' Or evaluates both sides. If either value is missing, the method exits and the previous
        ' templates stay bound.
        If (ctlAnnee.Annee Is Nothing) Or (CtlOrganisme_Organisme.Organisme Is Nothing) Then Exit Sub

        'Charge les modèles de courriers (Paramètres)
        dBind_Courrier.DataSource = _UiWorker.LoadEditions(ctlAnnee.Annee, CtlOrganisme_Organisme.Organisme)
        CompteElements()
        Combo_Document.Refresh()
    End Sub

    Private Sub dBind_Courrier_CurrentChanged(sender As Object, e As System.EventArgs) Handles dBind_Courrier.CurrentChanged
        ' Binding to the type empties the grid while keeping its item type, before the worker
        ' reloads.
        dBind_Elements.DataSource = GetType(ITiersInformation)
        If dBind_Courrier.Current Is Nothing Then
            _UiWorker.ResetPublipostage()
        Else
            ' Current is converted implicitly, so an item of another type would throw here.
            Dim courrier As BaseModeleEdition = dBind_Courrier.Current
            _UiWorker.LoadPublipostage(courrier, ctlAnnee.Annee)
            Grid_Eleveur.AutoGenerateColumns = False
            dBind_Elements.DataSource = _UiWorker.Items
        End If
        CompteElements()

    End Sub
#End Region

#Region "Multi-select handlers"
    Private Sub MultiSel_Liste_SelectAll(sender As Object, e As System.EventArgs) Handles MultiSel_Liste.SelectAll
        ' Selection is stored in the worker's items; only the counts are refreshed here.
        _UiWorker.SelectAll()
        CompteElements()
    End Sub

    Private Sub MultiSel_Liste_SelectNone(sender As Object, e As System.EventArgs) Handles MultiSel_Liste.SelectNone
        _UiWorker.SelectNone()
        CompteElements()
    End Sub
#End Region

    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As System.EventArgs) Handles ctlAnnee.AnneeChanged
        LoadEditions()
    End Sub

    Private Sub CtlOrganisme_Organisme_Changed(sender As Object, e As System.EventArgs) Handles CtlOrganisme_Organisme.OrganismeChanged
        LoadEditions()
    End Sub
End Class
End Namespace
