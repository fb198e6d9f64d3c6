Imports System.ComponentModel
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports Lordaren.Winforms.Krypton.Controls

Namespace Controls
''' <summary>
''' Search panel that finds a tiers either by its number or through one invoice (number, year,
''' organisation), then exposes that tiers and its invoice list through Tiers and Factures.
''' </summary>
Public NotInheritable Class CtlFindFactTiers
    Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl


#Region "Events"
    ''' <summary>
    ''' Déclenchée lorsque l'on lance une recherche.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event NouvelleRecherche As EventHandler

    ''' <summary>
    ''' Déclenchée lorsque la recherche est positive.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RechercheTrouve As EventHandler

    ''' <summary>
    ''' Déclenchée lorsque la recherche est négative.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event RechercheNonTrouve As EventHandler

    ''' <summary>
    ''' Déclenchée lorsque le chargement du tiers commence. C'est un événement de préchargement.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TiersLoading As EventHandler(Of TiersEventArgs)

    ''' <summary>
    ''' Déclenchée lorsque le tiers est chargé. C'est un événement de postchargement.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TiersLoaded As EventHandler

    ''' <summary>
    ''' Déclenchée lorsque le tiers chargé est remis à 0.
    ''' </summary>
    ''' <remarks></remarks>
    Public Event TiersErased As EventHandler
#End Region


#Region "Events Declarations"
    ''' <summary>
    ''' Déclenchement de l'événement NouvelleRecherche.
    ''' </summary>
    ''' <param name="e">Arguments de l'événement NouvelleRecherche.</param>
    ''' <remarks></remarks>
    Private Sub OnNouvelleRecherche(ByVal e As EventArgs)
        RaiseEvent NouvelleRecherche(Me, e)
    End Sub

    ''' <summary>
    ''' Déclenchement de l'événement RechercheTrouve.
    ''' </summary>
    ''' <param name="e">Arguments de l'événement RechercheTrouve.</param>
    ''' <remarks></remarks>
    Private Sub OnRechercheTrouve(ByVal e As EventArgs)
        RaiseEvent RechercheTrouve(Me, e)
    End Sub

    ''' <summary>
    ''' Déclenchement de l'événement RechercheNonTrouve.
    ''' </summary>
    ''' <param name="e">Arguments de l'événement RechercheNonTrouve.</param>
    ''' <remarks></remarks>
    Private Sub OnRechercheNonTrouve(ByVal e As EventArgs)
        RaiseEvent RechercheNonTrouve(Me, e)
    End Sub

    ''' <summary>
    ''' Déclenchement de l'événement TiersLoading.
    ''' </summary>
    ''' <param name="e">Arguments de l'événement TiersLoading.</param>
    ''' <remarks></remarks>
    Private Sub OnTiersLoading(ByVal e As TiersEventArgs)
        RaiseEvent TiersLoading(Me, e)
    End Sub

    ''' <summary>
    ''' Déclenchement de l'événement TiersLoaded.
    ''' </summary>
    ''' <param name="e">Arguments de l'événement TiersLoaded.</param>
    ''' <remarks></remarks>
    Private Sub OnTiersLoaded(ByVal e As EventArgs)
        RaiseEvent TiersLoaded(Me, e)
    End Sub

    ''' <summary>
    ''' Déclenchement de l'événement TiersErased.
    ''' </summary>
    ''' <param name="e">Arguments de l'événement TiersErased.</param>
    ''' <remarks></remarks>
    Private Sub OnTiersErased(ByVal e As EventArgs)
        RaiseEvent TiersErased(Me, e)
    End Sub
#End Region


#Region "Declarations"
    ''' <summary>
    ''' Tiers chargé.
    ''' </summary>
    ''' <remarks></remarks>
    Private _Tiers As Tiers

    ''' <summary>
    ''' Collection des résultats.
    ''' </summary>
    ''' <remarks></remarks>
    Private _ColFact As VisuFactureCollection
#End Region

    Private Sub UserControl_Load(sender As Object, e As EventArgs) Handles Me.Load
        ctlTiers.Reset()
        rdoTiers.Checked = True
        ctlAnnee.FillAnnees(2000)
    End Sub

    ''' <summary>
    ''' Indique que l'on doit charger le tiers dès sa saisie complete.
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(True)>
    <Category("Comportement du contrôle")>
    <DefaultValue(True)>
    <Bindable(True)>
    Public Property AutoLoadTiers As Boolean
        Get
            Return ctlTiers.AutoLoadTiers
        End Get
        Set(ByVal value As Boolean)
            ctlTiers.AutoLoadTiers = value
        End Set
    End Property

    ''' <summary>
    ''' Récupère le Type du Tiers sélectionné.
    ''' </summary>
    ''' <value>Type du tiers.</value>
    ''' <remarks></remarks>
    <Browsable(True)>
    <Category("Comportement du contrôle")>
    <Bindable(True)>
    Public ReadOnly Property TypeSelectedTiers As TypeTiersEnum
        Get
            Return ctlTiers.TypeSelectedTiers
        End Get
    End Property

    ''' <summary>
    ''' Spécifie le filtre de recherche par type des tiers autorisés dans la recherche SQL. Tout filtre par défaut.
    ''' </summary>
    ''' <remarks></remarks>
    <Browsable(True)>
    <Category("Comportement du contrôle")>
    <DefaultValue(99)>
    <Bindable(True)>
    Public Property AllowedTiers As TiersFilterMode
        Get
            Return ctlTiers.AllowedTiers
        End Get
        Set(ByVal value As TiersFilterMode)
            ctlTiers.AllowedTiers = value
        End Set
    End Property

    ''' <summary>
    ''' Indique si le numéro de tiers est actif. True par défaut.
    ''' </summary>
    ''' <value>True si le numéro de tiers est actif.</value>
    ''' <remarks></remarks>
    <Browsable(True)>
    <Category("Comportement du contrôle")>
    <DefaultValue(True)>
    <Bindable(True)>
    Public Property NumTiersEnabled As Boolean
        Get
            Return ctlTiers.NumTiersEnabled
        End Get
        Set(ByVal value As Boolean)
            ctlTiers.NumTiersEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Récupère ou définit la longueur maximale pour la saisie du numéro de Tiers.
    ''' </summary>
    ''' <value>Longueur maximale souhaitée.</value>
    ''' <remarks></remarks>
    <Browsable(True)>
    <Category("Comportement du contrôle")>
    <DefaultValue(12)>
    <Bindable(True)>
    Public Property MaxLength As Integer
        Get
            Return ctlTiers.MaxLength()
        End Get
        Set(ByVal value As Integer)
            ctlTiers.MaxLength = value
        End Set
    End Property

    ''' <summary>
    ''' Récupère la longueur maximale actuellement permise pour la saisie du numéro de Tiers.
    ''' </summary>
    ''' <value>Longueur maximale actuelle.</value>
    ''' <remarks></remarks>
    <Browsable(True)>
    <Category("Comportement du contrôle")>
    <Bindable(True)>
    Public ReadOnly Property CurrentMaxLength As Integer
        Get
            Return ctlTiers.MaxLength
        End Get
    End Property


#Region "Properties"
    ''' <summary>
    ''' Tiers résultant de la recherche.
    ''' </summary>
    ''' <value>Tiers recherché.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property Tiers() As Tiers
        Get
            Return _Tiers
        End Get
    End Property

    ''' <summary>
    ''' Liste des factures résultant de la recherche.
    ''' </summary>
    ''' <value>Liste des factures.</value>
    ''' <remarks></remarks>
    Public ReadOnly Property Factures() As VisuFactureCollection
        Get
            ' Created on first access so the host never receives Nothing before a search has run.
            If _ColFact Is Nothing Then _ColFact = VisuFactureCollection.NewInstance
            Return _ColFact
        End Get
    End Property
#End Region

    Private Sub Btn_Rechercher_Click(sender As Object, e As EventArgs) Handles Btn_Rechercher.Click
        Call Me.LancerRecherche()
    End Sub

    Private Sub ctlTiers_Changed(sender As Object, e As EventArgs) Handles ctlTiers.Changed
        Call Me.ChampsSaisieChanged()
    End Sub

    ''' <summary>
    ''' Keeps _Tiers in step with the selector whenever its tiers is cleared.
    ''' </summary>
    Private Sub CctlTiers_TiersErased(sender As Object, e As EventArgs) Handles ctlTiers.TiersErased
        _Tiers = Nothing
        Call Me.OnTiersErased(e)
    End Sub

    ''' <summary>
    ''' This is where a successful LoadTiers call fills _Tiers for RechercherTiers.
    ''' </summary>
    Private Sub ctlTiers_TiersLoaded(sender As Object, e As EventArgs) Handles ctlTiers.TiersLoaded
        _Tiers = ctlTiers.Tiers
        Call Me.OnTiersLoaded(e)
    End Sub

    Private Sub ctlTiers_TiersLoading(sender As Object, e As TiersEventArgs) Handles ctlTiers.TiersLoading
        Call Me.OnTiersLoading(e)
    End Sub

    ''' <summary>
    ''' Bound to both radio buttons, so it also runs for the one being unchecked; every step reads
    ''' the current Checked values rather than the sender.
    ''' </summary>
    Private Sub rad_CheckedChanged(sender As Object, e As EventArgs) Handles rdoNumFact.CheckedChanged, rdoTiers.CheckedChanged
        ctlTiers.Enabled = rdoTiers.Checked
        txtNumFact.Enabled = rdoNumFact.Checked
        ctlAnnee.ListeEnabled = rdoNumFact.Checked
        ctlOrganisme.Enabled = rdoNumFact.Checked
        If rdoTiers.Checked Then
            ctlTiers.Focus()
            ' Clearing the invoice number in tiers mode keeps a stale number from being reused
            ' when switching back.
            txtNumFact.Text = String.Empty
        End If
        If rdoNumFact.Checked Then
            ' Switching to invoice-number mode discards any tiers number already entered in the
            ' selector.
            ctlTiers.Reset()
            txtNumFact.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Sélection complete du texte à l'arrivée du focus.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_NumFact_Enter(sender As Object, e As EventArgs) Handles txtNumFact.Enter
        txtNumFact.SelectAll()
    End Sub

    ''' <summary>
    ''' Elimine la saisie de caractère non numériques.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txt_NumFact_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtNumFact.KeyPress
        ' Digits and control keys such as Backspace fall outside these categories and still get
        ' through; the minus sign counts as punctuation and is rejected.
        If Char.IsLetter(e.KeyChar) _
            Or Char.IsPunctuation(e.KeyChar) _
            Or Char.IsSymbol(e.KeyChar) _
            Or Char.IsWhiteSpace(e.KeyChar) Then e.Handled = True
    End Sub

    Private Sub txt_NumFact_TextChanged(sender As Object, e As EventArgs) Handles txtNumFact.TextChanged
        Call Me.ChampsSaisieChanged()
    End Sub

    ''' <summary>
    ''' Test de vérification du champ dans lequel est saisi le numéro du tiers ou le numéro de facture.
    ''' </summary>
    ''' <remarks>Permet de déclencher ou non le bouton rechercher.</remarks>
    Private Sub ChampsSaisieChanged()
        Dim blnSaisieIsOK As Boolean = False
        If rdoTiers.Checked Then
            blnSaisieIsOK = ctlTiers.NumeroTiersComplete
        End If
        If rdoNumFact.Checked Then
            Dim numFact As Integer
            ' Empty or non-numeric text makes TryParse return False, which keeps the search button
            ' disabled.
            blnSaisieIsOK = Integer.TryParse(txtNumFact.Text, numFact)
        End If
        ' The button starts disabled and is enabled only for a complete tiers number or a numeric
        ' invoice number.
        Btn_Rechercher.Enabled = blnSaisieIsOK
    End Sub

#Region "Recherche Facture / Tiers"
    ''' <summary>
    ''' Démarre la recherche en se basant sur la sélection de l'utilisateur.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LancerRecherche()
        ' Only one radio button can be checked, so at most one search runs.
        If rdoTiers.Checked Then
            Call Me.RechercherTiers()
        End If

        If rdoNumFact.Checked Then
            Call Me.RechercherFacture()
        End If
    End Sub


    ''' <summary>
    ''' Lance la recherche des factures en se basant sur un Tiers.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RechercherTiers()
        Dim msg As String
        Dim ColFact As VisuFactureCollection

        Me.ParentCursorSetHourglass()

        ' Raised before any loading so the host can clear its display before RechercheTrouve or
        ' RechercheNonTrouve arrives.
        Call Me.OnNouvelleRecherche(EventArgs.Empty)

        ' The message is built before the selector is loaded or reset, so it still shows the
        ' number as the user typed it.
        msg = "Le tiers <{0}> n'existe pas.".ToFormatInvariant(ctlTiers.FormattedNumeroTiersSaisi)
        ' _Tiers is not set here but by the TiersLoaded and TiersErased handlers of the selector,
        ' so the check below depends on those handlers having run during this call.
        Me.ctlTiers.LoadTiers()

        If _Tiers Is Nothing Then
            Call UserMessage.MessageCritical("Tiers inconnu", msg)
            ctlTiers.Reset()
            ' An empty collection replaces the previous results, so the host never reads invoices
            ' from an earlier search after a failed one.
            _ColFact = VisuFactureCollection.NewInstance
            Call Me.OnRechercheNonTrouve(EventArgs.Empty)
        Else
            ColFact = VisuFactureCollection.Load(_Tiers)
            _ColFact = ColFact
            Call Me.OnRechercheTrouve(EventArgs.Empty)
        End If

        Me.ParentCursorSetDefaut()
        ctlTiers.Focus()
    End Sub


    ''' <summary>
    ''' Lance la recherche d'une facture en se basant sur un numéro de facture.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RechercherFacture()
        Dim Facture As VisuFacture

        Me.ParentCursorSetHourglass()

        Call Me.OnNouvelleRecherche(EventArgs.Empty)

        Facture = Nothing
        ' The year, the organisation and the number are all required; if any is missing, Facture
        ' stays Nothing and the not-found branch runs.
        If ctlAnnee.Annee IsNot Nothing And ctlOrganisme.Organisme IsNot Nothing _
                                   And Not String.IsNullOrEmpty(txtNumFact.Text.Trim) Then
            ' txtNumFact accepts at most four characters and the key filter blocks the minus sign,
            ' so typed input is at most 9999 and fits a Short.
            Facture = VisuFacture.Load(CShort(txtNumFact.Text), _
                                       ctlAnnee.Annee.Notation2Chiffres, _
                                       ctlOrganisme.Organisme)
        End If

        'Affichage du message "Facture Non trouvée"
        If Facture Is Nothing Then
            Call UserMessage.MessageCritical("Facture non trouvée", _
                               "La facture n°{0} de l'organisme <{1}> pour l'année {2} n'existe pas.", txtNumFact.Text, ctlOrganisme.Organisme, If(ctlAnnee.Annee IsNot Nothing, CObj(ctlAnnee.Annee.Notation4Chiffres), String.Empty))
            ' Clearing the text raises TextChanged, which disables the search button until a new
            ' number is typed.
            txtNumFact.Text = String.Empty
            _Tiers = Nothing
            _ColFact = VisuFactureCollection.NewInstance
            Call Me.OnRechercheNonTrouve(EventArgs.Empty)
        Else
            ' The tiers comes from the invoice that was found, and the list loaded below holds all
            ' invoices of that tiers, not only the one searched for.
            _Tiers = Facture.Tiers
            _ColFact = VisuFactureCollection.Load(_Tiers)
            Call Me.OnRechercheTrouve(EventArgs.Empty)
        End If

        Me.ParentCursorSetDefaut()
        txtNumFact.Focus()
    End Sub
#End Region

End Class
End Namespace
