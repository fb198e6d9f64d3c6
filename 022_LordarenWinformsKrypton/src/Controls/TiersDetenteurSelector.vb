' Wraps a combo box of holders (Tiers) and keeps the chosen one in step with a base Tiers. Setting
' BaseTiers rebuilds the list in LoadDetenteurs. An old-format herd number loads every holder
' sharing that number, newest start of activity first. Any other Tiers gives a one-item list, and
' no Tiers gives an empty one. SelectedTiers, SelectedNumeroTiers and the combo's ValueChanged
' handler all go through OnDetenteurChanged, which raises DetenteurChanged. MajControl copies the
' appearance properties onto the inner combo after each change.
Imports System.ComponentModel
Imports Lordaren.InterServices.Objets
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.UI.Specialized

Namespace Controls
<System.ComponentModel.Designer(GetType(Design.TiersDetenteurSelectorDesigner))>
<DefaultEvent("DetenteurChanged")>
Public NotInheritable Class TiersDetenteurSelector

  Private _BaseTiers As Tiers
  Private _CurrentDetenteur As Tiers
  Private _ColDetenteurs As TiersCollection
  Private _ListeEnabled As Boolean = True
  Private _Titre As String = "Détenteur"
  Private _ShowLabel As Boolean = True
  Private _BackStyleType As BackStyleType = BackStyleType.ContainerControlSchema
  Private _DisplayMode As CtlDetenteurDisplayMode
  ''' <summary>
  ''' Set while OnResize is itself changing Height, so the nested resize does not loop.
  ''' </summary>
  Private _Resizing As Boolean

  <Category("Données")>
  <Description("Evènement associé au changement de Détenteur")>
  <Browsable(True)>
  Public Event DetenteurChanged As EventHandler

  ''' <summary>
  ''' The tooltip is only refreshed when there is text, so an empty selection keeps the previous
  ''' tooltip. The event fires only when the new model differs from the stored one by Tiers'
  ''' &lt;&gt; operator, so selecting the same holder again raises nothing.
  ''' </summary>
  Private Sub OnDetenteurChanged(e As EventArgs)
    If Not String.IsNullOrEmpty(cmbDetenteur.Text) Then
      toolTipCombo.SetToolTip(cmbDetenteur, cmbDetenteur.Text)
    End If

    Dim previousDetenteur = _CurrentDetenteur
    _CurrentDetenteur = cmbDetenteur.GiveSelectedModel(Of Tiers)()
    If previousDetenteur <> _CurrentDetenteur Then RaiseEvent DetenteurChanged(Me, e)

  End Sub

  Public Sub New()

    ' Cet appel est requis par le concepteur.
    InitializeComponent()

    ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    Enabled = True
    ' The control's height is locked to the combo's height; OnResize enforces the same rule
    ' afterwards.
    Height = cmbDetenteur.Height
    _CurrentDetenteur = Nothing
    LoadDetenteurs()
    MajControl()
  End Sub

  Public Shadows Sub Focus()
    cmbDetenteur.Focus()
  End Sub

  ''' <summary>
  ''' Any height other than the combo's is reverted. The nested call caused by that reset skips
  ''' MyBase.OnResize, so only the outer call forwards the resize.
  ''' </summary>
  Protected Overrides Sub OnResize(e As EventArgs)
    If Not _Resizing Then
      If Height <> cmbDetenteur.Height Then
        _Resizing = True
        Height = cmbDetenteur.Height
        _Resizing = False
      End If

      MyBase.OnResize(e)
    End If

  End Sub

#Region " Properties "

  <Browsable(True)>
  <Category("Apparence")>
  <DefaultValue(True)>
  <Bindable(True)>
  Public Property ListeEnabled As Boolean
    Get
      Return _ListeEnabled
    End Get
    Set(ByVal value As Boolean)
      _ListeEnabled = value
      MajControl()
    End Set
  End Property

  <Browsable(True)>
  <Category("Apparence")>
  <DefaultValue("Détenteur")>
  <Bindable(True)>
  Public Property Titre As String
    Get
      Return _Titre
    End Get
    Set(ByVal value As String)
      _Titre = value
      MajControl()
    End Set
  End Property

  <Browsable(True)>
  <Category("Apparence")>
  <DefaultValue(True)>
  <Bindable(True)>
  Public Property ShowLabel As Boolean
    Get
      Return _ShowLabel
    End Get
    Set(ByVal value As Boolean)
      _ShowLabel = value
      MajControl()
    End Set
  End Property

  <Browsable(True)>
  <Category("Apparence")>
  <DefaultValue(BackStyleType.ContainerControlSchema)>
  <Bindable(True)>
  Public Property BackStyleType As BackStyleType
    Get
      Return _BackStyleType
    End Get
    Set(ByVal value As BackStyleType)
      _BackStyleType = value
      MajControl()
    End Set
  End Property

  <Browsable(True)>
  <Category("Apparence")>
  <DefaultValue(CtlDetenteurDisplayMode.NumeroNom)>
  <Bindable(True)>
  Public Property DisplayMode As CtlDetenteurDisplayMode
    Get
      Return _DisplayMode
    End Get
    Set(ByVal value As CtlDetenteurDisplayMode)
      _DisplayMode = value
      MajControl()
    End Set
  End Property

  <Browsable(False)>
  <Category("Données")>
  <Bindable(True)>
  Public Property BaseTiers As Tiers
    Get
      Return _BaseTiers
    End Get
    Set(ByVal value As Tiers)
      ' Assigning the same base again does not reload, which keeps the current list and selection.
      If Not Equals(_BaseTiers, value) Then

        _BaseTiers = value

        LoadDetenteurs()
      End If

    End Set
  End Property

  <Browsable(False)>
  <Category("Données")>
  <Bindable(True)>
  Public Property SelectedTiers As Tiers
    Get
      Return _CurrentDetenteur
    End Get
    Set(ByVal value As Tiers)
      ' Nothing is ignored, so the previous selection stays.
      If value IsNot Nothing Then

        ' The list is reloaded only when the global id changes. Picking another holder under the
        ' same herd number therefore reuses the loaded list and only moves the selection.
        If _BaseTiers Is Nothing OrElse _BaseTiers.TiersGlobalId <> value.TiersGlobalId Then
          BaseTiers = value
        End If

        cmbDetenteur.SelectedValue = value.TiersUniqueId

        ' Called directly even if the combo also raises ValueChanged; the second pass then finds
        ' the same model and raises no second event.
        OnDetenteurChanged(EventArgs.Empty)

      End If
    End Set
  End Property

  <Browsable(False)>
  <Category("Données")>
  <Bindable(True)>
  Public Property SelectedNumeroTiers As IdentifiantTiers
    Get
      Return _CurrentDetenteur?.NumeroTiers
    End Get
    Set(ByVal value As IdentifiantTiers)
      If value IsNot Nothing Then
        If _BaseTiers Is Nothing OrElse _BaseTiers.TiersGlobalId <> value.GlobalId Then
          ' The base is loaded from the identifier because only an IdentifiantTiers is available
          ' here.
          BaseTiers = Tiers.LoadTiers(value)
        End If

        cmbDetenteur.SelectedValue = value.UniqueId

        OnDetenteurChanged(EventArgs.Empty)

      End If
    End Set
  End Property

#End Region

  ''' <summary>
  ''' After moving to the first item, each data binding is written back and validation runs, so
  ''' bound sources see the selection at once.
  ''' </summary>
  Public Sub SelectFirstItem()
    cmbDetenteur.SelectFirstItem()

    For Each binding As Binding In DataBindings
      binding.WriteValue()
    Next

    Validate()

  End Sub

  Private Sub LoadDetenteurs()

    ' In design mode the list is left untouched, but MajControl below still applies the
    ' appearance.
    If Not DesignMode Then

      cmbDetenteur.Clear()

      If _BaseTiers Is Nothing Then
        _ColDetenteurs = TiersCollection.NewInstance()
      ElseIf _BaseTiers.NumeroTiers.TypeTiers = TypeTiersEnum.CheptelAncienFormat Then
        Dim colDetenteur = TiersCollection.LoadNumTiers(_BaseTiers.NumeroTiers)
        ' Sorted by start of activity, newest first, so the first item is the most recent holder.
        _ColDetenteurs = TiersCollection.NewInstance(colDetenteur.OrderByDescending(Function(ti) ti.DateDebutActivite))
      Else
        Dim col = TiersCollection.NewInstance()
        col.Add(_BaseTiers)
        _ColDetenteurs = col
      End If

      Dim values = New StringComboItemCollection

      For Each d In _ColDetenteurs

        Dim strkey = d.TiersUniqueId
        ' Entries with a repeated unique id are dropped; the first occurrence wins.
        If Not values.ContainsKey(strkey) Then

          ' Labels are built here from the current DisplayMode.
          Select Case _DisplayMode

            Case CtlDetenteurDisplayMode.NonDefini, CtlDetenteurDisplayMode.Complet
              values.Add(strkey, d.LibelleTiersComplet, d)

            Case CtlDetenteurDisplayMode.NomDate
              values.Add(strkey, d.LibelleDenominationDate, d)

            Case CtlDetenteurDisplayMode.NomSeul
              values.Add(strkey, d.LibelleDenominationSeul, d)

            Case CtlDetenteurDisplayMode.NumeroDate
              values.Add(strkey, d.LibelleNumeroDetenteurDate, d)

            Case CtlDetenteurDisplayMode.NumeroNom
              values.Add(strkey, d.LibelleNumeroDetenteurNom, d)

            Case CtlDetenteurDisplayMode.NumeroNomDate
              values.Add(strkey, d.LibelleNumeroDetenteurNomDate, d)

            Case CtlDetenteurDisplayMode.NumeroSeul
              values.Add(strkey, d.LibelleNumeroDetenteurSeul, d)

            Case Else
              ' Any mode value not listed above stops the load with an exception naming the value
              ' and the control.
              Throw New InvalidOperationException(String.Format("La valeur '{0}' n'est pas prise en charge dans le contrôle '{1}'.", _DisplayMode, MyBase.Name))

          End Select

        End If

      Next

      ' Only the old-format case preselects an item, and it preselects the base itself; otherwise
      ' the combo is initialized with no default.
      Dim defaultValue = If(_BaseTiers Is Nothing OrElse _BaseTiers.NumeroTiers.TypeTiers <> TypeTiersEnum.CheptelAncienFormat, Nothing, _BaseTiers)

      If defaultValue Is Nothing Then
        cmbDetenteur.Initialize(values)
      Else
        cmbDetenteur.Initialize(values, defaultValue.TiersUniqueId)
      End If

    End If

    MajControl()

  End Sub

  ''' <summary>
  ''' The back style is applied both to the inner combo and to the control itself so the two match.
  ''' </summary>
  Private Sub MajControl()
    cmbDetenteur.ListeEnabled = _ListeEnabled
    cmbDetenteur.Titre = _Titre
    cmbDetenteur.ShowLabel = _ShowLabel
    cmbDetenteur.BackStyleType = _BackStyleType
    MyBase.BackStyleType = _BackStyleType

  End Sub

  ''' <summary>
  ''' Selects the first holder whose activity covers dt: it started on or before dt, and its end is
  ''' either unset (default Date) or after dt. With holder A ended before dt and holder B started
  ''' before dt with no end, B is chosen. If no holder qualifies, the first item is used.
  ''' </summary>
  Public Sub SelectDetenteurActif(dt As Date)

    ' Count is used as a Boolean here, so an empty collection skips the search.
    If _ColDetenteurs IsNot Nothing AndAlso _ColDetenteurs.Count Then

      Dim detenteur = _ColDetenteurs.Where(Function(d) d.DateDebutActivite <= dt And (d.DateFinActivite = Nothing Or d.DateFinActivite > dt)).FirstOrDefault

      If detenteur Is Nothing Then detenteur = _ColDetenteurs.FirstOrDefault()

      If detenteur IsNot Nothing Then
        cmbDetenteur.SelectedValue = detenteur.TiersUniqueId
      End If

    End If

  End Sub

  Private Sub cmbDetenteur_ValueChanged(sender As Object, e As EventArgs) Handles cmbDetenteur.ValueChanged
    OnDetenteurChanged(EventArgs.Empty)
  End Sub

End Class

''' <summary>
''' Carries a holder number; FormattedNumeroTiers returns an empty string when that number is
''' Nothing.
''' </summary>
Public NotInheritable Class TiersEventArgs
  Inherits EventArgs

  Public Sub New(numeroTiers As IdentifiantTiers)
    _NumeroTiers = numeroTiers
  End Sub

  Private _NumeroTiers As IdentifiantTiers
  Public ReadOnly Property NumeroTiers As IdentifiantTiers
    Get
      Return _NumeroTiers
    End Get
  End Property

  Public ReadOnly Property FormattedNumeroTiers As String
    Get
      If NumeroTiers IsNot Nothing Then
        Return NumeroTiers.ToString()
      Else
        Return String.Empty
      End If
    End Get
  End Property

End Class
End Namespace
