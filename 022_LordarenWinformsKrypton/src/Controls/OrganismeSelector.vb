' Wraps a combo box (cmbOrganisme) that lists Organisme objects and exposes the chosen one as a
' bindable property with a change event. Setting LoadMode, DisplayMode or Comptabilite rebuilds
' the list through LoadOrganismes. LoadOrganismes picks a default entry, then MajControl copies
' the appearance fields onto the combo. Selections made in the combo or through the Organisme
' property pass through OnOrganismeChanged, which caches the selected model and raises
' OrganismeChanged only when the cached reference changes. The control's height is held equal to
' the combo's height.
Imports System.ComponentModel
Imports Lordaren.Winforms.Krypton.Controls.Design
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms
Imports GallaTor.UI.Specialized
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security

Namespace Controls
<DefaultEvent("OrganismeChanged"), Designer(GetType(OrganismeSelectorDesigner))>
Public NotInheritable Class OrganismeSelector

#Region "Evenements"


    <Description("Evènement associé au changement d'organisme")>
    <Browsable(True)>
    <Category("Données")>
    Public Event OrganismeChanged As EventHandler

    ''' <summary>
    ''' Re-reads the selected model from the combo into the cache and compares by reference, so
    ''' reselecting the same instance raises nothing.
    ''' </summary>
    Private Sub OnOrganismeChanged(ByVal e As EventArgs)

        Dim _OldValue As Organisme = _CurrentOrganisme
        _CurrentOrganisme = Me.cmbOrganisme.GiveSelectedModel(Of Organisme)()
        If _OldValue IsNot _CurrentOrganisme Then RaiseEvent OrganismeChanged(Me, e)
    End Sub


#End Region

#Region "Propriétés"
    ''' <summary>
    ''' Cache of the selection, written only here and in OnOrganismeChanged; LoadOrganismes reads it
    ''' to restore the previous choice after a reload.
    ''' </summary>
    Private _CurrentOrganisme As Organisme
    Private _InitComptabilite As Comptabilite
    Private _ListeEnabled As Boolean
    Private _Titre As String
    Private _ShowLabel As Boolean
    Private _BackStyleType As BackStyleType
    Private _DisplayMode As CtlOrganismeDisplayMode

    Private _LoadMode As CtlOrganismeLoadMode

    Public Sub New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _ListeEnabled = True
        _Titre = "Organisme"
        _ShowLabel = True
        _BackStyleType = BackStyleType.Panel
        _DisplayMode = CtlOrganismeDisplayMode.LibelleCourt
        ' NonDefini matches no case in LoadOrganismes, so the constructor's load only clears the
        ' combo. The list stays empty until LoadMode is set to another value.
        _LoadMode = CtlOrganismeLoadMode.NonDefini

        Me.Enabled = True

        ' Setting the height here keeps the control as tall as the combo from the start; OnResize
        ' keeps it that way afterwards.
        Me.Height = Me.cmbOrganisme.Height

        Me._CurrentOrganisme = Nothing


        LoadOrganismes()
        MajControl()

    End Sub


    Public Overloads Sub Focus()
        Me.cmbOrganisme.Focus()
    End Sub

    Dim _Resizing As Boolean
    ''' <summary>
    ''' Assigning Height inside the handler fires OnResize again, and _Resizing makes that nested
    ''' call do nothing. For example, setting Height to 100 with a 25-pixel combo snaps it back to
    ''' 25, and the base handler runs once, for the outer call.
    ''' </summary>
    Protected Overrides Sub OnResize(e As EventArgs)
        If Not _Resizing Then
            If Me.Height <> Me.cmbOrganisme.Height Then
                _Resizing = True
                Me.Height = Me.cmbOrganisme.Height
                _Resizing = False
            End If

            MyBase.OnResize(e)
        End If
    End Sub

    <Browsable(True)>
    <Category("Apparence")>
    <DefaultValue(True)>
    <Bindable(True)>
    Public Property ListeEnabled() As Boolean
        Get
            Return Me._ListeEnabled
        End Get
        Set(ByVal Value As Boolean)
            Me._ListeEnabled = Value
            Me.MajControl()
        End Set
    End Property

    <Browsable(True)>
    <Category("Apparence")>
    <DefaultValue("Organisme")>
    <Bindable(True)>
    Public Property Titre() As String
        Get
            Return Me._Titre
        End Get
        Set(ByVal Value As String)
            Me._Titre = Value
            Me.MajControl()
        End Set
    End Property

    <Browsable(True)>
    <Category("Apparence")>
    <DefaultValue(True)>
    <Bindable(True)>
    Public Property ShowLabel() As Boolean
        Get
            Return Me._ShowLabel
        End Get
        Set(ByVal Value As Boolean)
            Me._ShowLabel = Value
            Me.MajControl()
        End Set
    End Property

    <Browsable(True)>
    <Category("Apparence")>
    <DefaultValue(BackStyleType.Panel)>
    <Bindable(True)>
    Public Overloads Property BackStyleType() As BackStyleType
        Get
            Return Me._BackStyleType
        End Get
        Set(ByVal Value As BackStyleType)
            Me._BackStyleType = Value
            Me.MajControl()
        End Set
    End Property
#End Region


    <Browsable(True)>
    <Category("Apparence")>
    <DefaultValue(CtlOrganismeDisplayMode.LibelleCourt)>
    <Bindable(False)> _
    Public Property DisplayMode() As CtlOrganismeDisplayMode
        Get
            Return Me._DisplayMode
        End Get
        Set(ByVal value As CtlOrganismeDisplayMode)
            ' Reloads only on a real change, so assigning the current value does not clear and
            ' rebuild the list.
            If Not Object.Equals(Me._DisplayMode, value) Then
                Me._DisplayMode = value
                Me.LoadOrganismes()
            End If
        End Set
    End Property

    <Browsable(True)>
    <Category("Apparence")>
    <DefaultValue(CtlOrganismeLoadMode.NonDefini)>
    <Bindable(False)> _
    Public Property LoadMode() As CtlOrganismeLoadMode
        Get
            Return Me._LoadMode
        End Get
        Set(ByVal value As CtlOrganismeLoadMode)
            If Not Object.Equals(Me._LoadMode, value) Then
                Me._LoadMode = value
                Me.LoadOrganismes()
            End If
        End Set
    End Property

    <Browsable(False)>
    <Category("Données")>
    <Bindable(True)>
    Public Property Organisme() As InterServices.Objets.Organisme
        Get
            Return Me._CurrentOrganisme
        End Get
        Set(ByVal Value As Organisme)
            ' Nothing is ignored, so this property cannot clear the selection. The cache is then
            ' taken from the combo, not from Value. If the combo's ValueChanged also fires, the
            ' second pass finds the same reference and raises no second event.
            If Value IsNot Nothing Then
                Me.cmbOrganisme.SelectedValue = Value.IdOrganisme
                Me.OnOrganismeChanged(EventArgs.Empty)
            End If

        End Set
    End Property

    <Browsable(False)>
    <Category("Données")>
    <Bindable(True)>
    Public Property Comptabilite() As Comptabilite
        Get
            Return Me._InitComptabilite
        End Get
        Set(ByVal value As Comptabilite)

            ' The list is rebuilt in every LoadMode, but only SelonComptabilite uses this value.
            If Not Object.Equals(Me._InitComptabilite, value) Then
                Me._InitComptabilite = value
                Me.LoadOrganismes()
            End If
        End Set
    End Property

    Public Sub SelectFirstItem()
        Me.cmbOrganisme.SelectFirstItem()

        ' Pushes the new selection into each bound data source immediately, without waiting for
        ' focus to leave the control.
        For Each item As Windows.Forms.Binding In Me.DataBindings
            item.WriteValue()
        Next
        'Normalement, la commande avant suffit, mais 
        ' On va forcer le validate pour s'assurer que .net détecte bien que
        ' le control est validé.
        Me.Validate()
    End Sub

    Private Sub LoadOrganismes()
        If Me.DesignMode Then Exit Sub
        ' The selection is saved before Clear so it can be restored if it is still in the new
        ' list.
        Dim _selectedOrganisme As Organisme = Me._CurrentOrganisme
        Me.cmbOrganisme.Clear()

        Dim _Organismes As OrganismeCollection
        Select Case Me._LoadMode
            Case CtlOrganismeLoadMode.ToutOrganisme
                _Organismes = OrganismeCollection.GetOrganismeCollection

            Case CtlOrganismeLoadMode.ToutOrganismeSaufExterne
                _Organismes = OrganismeCollection.GetOrganismeCollection(False)

            Case CtlOrganismeLoadMode.UtiliserContexteSecurite
                _Organismes = CType(CurrentUser, LordarenUser).AllowedOrganismes

            Case CtlOrganismeLoadMode.SelonComptabilite
                ' Without a Comptabilite the method exits after the clear, leaving the combo empty
                ' and skipping MajControl.
                If Me._InitComptabilite Is Nothing Then Exit Sub
                _Organismes = OrganismeCollection.GetOrganismeCollection(Me._InitComptabilite)

            Case Else
                Exit Sub
        End Select

        Dim _items As New StringComboItemCollection
        ' Each entry is keyed by IdOrganisme and carries the Organisme itself, which lets the
        ' Organisme setter select by id and GiveSelectedModel return the object.
        For Each item As Organisme In _Organismes
            Select Case Me._DisplayMode
                Case CtlOrganismeDisplayMode.LibelleCourt
                    _items.Add(item.IdOrganisme, item.LibelleCourt, item)
                Case CtlOrganismeDisplayMode.LibelleLong
                    _items.Add(item.IdOrganisme, item.LibelleLong, item)
                Case Else
                    ' Only the two label modes are supported; any other value stops the load with
                    ' an exception.
                    Throw New InvalidOperationException(String.Format("La valeur '{0}' n'est pas prise en charge dans le contrôle '{1}'.", Me._DisplayMode, Me.Name))
            End Select
        Next


        ' Order of precedence: the current user's own organisme if the list contains it, then the
        ' previous selection overrides it if it is still listed.
        Dim DefaultOrganisme As Organisme = Nothing
        Dim _user As LordarenUser = TryCast(CurrentUser, LordarenUser)

        If _user IsNot Nothing AndAlso _user.Organisme IsNot Nothing _
        AndAlso _Organismes.Contains(_user.Organisme) Then
            DefaultOrganisme = _user.Organisme
        End If

        If _selectedOrganisme IsNot Nothing AndAlso _Organismes.Contains(_selectedOrganisme) Then
            DefaultOrganisme = _selectedOrganisme
        End If

        ' With no default, the combo is initialized without choosing an id.
        If DefaultOrganisme Is Nothing Then
            Me.cmbOrganisme.Initialize(_items)
        Else
            Me.cmbOrganisme.Initialize(_items, DefaultOrganisme.IdOrganisme)
        End If
        MajControl()
    End Sub

    ''' <summary>
    ''' The single place where the appearance fields reach the combo and the base control. Every
    ''' appearance setter and each completed reload call it, so the combo never shows stale
    ''' settings.
    ''' </summary>
    Private Sub MajControl()
        Me.cmbOrganisme.ListeEnabled = Me._ListeEnabled
        Me.cmbOrganisme.Titre = Me._Titre
        Me.cmbOrganisme.ShowLabel = Me._ShowLabel
        Me.cmbOrganisme.BackStyleType = Me._BackStyleType
        MyBase.BackStyleType = Me._BackStyleType


    End Sub

    ''' <summary>
    ''' Routes user changes in the combo into the same path as programmatic selection.
    ''' </summary>
    Private Sub cmbOrganisme_ValueChanged(sender As Object, e As EventArgs) Handles cmbOrganisme.ValueChanged
        Me.OnOrganismeChanged(EventArgs.Empty)
    End Sub
End Class
End Namespace
