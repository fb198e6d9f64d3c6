' Turns a combo into a period picker whose entries come from MoisCLDictionary for the current
' TypePeriode, ordered by Ordre. Appearance settings live in fields, and MajControl pushes them to
' the combo and the base control whenever one changes or the list is reloaded. The selected value
' is cached in _CurrentPeriode, which OnPeriodeChanged refreshes from the combo's selected model
' before raising PeriodeChanged only on a real difference. OnResize keeps the control's height
' equal to the combo's.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References
Imports GallaTor.UI.Specialized
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Controls

Namespace Controls
<System.ComponentModel.Designer(GetType(Lordaren.Facturation.Winforms.Krypton.Controls.Design.PeriodeSelectorDesigner))> _
Public NotInheritable Class PeriodeSelector
    Inherits KryptonUserControl

    ''' <summary>
    ''' Defaults are assigned before LoadPeriodes, so its closing MajControl call copies them to the
    ''' combo. OnResize is then called explicitly to snap the height.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        Me.Height = Me.cmbPeriode.Height
        Me._ListeEnabled = True
        Me._ShowLabel = True
        Me._BackStyleType = BackStyleType.None
        Me._Titre = "Période"
        Me.Enabled = True
        Me.LoadPeriodes()
        Me.OnResize(EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Shadows the base Focus so that focus lands on the inner combo.
    ''' </summary>
    Public Shadows Sub Focus()
        Me.cmbPeriode.Focus()
    End Sub

#Region "Paramétrage"
    Private _TypePeriode As TypePeriodeFacturation
    Private _CurrentPeriode As String
    Private _ListeEnabled As Boolean
    Private _ShowLabel As Boolean
    Private _BackStyleType As BackStyleType
    Private _Titre As String

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Bindable(True)> _
    Public Property ListeEnabled() As Boolean
        Get
            Return Me._ListeEnabled
        End Get
        Set(ByVal value As Boolean)
            Me._ListeEnabled = value
            Me.MajControl()
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.DefaultValue(True)> _
    <System.ComponentModel.Bindable(True)> _
    Public Property ShowLabel() As Boolean
        Get
            Return Me._ShowLabel
        End Get
        Set(ByVal value As Boolean)
            Me._ShowLabel = value
            Me.MajControl()
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.DefaultValue("Période")> _
    <System.ComponentModel.Bindable(True)> _
    Public Property Titre() As String
        Get
            Return Me._Titre
        End Get
        Set(ByVal value As String)
            Me._Titre = value
            Me.MajControl()
        End Set
    End Property

    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Category("Apparence")> _
    <System.ComponentModel.DefaultValue(BackStyleType.None)> _
    <System.ComponentModel.Bindable(True)> _
    Public Shadows Property BackStyleType() As BackStyleType
        Get
            Return Me._BackStyleType
        End Get
        Set(ByVal value As BackStyleType)
            Me._BackStyleType = value
            Me.MajControl()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Category("Données")> _
    <System.ComponentModel.Bindable(True)> _
    Public Property Periode() As String
        Get
            Return Me._CurrentPeriode
        End Get
        Set(value As String)
            ' Nothing and empty both become the empty string before being assigned as
            ' SelectedValue. OnPeriodeChanged is called directly so the cached value is refreshed
            ' even if the combo raises no ValueChanged. If the combo does raise it, the second
            ' call finds no difference and raises nothing.
            If String.IsNullOrEmpty(value) Then value = String.Empty

            If value IsNot Nothing Then
                Me.cmbPeriode.SelectedValue = value
                Me.OnPeriodeChanged(EventArgs.Empty)
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <System.ComponentModel.Category("Données")> _
    <System.ComponentModel.Bindable(True)> _
    Public Property TypePeriode() As TypePeriodeFacturation
        Get
            Return Me._TypePeriode
        End Get
        Set(ByVal value As TypePeriodeFacturation)
            Me._TypePeriode = value
            ' Changing the type rebuilds the whole list from the matching dictionary.
            Me.LoadPeriodes()
        End Set
    End Property
#End Region

#Region "Events"
    <System.ComponentModel.Category("Données")> _
    <System.ComponentModel.Description("Evènement associé au changement de période")> _
    <System.ComponentModel.Browsable(True)> _
    Public Event PeriodeChanged As EventHandler

    Private Sub OnPeriodeChanged(e As EventArgs)
        ' On vérifie si la valeur de la période a réellement changé
        Dim oldValue As String = Me._CurrentPeriode
        ' TryCast gives Nothing when the selected model is not a RefFacturationDivers, and the ?.
        ' then yields a Nothing period. Because VB's <> treats Nothing as an empty string, going
        ' from Nothing to "" raises no event.
        Dim curRef As RefFacturationDivers = TryCast(Me.cmbPeriode.SelectedModel, RefFacturationDivers)
        Me._CurrentPeriode = DirectCast(curRef, BaseRefDivers)?.ValRef

        If oldValue <> Me._CurrentPeriode Then
            RaiseEvent PeriodeChanged(Me, e)
        End If
    End Sub

    Private Sub cmbPeriode_ValueChanged(sender As Object, e As EventArgs) Handles cmbPeriode.ValueChanged
        Me.OnPeriodeChanged(EventArgs.Empty)
    End Sub
#End Region

#Region "Méthodes"
    Public Sub SelectFirstItem()
        Me.cmbPeriode.SelectFirstItem()

        ' Forces each binding to write the new selection to its data source immediately, before
        ' validation runs.
        For Each bind As Binding In Me.DataBindings
            bind.WriteValue()
        Next

        Me.Validate()
    End Sub

    Private Sub LoadPeriodes()
        ' In the designer the dictionary is not queried, but MajControl still applies the
        ' appearance settings.
        If Not Me.DesignMode Then
            Dim items As New RefDiversComboItemCollection()
            Dim dico As DictionarySpecialized.MoisCLDictionary = DictionarySpecialized.MoisCLDictionary.NewInstance(Me._TypePeriode)
            For Each curRef As RefFacturationDivers In (From r In dico.Values Order By r.Ordre)
                items.Add(curRef)
            Next

            Me.cmbPeriode.Initialize(items)
        End If

        Me.MajControl()
    End Sub

    Private Sub MajControl()
        Me.cmbPeriode.ShowLabel = Me._ShowLabel
        Me.cmbPeriode.Titre = Me._Titre
        Me.cmbPeriode.ListeEnabled = Me._ListeEnabled
        Me.cmbPeriode.BackStyleType = Me._BackStyleType
        ' Goes through MyBase because the property is shadowed here. Assigning Me.BackStyleType
        ' would re-enter this method through the setter.
        MyBase.BackStyleType = Me._BackStyleType
    End Sub

    Protected Overrides Sub OnResize(e As System.EventArgs)
        ' Setting Height inside this method triggers a nested resize, and the flag makes that
        ' nested call do nothing. For example, if the height is set to 50 with a 25-pixel combo,
        ' the height snaps to 25 and the base OnResize runs once, from the outer call.
        If Not Me._Resizing Then
            If Me.Height <> Me.cmbPeriode.Height Then
                Me._Resizing = True
                Me.Height = Me.cmbPeriode.Height
                Me._Resizing = False
            End If

            MyBase.OnResize(e)
        End If
    End Sub

    Private _Resizing As Boolean
#End Region

End Class
End Namespace
