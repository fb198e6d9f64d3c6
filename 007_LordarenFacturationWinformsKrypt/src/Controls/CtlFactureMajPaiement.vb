' Edits one invoice payment at a time, either newly created or loaded from outside, and reports a
' successful creation, modification or deletion through the PaiementUpdated event. The fields
' _Paiement, _Mode, _Organisme, _ResteAPayer and _Annule are shared state read by MajCtl, which
' every setter and action calls to refresh button states, visibility and widths. LoadPaiement or
' the New button sets the payment, fills the type combo from _Organisme and the payment's
' validation flag, binds the payment and sets the mode. The action buttons then validate or
' delete, raise the event and call Reset to return to the idle state. Organisme must be set before
' LoadPaiement, which otherwise returns False.
Imports System.ComponentModel
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Core


Namespace Controls
Friend NotInheritable Class CtlFactureMajPaiement
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

    ''' <summary>
    ''' Carries the edited payment and the action performed; it is raised only after Validate or
    ''' Delete succeeds, and the control resets right afterwards.
    ''' </summary>
    Public Event PaiementUpdated As EventHandler(Of PaiementUpdatedEventArgs)

    Private Sub OnPaiementUpdated(ByVal e As PaiementUpdatedEventArgs)
        RaiseEvent PaiementUpdated(Me, e)
    End Sub


    Public Sub New()
        Me.InitializeComponent()
        ' Starts with no payment, so MajCtl's first branch disables and hides the editing fields.
        Me._Mode = ModeMajObjet.Aucun
    End Sub



    ' Contient le paiement à créer ou en cours de modification
    Private _Paiement As Paiement

    ' Indique quel est le mode de l'objet (ajout ou modif)
    Private _Mode As GallaTor.Objets.Core.ModeMajObjet

    Private _Organisme As Lordaren.InterServices.Objets.Organisme

    ''' <summary>
    ''' Caps the amount of a new payment in Btn_AjouterArticle_Click and pre-fills it in
    ''' Btn_NewArticle_Click; the New button is enabled only while it is above zero.
    ''' </summary>
    Private _ResteAPayer As Decimal
    ''' <summary>
    ''' When True, the New button stays disabled even if an amount remains to be paid.
    ''' </summary>
    Private _Annule As Boolean
    Private _CodeFacture As Integer

    ''' <summary>
    ''' The setter refreshes the control because the New button depends on this value.
    ''' </summary>
    Public Property ResteAPayer() As Decimal
        Get
            Return _ResteAPayer
        End Get
        Set(value As Decimal)
            _ResteAPayer = value
            MajCtl()
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not refresh the display; the value is only read when
    ''' the New button builds a payment.
    ''' </summary>
    Public Property CodeFacture() As Integer
        Get
            Return _CodeFacture
        End Get
        Set(value As Integer)
            _CodeFacture = value
        End Set
    End Property


    ''' <summary>
    ''' Its CodeComptabilite selects the offered payment types, and LoadPaiement refuses to load a
    ''' payment while it is Nothing.
    ''' </summary>
    Public Property Organisme() As Lordaren.InterServices.Objets.Organisme
        Get
            Return _Organisme
        End Get
        Set(value As Lordaren.InterServices.Objets.Organisme)
            _Organisme = value
            MajCtl()
        End Set
    End Property


    Public Property Annule As Boolean
        Get
            Return _Annule
        End Get
        Set(value As Boolean)
            _Annule = value
            Me.MajCtl()
        End Set
    End Property

    Public Sub Reset()

        ' Binding to the Paiement type instead of an instance leaves the bound fields without an
        ' object to show.
        Me.dBind_Paiement.DataSource = GetType(Paiement)
        Me._Paiement = Nothing
        Me.cmbTypePaiement.Clear()
        Me._Mode = ModeMajObjet.Aucun
        MajCtl()

    End Sub

    Public Function LoadPaiement(ByVal paiement As Paiement) As Boolean

        ' Passing Nothing throws, while a missing Organisme only returns False and leaves the
        ' current state unchanged.
        If paiement Is Nothing Then Throw New ArgumentNullException("paiement")

        If _Organisme Is Nothing Then Return False

        ' The control keeps the object returned by Copy rather than the argument, so the bindings
        ' edit that object and the event later carries it.
        Me._Paiement = paiement.Copy

        ' LoadComboTypePaiement reads _Paiement, so it must run after the assignment above.
        LoadComboTypePaiement()

        Me.dBind_Paiement.DataSource = Me._Paiement

        Me._Mode = ModeMajObjet.Modification

        MajCtl()

        Return True

    End Function


    Private Sub LoadComboTypePaiement()

        Dim listeCodes As New List(Of String)

        ' Without a payment or an organisme there is nothing to choose from, so the combo is
        ' emptied.
        If Me._Paiement Is Nothing Or Me._Organisme Is Nothing Then
            Me.cmbTypePaiement.Clear()
            Return
        End If

        ' A payment with validation is offered only "B". Otherwise the list depends on the
        ' accounting code: for "GDS" the combo gets C, E, V, M, A, G, and for any code outside the
        ' three listed it gets C, E, T, M, D, A.
        Select Case Me._Organisme.CodeComptabilite
            Case "GDS", "GDB", "GDH"
                If _Paiement.HasValidation Then
                    listeCodes.Add("B")
                Else
                    listeCodes.Add("C")
                    listeCodes.Add("E")
                    listeCodes.Add("V")
                    listeCodes.Add("M")
                    listeCodes.Add("A")
                    listeCodes.Add("G")
                End If
            Case Else
                If _Paiement.HasValidation Then
                    listeCodes.Add("B")
                Else
                    listeCodes.Add("C")
                    listeCodes.Add("E")
                    listeCodes.Add("T")
                    listeCodes.Add("M")
                    listeCodes.Add("D")
                    listeCodes.Add("A")
                End If
        End Select


        Dim codes() As String = listeCodes.ToArray
        Dim l As New GallaTor.UI.Specialized.RefDiversComboItemCollection
        ' Only references of category "FATYPA" whose codes appear in the array are loaded, so the
        ' combo holds exactly the selected types.
        For Each ref As RefFacturationDivers In RefFacturationDiversCollection.Load("FATYPA", codes)
            l.Add(ref)
        Next
        cmbTypePaiement.Initialize(l)

    End Sub


    ' Initialise les contrôles
    Private Sub MajCtl()

        ' Taille de borne selon la validation présente ou non.
        Dim MaxBorneComboTypePaiement As Integer = Me.Txt_LibTypeValidation.Location.X + Me.Txt_LibTypeValidation.Width
        ' Both bounds are the right edge of Txt_LibTypeValidation and give the full width used
        ' when the validation fields are hidden.
        Dim MaxBorneTextDetail As Integer = Me.Txt_LibTypeValidation.Location.X + Me.Txt_LibTypeValidation.Width

        ' Visibility is reset here because a previous call may have hidden these pickers for an
        ' unpaid validated payment.
        Me.DtPick_DtPaiement.Visible = True
        Me.cmbTypePaiement.Visible = True

        If Me._Paiement Is Nothing Or Me._Mode = ModeMajObjet.Aucun Then

            ' Par défaut, les boutons sont tous désactivés, sauf Nouveau si un reste à payer existe
            Me.Btn_AjouterArticle.Enabled = False
            Me.Btn_ModifierArticle.Enabled = False
            Me.Btn_SupprimerArticle.Enabled = False

            ' For example, a remaining amount of 0 disables New, while 50 with Annule False
            ' enables it.
            Me.Btn_NewArticle.Enabled = (Me._ResteAPayer > 0 And Not Me._Annule)
            Me.Btn_EffacerArticle.Enabled = False

            ' Rend invisible le paiement
            Me.DtPick_DtValidation.Visible = False
            Me.Txt_LibTypeValidation.Visible = False
            Me.Txt_LibBordereau.Visible = False

            ' Desactive les interactions avec le paiement
            Me.Txt_Detail.TextEnabled = False
            Me.Txt_MontantPaye.TextEnabled = False

            Me.DtPick_DtPaiement.DateEnabled = False
            Me.cmbTypePaiement.ListeEnabled = False

            ' Cache l'ID
            Me.Lbl_IDPaiement_Tit.Visible = False
            Me.Lbl_IDPaiement.Visible = False

            ' With the validation fields hidden, the combo and detail box stretch to the shared
            ' right bound.
            Me.cmbTypePaiement.Width = MaxBorneComboTypePaiement - Me.cmbTypePaiement.Location.X
            Me.Txt_Detail.Width = MaxBorneTextDetail - Me.Txt_Detail.Location.X

            Return
        End If

        ' The ID labels are shown only for a payment with a positive identifier; they were hidden
        ' in the idle branch.
        If _Paiement.IdPaiement > 0 Then
            Me.Lbl_IDPaiement_Tit.Visible = True
            Me.Lbl_IDPaiement.Visible = True
        End If

        ' Rend accessible l'édition du paiement
        Me.Btn_EffacerArticle.Enabled = True
        Me.Btn_NewArticle.Enabled = False

        ' Active les interactions avec le paiement
        Me.Txt_Detail.TextEnabled = True
        ' With validation, the combo and detail box stop 2 pixels before the bordereau label and
        ' the validation date picker, which then share the row.
        If _Paiement.HasValidation Then
            Me.cmbTypePaiement.Width = Me.Txt_LibBordereau.Location.X - 2 - Me.cmbTypePaiement.Location.X
            Me.Txt_Detail.Width = Me.DtPick_DtValidation.Location.X - 2 - Me.Txt_Detail.Location.X
        Else
            Me.cmbTypePaiement.Width = MaxBorneComboTypePaiement - Me.cmbTypePaiement.Location.X
            Me.Txt_Detail.Width = MaxBorneTextDetail - Me.Txt_Detail.Location.X
        End If
        Me.Txt_MontantPaye.TextEnabled = True
        Me.DtPick_DtPaiement.DateEnabled = True
        ' Doit-il y a avoir une validation ?
        Me.DtPick_DtValidation.Visible = _Paiement.HasValidation
        Me.Txt_LibTypeValidation.Visible = _Paiement.HasValidation

        ' Si date de paiement nulle et AvecValidation, le paiement n'a pas encore été fait et ne peut pas accepter de saisie
        If _Paiement.HasValidation And _Paiement.DatePaiement = Nothing Then
            Me.DtPick_DtPaiement.Visible = False
            Me.cmbTypePaiement.Visible = False
            Me.Txt_LibBordereau.Visible = False
        Else
            Me.DtPick_DtPaiement.Visible = True
            Me.cmbTypePaiement.Visible = True
            Me.Txt_LibBordereau.Visible = True
        End If

        ' In creation, only Ajouter is active and amount, date and type are editable.
        If _Mode = ModeMajObjet.Creation Then
            Me.Btn_AjouterArticle.Enabled = True
            Me.Btn_ModifierArticle.Enabled = False
            Me.Btn_SupprimerArticle.Enabled = False

            Me.Txt_MontantPaye.ReadOnly = False
            Me.DtPick_DtPaiement.ReadOnly = False
            Me.cmbTypePaiement.ListeEnabled = True

        Else ' modification
            Me.Btn_AjouterArticle.Enabled = False
            Me.Btn_ModifierArticle.Enabled = True
            ' In modification, a validated or automatic payment cannot be deleted and its amount,
            ' date and type are read-only. Modifier stays enabled, so the detail text can still be
            ' saved.
            Me.Btn_SupprimerArticle.Enabled = Not _Paiement.HasValidation And Not _Paiement.EstAutomatique

            Me.Txt_MontantPaye.ReadOnly = _Paiement.HasValidation Or _Paiement.EstAutomatique
            Me.DtPick_DtPaiement.ReadOnly = _Paiement.HasValidation Or _Paiement.EstAutomatique

            Me.cmbTypePaiement.ListeEnabled = Not _Paiement.HasValidation And Not _Paiement.EstAutomatique

        End If


    End Sub

    ' GESTION DES PAIEMENTS

    ' Sauvegarde le paiement en cours de saisie
    Private Sub Btn_AjouterArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_AjouterArticle.Click
        If _Paiement Is Nothing Then
            Reset()
            Return
        End If
        ' This over-payment check exists only when saving a creation. For example, 120 against a
        ' remaining 100 shows the warning in fr-FR currency, and the payment stays open for
        ' correction.
        If Me._Paiement.MontantPaye > Me._ResteAPayer Then
            GallaTor.UI.Core.UserMessage.MessageWarning("Saisie non valide", "Le montant payé (" & _Paiement.MontantPaye.ToString("C2", New System.Globalization.CultureInfo("fr-FR")) & ") ne peut être supérieur au montant restant à payer (" & Me._ResteAPayer.ToString("C2", New System.Globalization.CultureInfo("fr-FR")) & ") !")
            Return
        End If

        ' If validation fails, the payment and the mode are kept so the user can correct the
        ' entry.
        If Me._Paiement.Validate() Then
            Me.OnPaiementUpdated(New PaiementUpdatedEventArgs(Me._Paiement, ActionRealiseSurObjet.Creation))
            Reset()

        End If

    End Sub

    ' Sauvegarde le paiement en cours de modification
    Private Sub Btn_ModifierArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ModifierArticle.Click

        If _Paiement Is Nothing Then
            Reset()
            Return
        End If

        ' No amount check applies when saving a modification, only Validate.
        If Me._Paiement.Validate() Then
            Me.OnPaiementUpdated(New PaiementUpdatedEventArgs(Me._Paiement, ActionRealiseSurObjet.Modifie))
            Reset()
        End If


    End Sub

    ' Supprime le paiement actuellement sélectionné
    Private Sub Btn_SupprimerArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_SupprimerArticle.Click


        If _Paiement Is Nothing Then
            Reset()
            Return
        End If

        ' Delete runs on the object itself, and the event is raised only when it reports success.
        If Me._Paiement.Delete() Then
            Me.OnPaiementUpdated(New PaiementUpdatedEventArgs(Me._Paiement, ActionRealiseSurObjet.Supprime))
            Reset()
        End If
    End Sub



    ' GESTION DE LA SAISIE DU PAIEMENT

    ' Crée un nouveau paiement
    Private Sub Btn_NewArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_NewArticle.Click


        ' The new payment is pre-filled with the whole remaining amount and today's date without
        ' time; for example, a remaining 75.50 gives MontantPaye 75.50.
        Dim paiement As Paiement = New Paiement()
        paiement.CodeFacture = CodeFacture
        paiement.MontantPaye = Me._ResteAPayer
        paiement.DatePaiement = Date.Now.Date
        paiement.EstAutomatique = False

        _Paiement = paiement
        LoadComboTypePaiement()
        Me.dBind_Paiement.DataSource = _Paiement

        ' The first allowed type is preselected so the payment does not start without a type.
        If Me.cmbTypePaiement.Count > 0 Then
            Me.cmbTypePaiement.SelectFirstItem()
        End If

        Me.Txt_MontantPaye.Focus()

        ' The mode is set after binding so that MajCtl takes the creation branch.
        Me._Mode = ModeMajObjet.Creation
        Me.MajCtl()

    End Sub

    ' Efface les données saisie
    Private Sub Btn_EffacerArticle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_EffacerArticle.Click
        Me.Reset()
    End Sub

    ' Lors de la saisie d'une information de paiement, on sélectionne tout afin de permettre de modifier la valeur sans être gêné par l'existence de l'ancienne valeur
    Private Sub Textbox_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Txt_Detail.Enter, Txt_MontantPaye.Enter
        ' The cast relies on both handled controls being LabeledTextBox instances.
        CType(sender, GallaTor.Winforms.Krypton.Controls.LabeledTextBox).SelectAll()
    End Sub

    Private Sub Txt_MontantPaye_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Txt_MontantPaye.KeyPress
        ' A typed period becomes a comma, matching the French decimal separator used for the
        ' amounts.
        If e.KeyChar = "."c Then e.KeyChar = ","c
    End Sub


End Class
End Namespace
