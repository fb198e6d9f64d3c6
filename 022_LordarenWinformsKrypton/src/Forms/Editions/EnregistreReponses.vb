Namespace Forms.Editions
''' <summary>
''' Screen for recording replies to tracked letters. Loading, searching and saving go through
''' IEnregistreReponsesUIWorker, and this form binds its lists.
''' </summary>
Public Class EnregistreReponses
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region "propriétés"

    ''' <summary>
    ''' controleur
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly _UiWorker As Lordaren.Core.UI.IEnregistreReponsesUIWorker

#End Region

#Region "constructeurs"

    ''' <summary>
    ''' constructeur 
    ''' </summary>
    ''' <param name="titreFenetre">titre de la fenetre</param>
    ''' <param name="uiWorker">WorkingObject ( inteface lien vers la BLL )</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal titreFenetre As String, _
                   ByVal uiWorker As Lordaren.Core.UI.IEnregistreReponsesUIWorker)

        ' cet appel est requis par le concepteur.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If uiWorker Is Nothing Then Throw New ArgumentNullException("uiWorker")

        _UiWorker = uiWorker

        Me.Text = titreFenetre

        AddHandler Btn_Reedition.Click, AddressOf Btn_Reedition_Click

    End Sub

#End Region

#Region "gestion des événements"

    ''' <summary>
    ''' création de la page
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
                         Handles Me.Load

        ' Years are filled before LoadEditions, which exits when no year is set.
        ctlAnnee.FillAnnees(2000)
        LoadEditions()

        ' The department selector follows the organisation chosen at load. It is set after the
        ' letters are loaded.
        ctlDepartement.InitializeFromOrganisme(CtlOrganisme_Organisme.Organisme)

    End Sub

    ''' <summary>
    ''' clique dans le bouton fermer
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                 Handles Btn_Fermer.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' clique dans le bouton valider
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub Btn_Validation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                     Handles Btn_Validation.Click
        ' The worker's Publipostage is connected to the form's base events only while the reply is
        ' being recorded.
        Me.ConnectBaseFormEvents(_UiWorker.Publipostage)
        Try
            _UiWorker.EnregistreReponse("OK")
        Finally
            Me.DisconnectBaseFormEvents(_UiWorker.Publipostage)
        End Try
        ' The counts are recomputed because recording replies can change which items are listed or
        ' ticked.
        CompteElements()
    End Sub

    ''' <summary>
    ''' clique dans le bouton rechercher
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub Btn_Rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                     Handles Btn_Rechercher.Click
        Me.ConnectBaseFormEvents(_UiWorker.Publipostage)
        Try
            _UiWorker.RechercheNonReponse(Me.ctlDepartement.Departement)
            ' Rebinding after the call makes the grid show whatever Items holds once the search is
            ' done.
            dBind_Reponses.DataSource = _UiWorker.Items
        Finally
            Me.DisconnectBaseFormEvents(_UiWorker.Publipostage)
        End Try

        CompteElements()

    End Sub

    ''' <summary>
    ''' clique dans le bouton rééditer
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks>réimprime le courrier de la ligne courante</remarks>
    Private Sub Btn_Reedition_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim editView As GallaTor.Objets.Editions.IEditHistoView = TryCast(dBind_Reponses.Current, GallaTor.Objets.Editions.IEditHistoView)
        If editView Is Nothing Then Exit Sub

        Me.ConnectBaseFormEvents(_UiWorker.Publipostage)
        Try
            _UiWorker.Reedition(editView)
        Finally
            Me.DisconnectBaseFormEvents(_UiWorker.Publipostage)
        End Try
    End Sub

    ''' <summary>
    ''' changement de valeur d'une cellule
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub Grid_Eleveur_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                         Handles Grid_Eleveur.CurrentCellDirtyStateChanged

        ' A ticked checkbox only reaches the bound item once the edit ends. Committing here pushes
        ' the tick at once, so CompteElements counts it straight away. Only checkbox cells are
        ' committed early.
        If TypeOf CType(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
            Grid_Eleveur.CommitEdit(DataGridViewDataErrorContexts.Commit)
            CompteElements()
            ' Refreshes the current row from its item after the forced commit.
            dBind_Reponses.ResetCurrentItem()
        End If

    End Sub

    ''' <summary>
    ''' chargement des editions de type courriers suivis
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub LoadEditions()

        ' si annee pas renseigné ou organisme pas renseigné on ne fait rien
        If Me.ctlAnnee.Annee Is Nothing Or Me.CtlOrganisme_Organisme.Organisme Is Nothing Then Exit Sub

        ' Replacing the list raises dBind_Courrier.CurrentChanged, which runs ReloadCourrier for
        ' the letter now current.
        dBind_Courrier.DataSource = _UiWorker.LoadEditions(Me.ctlAnnee.Annee, Me.CtlOrganisme_Organisme.Organisme)
        CompteElements()
        Combo_Document.Refresh()

    End Sub

    ''' <summary>
    ''' selection d'un nouveau courrier
    ''' </summary>
    ''' <remarks>recharge le publipostage pour le courrier</remarks>
    Private Sub ReloadCourrier()

        ' si annee pas renseigné on ne fait rien
        If Me.ctlAnnee.Annee Is Nothing Then Exit Sub

        ' Current is Nothing when the year and organisation have no tracked letters. Clearing the
        ' grid and resetting the worker stops the previous letter's recipients from staying on
        ' screen.
        If dBind_Courrier.Current Is Nothing Then
            dBind_Reponses.DataSource = Nothing
            _UiWorker.ResetPublipostage()
        Else
            Dim courrier As GallaTor.Objets.Editions.BaseModeleEdition = dBind_Courrier.Current
            _UiWorker.LoadPublipostage(courrier, Me.ctlAnnee.Annee)
            Grid_Eleveur.AutoGenerateColumns = False
            dBind_Reponses.DataSource = _UiWorker.Items
        End If

        CompteElements()

    End Sub

    ''' <summary>
    ''' changement de courrier
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub dBind_Courrier_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                              Handles dBind_Courrier.CurrentChanged
        ReloadCourrier()
    End Sub

    ''' <summary>
    ''' selection de tous le items
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub MultiSel_Liste_SelectAll(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectAll
        ' Selection is changed through the worker's items, which the grid is bound to. The counts
        ' are then refreshed.
        _UiWorker.SelectAll()
        CompteElements()
    End Sub

    ''' <summary>
    ''' deselection de tous les items
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub MultiSel_Liste_SelectNone(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiSel_Liste.SelectNone
        _UiWorker.SelectNone()
        CompteElements()
    End Sub

    ''' <summary>
    ''' changement de valeur dans le controle de selection de l'organisme
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub CtlOrganisme_Organisme_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles CtlOrganisme_Organisme.OrganismeChanged
        ' A new organisation reloads its letters first, then resets the department list to that
        ' organisation.
        LoadEditions()
        ctlDepartement.InitializeFromOrganisme(CtlOrganisme_Organisme.Organisme)
    End Sub

    ''' <summary>
    ''' changement de valeur dans le controle de selection de l'annee
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged
        ' A year change reloads the letters only. The department keeps its value.
        LoadEditions()
    End Sub

    ''' <summary>
    ''' changement de valeur dans le controle de selection du departement
    ''' </summary>
    ''' <param name="sender">objet qui a généré l'événement</param>
    ''' <param name="e">arguments associés à l'événement</param>
    ''' <remarks></remarks>
    Private Sub ctlDepartement_DepartementChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlDepartement.DepartementChanged
        ' This rebinds the grid to the current letter's mailing. The department is only passed to
        ' the worker by Rechercher.
        ReloadCourrier()
    End Sub

#End Region

End Class
End Namespace
