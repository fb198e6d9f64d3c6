Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers

Namespace Forms.Compta

    ''' <summary>
    ''' Les titres (numéro, date, année) des factures d'un bordereau ou d'une demande de facturation.
    ''' Modifiables ou non selon l'appelant ; les changements sont enregistrés ensemble (titres MUSE compris).
    ''' </summary>
    Partial Public NotInheritable Class DetailTitres

#Region "Champs privés"

        ''' <summary>
        ''' Exactly one of _Bordereau and _DemFact is set, depending on the public constructor used;
        ''' LoadTitres picks its source by testing _DemFact.
        ''' </summary>
        Private ReadOnly _Bordereau As Bordereau
        Private ReadOnly _DemFact As DemandeFacturation
        Private ReadOnly _Modifiable As Boolean
        Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker
        ''' <summary>
        ''' Replaced on each load and Nothing before the first, which is why MajBoutons and
        ''' FormClosing test it.
        ''' </summary>
        Private _Titres As FactureMajTitreCollection

#End Region

#Region "Constructeur"

        ''' <param name="bModifiable">Vrai : les titres peuvent être saisis et enregistrés ; faux : consultation.</param>
        Public Sub New(ByVal bord As Bordereau, ByVal bModifiable As Boolean, ByVal factureUIWorker As IEditionFactureUIWorker)
            ' The private constructor runs first, so the designer and the worker check are done
            ' before bord is checked.
            Me.New(bModifiable, factureUIWorker)
            If bord Is Nothing Then Throw New ArgumentNullException("bord")
            _Bordereau = bord
            BanniereTitre = "Titres du bordereau n°" & _Bordereau.NumeroOrdre.ToString(Globalization.CultureInfo.InvariantCulture)
        End Sub

        ''' <summary>Les titres des factures d'une demande de facturation, modifiables.</summary>
        Public Sub New(ByVal demFact As DemandeFacturation, ByVal factureUIWorker As IEditionFactureUIWorker)
            ' Titles of an invoicing request can always be edited.
            Me.New(True, factureUIWorker)
            If demFact Is Nothing Then Throw New ArgumentNullException("demFact")
            _DemFact = demFact
            BanniereTitre = "Titres de la demande de facturation " & _DemFact.LibelleNumeroDemandeComplet
        End Sub

        Private Sub New(ByVal bModifiable As Boolean, ByVal factureUIWorker As IEditionFactureUIWorker)

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")

            _Modifiable = bModifiable
            _FactureUIWorker = factureUIWorker

            ' In consultation mode the grid is read-only and the save and cancel buttons are
            ' hidden as well as disabled.
            dGrid_Titres.ReadOnly = Not _Modifiable
            Btn_Enregistrer.Visible = _Modifiable
            Btn_Annuler.Visible = _Modifiable

            BanniereTexte = If(_Modifiable,
                               "Saisissez le numéro, la date et l'année du titre de chaque facture, puis enregistrez.",
                               "La liste ci-dessous donne le titre de chaque facture du bordereau.")
            ' _Titres is still Nothing here, so both buttons start disabled until the load.
            MajBoutons()
        End Sub

#End Region

#Region "Chargement"

        Private Sub Form_FormLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles Me.FormLoaded
            LoadTitres()
        End Sub

        Private Sub LoadTitres()
            CursorSetHourglass()
            ' HandleBaseFormEvents is passed so the load reports its progress through the form's
            ' usual handling.
            _Titres = If(_DemFact Is Nothing, FactureMajTitreCollection.Load(_Bordereau, AddressOf HandleBaseFormEvents),
                         FactureMajTitreCollection.Load(_DemFact, AddressOf HandleBaseFormEvents))
            ' Binding a fresh collection drops any unsaved edits; Annuler and a successful save
            ' both rely on this.
            dBindTitres.DataSource = _Titres
            CursorSetDefaut()
            MajBoutons()
        End Sub

#End Region

#Region "Boutons"

        ''' <summary>Enregistrer and Annuler act only on titles changed in a form that allows it.</summary>
        Private Sub MajBoutons()
            Dim dirty As Boolean = _Modifiable AndAlso _Titres IsNot Nothing AndAlso _Titres.IsDirty
            Btn_Enregistrer.Enabled = dirty
            Btn_Annuler.Enabled = dirty
        End Sub

        Private Sub Btn_Enregistrer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Enregistrer.Click
            Enregistrer()
        End Sub

        Private Function Enregistrer() As Boolean
            ' Commits the cell being edited so its value is in _Titres before the save.
            dBindTitres.EndEdit()
            CursorSetHourglass()
            StatusSetInfo(FormIcons.Disquette, "Enregistrement des titres en cours ...")
            Dim ok As Boolean = _Titres.SaveToDatabase()
            ResetAllStatusInfo()
            ' On success the titles are reloaded from the database, which clears the dirty state;
            ' on failure the edits stay in the grid and the buttons are refreshed.
            If ok Then LoadTitres() Else MajBoutons()
            Return ok
        End Function

        Private Sub Btn_Annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Annuler.Click
            ' Cancelling is a reload: every unsaved change is dropped.
            LoadTitres()
        End Sub

        Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
            Close()
        End Sub

        ''' <summary>Titles changed and not saved: the user saves them, drops them or stays.</summary>
        Private Sub Form_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            ' Commits a pending cell edit so it counts in the dirty test below.
            dBindTitres.EndEdit()
            If Not (_Modifiable AndAlso _Titres IsNot Nothing AndAlso _Titres.IsDirty) Then Return
            Select Case UserMessage.MessageQuestion(MessageQuestionType.OuiNonAnnuleOuAbandonner,
                                                    "Enregistrer les titres ?",
                                                    "Des titres ont été modifiés. Voulez-vous les enregistrer avant de fermer ?")
                Case UserMessageResponse.Yes
                    ' A failed save keeps the form open so the edits are not lost.
                    e.Cancel = Not Enregistrer()
                ' No: the form closes and the changes are dropped.
                Case UserMessageResponse.No
                Case Else
                    ' Any other answer keeps the form open.
                    e.Cancel = True
            End Select
        End Sub

#End Region

#Region "Grille"

        Private Sub dBindTitres_ListChanged(ByVal sender As Object, ByVal e As ComponentModel.ListChangedEventArgs) Handles dBindTitres.ListChanged
            ' Edits to a title raise ListChanged, so the buttons follow the dirty state as the
            ' user types.
            MajBoutons()
        End Sub

        Private Sub dGrid_Titres_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dGrid_Titres.DataError
            ' A value the title does not accept (a number or a date that is none) stays in the cell until it is corrected.
            e.Cancel = True
        End Sub

        ''' <summary>Opens the invoice of the row.</summary>
        Private Sub dGrid_Titres_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Titres.DoubleClick
            ' Current is Nothing on an empty grid or when the row is not a title.
            Dim fact As FactureMajTitre = TryCast(dBindTitres.Current, FactureMajTitre)
            If fact Is Nothing Then Return
            ' The titles shown here are not reloaded after the invoice window closes.
            Using frm As New MajFacture(fact, _FactureUIWorker)
                frm.ShowDialog(InitialFormPosition.CenterParent, Me)
            End Using
        End Sub

#End Region

    End Class

End Namespace
