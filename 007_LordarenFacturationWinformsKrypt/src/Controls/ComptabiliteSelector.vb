Imports System.ComponentModel
Imports GallaTor.Winforms.Krypton.Controls

Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports Lordaren.Krypton.Objets
Imports Lordaren.Progs.Objets.Security
Imports Lordaren.InterServices.Objets

Namespace Controls

  ''' <summary>
  ''' Controle standardisé pour la sélection d'une comptabilite 
  ''' Pour que les Méthodes de chargement propre à aux différentes applications soit standard , 
  ''' il faudrait créer une Enumeration standard par domaine dans lordaren.Core ( ou autre )
  ''' et en plus coupler les options du comptabiliteSelector avec une classe de securité commune 
  ''' aux projets . 
  ''' </summary>
  <Designer(GetType(Global.Lordaren.Facturation.Winforms.Krypton.Controls.Design.ComptabiliteSelectorDesigner))> _
  Public NotInheritable Class ComptabiliteSelector
    Inherits KryptonUserControl

    Private _CurrentComptabilite As Lordaren.InterServices.Objets.Comptabilite

    Dim _ListeEnabled As Boolean
    Dim _Titre As String
    Dim _ShowLabel As Boolean

    Dim _LoadMode As ComptabiliteSelectorLoadMode
    Dim _BackStyleType As BackStyleType
    Dim _Resizing As Boolean

    <Browsable(True), Category("Données"), Description("Evènement associé au changement de comptabilite")>
    Public Event ComptabiliteChanged As EventHandler

    Private Sub OnComptabiliteChanged(e As EventArgs)

      Dim comptabilite As Lordaren.InterServices.Objets.Comptabilite = Me._CurrentComptabilite
      ' The field is updated before raising, so handlers reading Comptabilite already see the new
      ' selection.
      Me._CurrentComptabilite = Me.cmbComptabilite.GiveSelectedModel(Of InterServices.Objets.Comptabilite)()

      ' Both the combo's ValueChanged and the Comptabilite setter come here; the comparison, using
      ' the type's <> operator, stops a selection already recorded from being announced again.
      If comptabilite <> Me._CurrentComptabilite Then
        RaiseEvent ComptabiliteChanged(Me, e)
      End If

    End Sub

    Public Sub New()

      ' Cet appel est requis par le Concepteur Windows Form.
      InitializeComponent()

      _ListeEnabled = True
      ' Must stay equal to the Titre DefaultValue, or the designer writes it into every form.
      _Titre = "Comptabilité"
      _ShowLabel = True
      _LoadMode = ComptabiliteSelectorLoadMode.NonDefini
      _BackStyleType = BackStyleType.ClasseBase

      ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
      Me.Enabled = True
      Me.Height = cmbComptabilite.Height
      ' _LoadMode is still NonDefini here, so the list stays empty until LoadMode is assigned.
      LoadComptabilites()

    End Sub

#Region "Methodes propdetains "

    ''' <summary>
    ''' Shadows, not Overrides: a call made through a Control reference reaches the base Focus, not
    ''' the combo.
    ''' </summary>
    Public Shadows Sub Focus()
      Me.cmbComptabilite.Focus()
    End Sub

    Protected Overrides Sub OnResize(e As EventArgs)

      'Gestion du hauteur du Controle
      If Not _Resizing Then
        If Me.Height <> cmbComptabilite.Height Then
          ' Setting Height re-enters OnResize; the flag makes that inner call do nothing, so the
          ' base handler runs once, for the outer call.
          _Resizing = True
          Me.Height = cmbComptabilite.Height
          _Resizing = False
        End If
        MyBase.OnResize(e)
      End If

    End Sub

#End Region

    <Browsable(True), Category("Apparence"), DefaultValue(True), Bindable(True)>
    Public Property ListeEnabled() As Boolean
      Get
        Return _ListeEnabled
      End Get
      Set(value As Boolean)
        _ListeEnabled = value
        MajControl()
      End Set
    End Property

    <Browsable(True), Category("Apparence"), DefaultValue("Comptabilité"), Bindable(True)>
    Public Property Titre() As String
      Get
        Return _Titre
      End Get
      Set(value As String)
        _Titre = value
        MajControl()
      End Set
    End Property

    <Browsable(True), Category("Apparence"), DefaultValue(True), Bindable(True)>
    Public Property ShowLabel() As Boolean
      Get
        Return _ShowLabel
      End Get
      Set(value As Boolean)
        _ShowLabel = value
        MajControl()
      End Set
    End Property

    <Browsable(True), Category("Apparence"), DefaultValue(BackStyleType.ClasseBase), Bindable(True)>
    Public Property BackStyleType() As BackStyleType
      Get
        Return _BackStyleType
      End Get
      Set(value As BackStyleType)
        _BackStyleType = value
        MajControl()
      End Set
    End Property

    <Browsable(True), Category("Apparence"), DefaultValue(ComptabiliteSelectorLoadMode.NonDefini), Bindable(False)>
    Public Property LoadMode() As ComptabiliteSelectorLoadMode
      Get
        Return _LoadMode
      End Get
      Set(value As ComptabiliteSelectorLoadMode)
        _LoadMode = value
        ' Every assignment rebuilds the list, even when the mode is unchanged.
        LoadComptabilites()
      End Set
    End Property

    <Browsable(False), Category("Données"), Bindable(True)>
    Public Property Comptabilite() As InterServices.Objets.Comptabilite
      Get
        Return _CurrentComptabilite
      End Get
      Set(value As InterServices.Objets.Comptabilite)

        ' Nothing is ignored, so the selection cannot be cleared here; the current value is then
        ' taken from the combo, not from value.
        If value IsNot Nothing Then
          Me.cmbComptabilite.SelectedValue = value.IdComptabilite
          OnComptabiliteChanged(EventArgs.Empty)
        End If
      End Set
    End Property

#Region "   Méthodes "

    ''' <summary>
    ''' Permet d'écrire la valeur par défaut du combo.
    ''' </summary>
    Public Sub SelectFirstItem()
      'Sélection du premier élément
      Me.cmbComptabilite.SelectFirstItem()

      'MAJ des database bindings
      Dim b As Binding
      ' Pushes the new selection into bound sources now instead of waiting for validation.
      For Each b In Me.DataBindings
        b.WriteValue()
      Next
      Me.Validate()

    End Sub

    Private Sub LoadComptabilites()

      ' In the designer no data is loaded; only MajControl applies the appearance properties.
      If Not Me.DesignMode Then
        ' Read on every load whatever the mode, but only the Qualiac modes use d.Value, which
        ' throws if the parameter has no value.
        Dim d As DateTime? = RefParamDivers.GetDateParam("DT_QUALIAC_DEMARRAGE")
        Dim comptabilites As ComptabiliteCollection = Nothing

        Select Case _LoadMode
          ' Returning here also skips MajControl at the end, so in this mode (the constructor's)
          ' the combo keeps its designer title and settings until a property is set.
          Case ComptabiliteSelectorLoadMode.NonDefini
            'Ne rien faire : cette ligne à été ajoutée afin d'avoir un compilo qui ne vérifie pas toutes les valeurs de l'énum !
            Return

          Case ComptabiliteSelectorLoadMode.TouteComptabilite
            '1. Utilisation de toute la comptabilité sans filtre 
            'SELECT * FROM COMPTABILITE
            comptabilites = ComptabiliteCollection.GetComptabiliteCollection

          Case ComptabiliteSelectorLoadMode.UtiliserContexteSecurite
            '2. Utilisation de toutes les comptabilités du contexte de sécurité
            comptabilites = ComptabiliteCollection.NewInstance()
            ' Throws if CurrentUser is not a LordarenUser; the default preselection below uses
            ' TryCast instead.
            For Each o As Organisme In CType(CurrentUser, LordarenUser).AllowedOrganismes
              ' Several organismes can share a comptabilite; Contains keeps each one listed once.
              If Not comptabilites.Contains(o.Comptabilite) Then
                comptabilites.Add(o.Comptabilite)
              End If
            Next

          Case ComptabiliteSelectorLoadMode.TouteComptabiliteAvecMuse
            '3 'utilisation de toutes les comptabilités muse
            'SELECT * FROM COMPTABILITE where FL_EST_COMPTABLITE_MUSE =TRUE

            comptabilites = ComptabiliteCollection.NewInstance()
            For Each c As InterServices.Objets.Comptabilite In ComptabiliteCollection.GetComptabiliteCollection
              ' Muse options are read at each entity's own DateDebutValidite; the Qualiac modes
              ' read every entity at the single date d.
              If c.GetOptions(c.DateDebutValidite).EstComptabiliteMuse Then comptabilites.Add(c)
            Next

          Case ComptabiliteSelectorLoadMode.UtiliserContexteSecuriteAvecMuse
            '4 'utilisation de toutes les comptabilités muse du contexe de sécurité
            'SELECT * FROM COMPTABILITE INNER JOIN ORGANISME ON ORGANISME.CD_COMPTABILTE=COMPTABLITE.CD_COMPTABLITE
            'AND organisme où FL_EST_COMPTABLITE_MUSE =TRUE

            comptabilites = ComptabiliteCollection.NewInstance()
            For Each o As Organisme In CType(CurrentUser, LordarenUser).AllowedOrganismes
              Dim _Comptabilite As InterServices.Objets.Comptabilite = o.Comptabilite
              If Not comptabilites.Contains(_Comptabilite) Then
                If _Comptabilite.GetOptions(_Comptabilite.DateDebutValidite).EstComptabiliteMuse Then comptabilites.Add(_Comptabilite)
              End If
            Next

          Case ComptabiliteSelectorLoadMode.TouteComptabiliteQuareliaAvecMuse
            '3 'utilisation de toutes les comptabilités muse
            'SELECT * FROM COMPTABILITE where FL_EST_COMPTABLITE_MUSE =TRUE

            comptabilites = ComptabiliteCollection.NewInstance()
            For Each c As InterServices.Objets.Comptabilite In ComptabiliteCollection.GetComptabiliteCollection()
              If (c.GetOptions(c.DateDebutValidite).EstComptabiliteMuse And c.EstComptabiliteCAQuarelia) Then comptabilites.Add(c)
            Next

          Case ComptabiliteSelectorLoadMode.UtiliserContexteSecuriteQuareliaAvecMuse
            '4 'utilisation de toutes les comptabilités muse du contexe de sécurité
            'SELECT * FROM COMPTABILITE INNER JOIN ORGANISME ON ORGANISME.CD_COMPTABILTE=COMPTABLITE.CD_COMPTABLITE
            'AND organisme où FL_EST_COMPTABLITE_MUSE =TRUE

            comptabilites = ComptabiliteCollection.NewInstance()
            For Each o As Organisme In CType(CurrentUser, LordarenUser).AllowedOrganismes
              Dim _Comptabilite As InterServices.Objets.Comptabilite = o.Comptabilite
              If Not comptabilites.Contains(_Comptabilite) AndAlso (_Comptabilite.GetOptions(_Comptabilite.DateDebutValidite).EstComptabiliteMuse And _Comptabilite.EstComptabiliteCAQuarelia) Then comptabilites.Add(_Comptabilite)
            Next

          Case ComptabiliteSelectorLoadMode.TouteComptabiliteAvecQualiac

            '3 'utilisation de toutes les comptabilités qualiac
            'SELECT * FROM COMPTABILITE where FL_EST_COMPTABLITE_QUALIAC =TRUE

            comptabilites = ComptabiliteCollection.NewInstance()
            For Each c As InterServices.Objets.Comptabilite In ComptabiliteCollection.GetComptabiliteCollection
              If c.GetOptions(d.Value).EstComptabiliteQualiac Then comptabilites.Add(c)
            Next
          Case ComptabiliteSelectorLoadMode.UtiliserContexteSecuriteAvecQualiac

            '4 'utilisation de toutes les comptabilités qualiac du contexte de sécurité
            'SELECT * FROM COMPTABILITE INNER JOIN ORGANISME ON ORGANISME.CD_COMPTABILTE=COMPTABLITE.CD_COMPTABLITE
            'AND organisme où FL_EST_COMPTABLITE_QUALIAC =TRUE

            comptabilites = ComptabiliteCollection.NewInstance()
            For Each o As Organisme In CType(CurrentUser, LordarenUser).AllowedOrganismes
              Dim _Comptabilite As InterServices.Objets.Comptabilite = o.Comptabilite
              If Not comptabilites.Contains(_Comptabilite) AndAlso _Comptabilite.GetOptions(d.Value).EstComptabiliteQualiac Then comptabilites.Add(_Comptabilite)
            Next
          ' Any other mode returns without touching the combo or calling MajControl.
          Case Else
            Return
        End Select
        Dim coll As New StringComboItemCollection
        For Each c As InterServices.Objets.Comptabilite In comptabilites
          ' Items are keyed by IdComptabilite, the same key the Comptabilite setter uses to select
          ' one.
          coll.Add(c.IdComptabilite, c.Libelle, c)
        Next

        Dim defaultComptabiliteId As String = String.Empty
        ' No preselection when the list is empty or the user's organisme's comptabilite was
        ' filtered out; e.g. in a Muse-only mode, a user whose organisme uses a non-Muse entity
        ' gets no default.
        If coll.Count > 0 Then

          Dim usr As LordarenUser = TryCast(CurrentUser, LordarenUser)

          If usr IsNot Nothing Then
            If usr.Organisme IsNot Nothing AndAlso usr.Organisme.Comptabilite IsNot Nothing Then
              If comptabilites.Contains(usr.Organisme.Comptabilite) Then
                'Préselection de la comptabilité correspondant à l'organisme du user connecté
                defaultComptabiliteId = usr.Organisme.CodeComptabilite
              End If
            End If
          End If
        End If
        cmbComptabilite.Initialize(coll, defaultComptabiliteId)
      End If

#Region "MAJ du control"
      'MAJ du control
      MajControl()

#End Region
    End Sub

    Private Sub MajControl()

      Me.cmbComptabilite.ListeEnabled = _ListeEnabled
      Me.cmbComptabilite.Titre = _Titre
      Me.cmbComptabilite.ShowLabel = _ShowLabel
      Me.cmbComptabilite.BackStyleType = _BackStyleType
      MyBase.BackStyleType = _BackStyleType

    End Sub

    Private Sub cmbComptabilite_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbComptabilite.ValueChanged
      OnComptabiliteChanged(EventArgs.Empty)
    End Sub

#End Region

  End Class

End Namespace
