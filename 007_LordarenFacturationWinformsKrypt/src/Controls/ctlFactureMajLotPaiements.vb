' A Krypton user control for editing one payment batch of the selected organisme and year. It can
' create, save changes, validate or remove validation, delete and print a batch. The host sets
' CodeOrganisme and CodeAnnee, then either calls LoadLot or lets the user press New; the batch
' being edited is bound through dBind_Lot. _Lot and _Mode together drive MajCtl, which shows one
' of three layouts: no batch, new unsaved batch, or existing batch. Each database action saves,
' reloads, raises LotPaiementsUpdated with the action done, then reloads or resets the display,
' while showing the composition is handed to the host through LotPaiementsActionRequested.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Editions
Imports Lordaren.InterServices.Objets

Namespace Controls
Public NotInheritable Class CtlFactureMajLotPaiements
    Inherits KryptonUserControl

#Region " Evènements "
    ''' <summary>
    ''' Raised after each successful create, save, validation change or deletion, and after
    ''' returning from the composition view. It carries the batch and the action performed (Create,
    ''' Update or Delete).
    ''' </summary>
    Public Event LotPaiementsUpdated As System.EventHandler(Of LotPaiementsUpdatedEventArgs)
    Private Sub OnLotPaiementsUpdated(e As LotPaiementsUpdatedEventArgs)
        RaiseEvent LotPaiementsUpdated(Me, e)
    End Sub

    ''' <summary>
    ''' Lets the host carry out work the control does not do itself; here it is only used to show
    ''' the batch detail. RaiseEvent runs the handlers synchronously, so the code after it runs only
    ''' once the host returns.
    ''' </summary>
    Public Event LotPaiementsActionRequested As System.EventHandler(Of LotPaiementsEventArgs)
    Private Sub OnLotPaiementsActionRequested(e As LotPaiementsEventArgs)
        RaiseEvent LotPaiementsActionRequested(Me, e)
    End Sub

#End Region

#Region " Variables "

    ''' <summary>
    ''' The batch being edited. In Update mode it is the result of lot.Copy from LoadLot; in Add
    ''' mode it is a new object built by Btn_New_Click.
    ''' </summary>
    Private _Lot As LotPaiements
    Private _Annee As Annee
    Private _Organisme As Organisme
    ''' <summary>
    ''' None means nothing is being edited, Add means an unsaved new batch, and Update means a batch
    ''' loaded for editing.
    ''' </summary>
    Private _Mode As ModeMajObjet
#End Region

#Region " Propriétés "

    ''' <summary>
    ''' Stored as an Annee and read back in two-digit notation; null or empty clears it. Unlike
    ''' CodeOrganisme, setting it does not call MajCtl.
    ''' </summary>
    Public Property CodeAnnee As String
        Get
            If _Annee IsNot Nothing Then Return _Annee.Notation2Chiffres
            Return String.Empty
        End Get
        Set(value As String)
            _Annee = (If(String.IsNullOrEmpty(value), Nothing, New Annee(value)))
        End Set
    End Property

    ''' <summary>
    ''' An empty value clears the organisme. Setting it refreshes the display, so New is enabled
    ''' only when an organisme is set.
    ''' </summary>
    Public Property CodeOrganisme As String
        Get
            If _Organisme IsNot Nothing Then Return _Organisme.IdOrganisme
            Return String.Empty
        End Get
        Set(value As String)
            _Organisme = (If(String.IsNullOrEmpty(value), Nothing, Organisme.GetOrganisme(value)))
            MajCtl()
        End Set
    End Property

#End Region

#Region " Méthodes "
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initiation quelconque après l'appel InitializeComponent().
        _Mode = ModeMajObjet.None

    End Sub

    ''' <summary>
    ''' Setting the binding source's DataSource to the type keeps the bound controls' mapping while
    ''' showing no item.
    ''' </summary>
    Public Sub Reset()
        _Lot = Nothing
        dBind_Lot.DataSource = GetType(LotPaiements)
        _Mode = ModeMajObjet.None
        MajCtl()
    End Sub

    ''' <summary>
    ''' A null lot throws, but a missing organisme makes the call return silently and leaves the
    ''' current state untouched. The control binds lot.Copy, not the caller's object.
    ''' </summary>
    Public Sub LoadLot(lot As LotPaiements)
        If lot Is Nothing Then Throw New ArgumentNullException("lot")
        If _Organisme Is Nothing Then Exit Sub

        _Lot = lot.Copy
        dBind_Lot.DataSource = _Lot

        _Mode = ModeMajObjet.Update
        MajCtl()
    End Sub

    Private Sub MajCtl()
        ' Or does not short-circuit, but both tests are null-safe. Either condition gives the
        ' empty layout, as after Reset.
        If (_Lot Is Nothing) Or (_Mode = ModeMajObjet.None) Then
            'Pas de lot en cours
            Btn_New.Enabled = (_Organisme IsNot Nothing)
            Btn_Effacer.Visible = False
            'Caractéristique
            grpBoxCaracteristique.Visible = False
            'Composition
            grpBoxComposition.Visible = False
            'Modifier
            Btn_Modifier.Visible = False
            'Supprimer
            Btn_Supprimer.Visible = False
            'Imprimer
            Btn_Imprimer.Visible = False

        Else
            ' A new batch only offers Creer; validation, composition, modify, delete and print
            ' stay hidden until the batch has been created.
            If _Mode = ModeMajObjet.Add Then
                'Nouveau lot
                Btn_New.Enabled = False
                Btn_Effacer.Visible = True
                'Caractéristique
                grpBoxCaracteristique.Visible = True
                grpBoxCaracteristique.Values.Description = String.Empty
                Btn_Creer.Visible = True
                DtPick_DtValidation.Visible = False
                Btn_Valider.Visible = False
                Btn_OterValidation.Visible = False
                'Composition
                grpBoxComposition.Visible = False
                'Modifier
                Btn_Modifier.Visible = False
                'Supprimer
                Btn_Supprimer.Visible = False
                'Imprimer
                Btn_Imprimer.Visible = False

            Else
                'Lot en cours d'utilisation
                Btn_New.Enabled = False
                Btn_Effacer.Visible = True
                'Caractéristique
                grpBoxCaracteristique.Visible = True
                grpBoxCaracteristique.Values.Description = "ID: {0}".ToFormatInvariant(_Lot.IdLotPaiements)
                Btn_Creer.Visible = False
                DtPick_DtValidation.Visible = True
                Btn_Valider.Visible = True
                ' Validation needs an unvalidated batch with at least one payment; for example,
                ' HasValidation False with NombrePaiements 0 disables the button.
                Btn_Valider.Enabled = (Not _Lot.HasValidation) And (_Lot.NombrePaiements > 0)
                Btn_OterValidation.Visible = True
                Btn_OterValidation.Enabled = _Lot.HasValidation
                ' Overrides the visibility set a few lines above, so the date is only shown once
                ' the batch is validated.
                DtPick_DtValidation.Visible = _Lot.HasValidation
                'Composition
                grpBoxComposition.Visible = True
                'Modifier
                Btn_Modifier.Visible = True
                'Supprimer
                Btn_Supprimer.Visible = True
                ' A validated batch cannot be deleted; its validation must be removed first.
                Btn_Supprimer.Enabled = Not _Lot.HasValidation
                'Imprimer
                Btn_Imprimer.Visible = True
                Btn_Imprimer.Enabled = _Lot.NombrePaiements > 0

            End If

        End If

    End Sub

    ''' <summary>
    ''' The order matters: the host shows the composition synchronously, then the batch is reloaded
    ''' to pick up changes made there, listeners are notified with Update, and LoadLot rebinds a
    ''' fresh copy.
    ''' </summary>
    Private Sub OpenCompositionLot()

        If _Lot Is Nothing Then Exit Sub
        OnLotPaiementsActionRequested(New LotPaiementsEventArgs(_Lot, ControleLotPaiementsAction.ShowDetailLotPaiement))
        _Lot.Reload()
        OnLotPaiementsUpdated(New LotPaiementsUpdatedEventArgs(_Lot, ActionRealiseSurObjet.Update))
        LoadLot(_Lot)

    End Sub

#End Region

#Region " Traitements Events "
    ''' <summary>
    ''' Both organisme and year are required; if either is missing, the click does nothing and shows
    ''' no message.
    ''' </summary>
    Private Sub Btn_New_Click(sender As Object, e As EventArgs) Handles Btn_New.Click
        If _Organisme Is Nothing Then Exit Sub
        If _Annee Is Nothing Then Exit Sub
        ParentCursorSetHourglass()
        Dim lot As New LotPaiements() With {.Annee = _Annee, .CodeOrganisme = _Organisme.IdOrganisme}
        _Lot = lot
        dBind_Lot.DataSource = _Lot

        Btn_CompositionLot.Focus()
        _Mode = ModeMajObjet.Add
        MajCtl()
        ParentCursorSetDefaut()
    End Sub

    Private Sub Btn_Effacer_Click(sender As Object, e As EventArgs) Handles Btn_Effacer.Click
        ParentCursorSetHourglass()
        Reset()
        ParentCursorSetDefaut()
    End Sub

    Private Sub Btn_Imprimer_Click(sender As Object, e As EventArgs) Handles Btn_Imprimer.Click
        If _Lot Is Nothing Then Exit Sub
        Using ImprESC As New PrintEtatLotPaiements(_Lot, "Facturation - Impression d'un lot de paiements")
            ImprESC.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent, ParentForm)
        End Using
    End Sub

    ''' <summary>
    ''' If the save fails, the cursor and status are restored and the control stays in Add mode, so
    ''' Creer can be pressed again. On success the batch is reloaded and Create is announced,
    ''' LoadLot switches to Update mode, and the composition opens so payments can be added at once.
    ''' </summary>
    Private Sub Btn_Creer_Click(sender As Object, e As EventArgs) Handles Btn_Creer.Click
        If _Lot Is Nothing Then Exit Sub

        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement de la création du lot de paiements {0} en cours ...".ToFormatInvariant(_Lot.LibelleNumeroLotComplet))
        If _Lot.SaveToDatabase = False Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Exit Sub
        End If
        _Lot.Reload()
        OnLotPaiementsUpdated(New LotPaiementsUpdatedEventArgs(_Lot, ActionRealiseSurObjet.Create))
        LoadLot(_Lot)
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
        OpenCompositionLot()
    End Sub

    ''' <summary>
    ''' After a successful save, Reset clears the control instead of keeping the batch displayed.
    ''' </summary>
    Private Sub Btn_Modifier_Click(sender As Object, e As EventArgs) Handles Btn_Modifier.Click
        If _Lot Is Nothing Then Exit Sub

        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement de la modification du lot de paiements {0} en cours ...".ToFormatInvariant(_Lot.LibelleNumeroLotComplet))
        If _Lot.SaveToDatabase = False Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Exit Sub
        End If
        _Lot.Reload()
        OnLotPaiementsUpdated(New LotPaiementsUpdatedEventArgs(_Lot, ActionRealiseSurObjet.Update))
        Reset()
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
    End Sub

    ''' <summary>
    ''' After saving and reloading, MajCtl is called instead of LoadLot, so the same bound object
    ''' stays in place and only the enabled states are recomputed.
    ''' </summary>
    Private Sub Btn_OterValidation_Click(sender As Object, e As EventArgs) Handles Btn_OterValidation.Click
        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement de la suppression de la validation du lot de paiements {0} en cours ...".ToFormatInvariant(_Lot.LibelleNumeroLotComplet))
        _Lot.OterValidationLot()
        If _Lot.SaveToDatabase = False Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Exit Sub
        End If
        _Lot.Reload()
        OnLotPaiementsUpdated(New LotPaiementsUpdatedEventArgs(_Lot, ActionRealiseSurObjet.Update))
        MajCtl()
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
    End Sub

    ''' <summary>
    ''' Mirrors Btn_OterValidation_Click. ValiderLot changes the batch in memory, and SaveToDatabase
    ''' persists that change.
    ''' </summary>
    Private Sub Btn_Valider_Click(sender As Object, e As EventArgs) Handles Btn_Valider.Click
        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement de la validation du lot de paiements {0} en cours ...".ToFormatInvariant(_Lot.LibelleNumeroLotComplet))
        _Lot.ValiderLot()
        If _Lot.SaveToDatabase = False Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Exit Sub
        End If
        _Lot.Reload()
        OnLotPaiementsUpdated(New LotPaiementsUpdatedEventArgs(_Lot, ActionRealiseSurObjet.Update))
        MajCtl()
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
    End Sub

    ''' <summary>
    ''' Deletion takes two steps: Delete must succeed, then SaveToDatabase persists it. If Delete
    ''' fails, the batch stays displayed; if the save fails, the control is reset. The event carries
    ''' the batch object without reloading it.
    ''' </summary>
    Private Sub Btn_Supprimer_Click(sender As Object, e As EventArgs) Handles Btn_Supprimer.Click
        If _Lot Is Nothing Then Exit Sub

        ParentCursorSetHourglass()
        ParentStatusSetInfo(FormIcons.Disquette, "Enregristrement de la suppression du lot de paiements {0} en cours ...".ToFormatInvariant(_Lot.LibelleNumeroLotComplet))
        If _Lot.Delete = False Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Exit Sub
        End If
        If _Lot.SaveToDatabase = False Then
            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
            Reset()
            Exit Sub
        End If

        OnLotPaiementsUpdated(New LotPaiementsUpdatedEventArgs(_Lot, ActionRealiseSurObjet.Delete))

        Reset()
        ParentCursorSetDefaut()
        ParentResetAllStatusInfo()
    End Sub

    ''' <summary>
    ''' Same path as after creation: the host shows the composition, then the batch is reloaded and
    ''' rebound.
    ''' </summary>
    Private Sub Btn_CompositionLot_Click(sender As Object, e As EventArgs) Handles Btn_CompositionLot.Click
        OpenCompositionLot()
    End Sub

#End Region


End Class
End Namespace
