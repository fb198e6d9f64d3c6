' Wraps a combo, cmbDepartement, in a control one row high for picking a Departement value. Each
' Initialize method clears the combo and fills a DepartementComboItemCollection. It then passes
' the collection to cmbDepartement.Initialize and calls MajControl to reapply the appearance
' fields. The appearance properties store a field and also call MajControl, so they can be set in
' any order. Selection changes, whether from the combo's ValueChanged or the Departement setter,
' go through OnDepartementChanged. That method caches the selected model and raises
' DepartementChanged only when the cached value actually differs.
Imports System.ComponentModel
Imports GallaTor.Extensions
Imports CB = GallaTor
Imports U = GallaTor.Extensions

Namespace Controls

    <DefaultEvent("DepartementChanged")>
    <Designer(GetType(Design.DepartementSelectorDesigner))>
    Partial Public NotInheritable Class DepartementSelector
        Inherits CB.Winforms.Krypton.Controls.KryptonUserControl

        ''' <summary>
        ''' Combo item whose key is a Departement and whose display text is a String.
        ''' </summary>
        Private NotInheritable Class DepartementComboItem
            Inherits CB.UI.Core.ComboItem(Of CB.Objets.References.Departement, String)

            Public Sub New(ByVal id As CB.Objets.References.Departement, ByVal description As String)
                ' The departement is passed again as the third argument, so the item carries it a
                ' second time; OnDepartementChanged reads the selection back through
                ' GiveSelectedModel(Of Departement).
                MyBase.New(id, description, id)
            End Sub

        End Class

        Private NotInheritable Class DepartementComboItemCollection
            Inherits CB.UI.Core.ComboItemCollection(Of CB.Objets.References.Departement, String, DepartementComboItem)

            Public Sub New()
                MyBase.New(False)
            End Sub

            ''' <summary>
            ''' Shortcut that builds the item, used by every Initialize method so callers only
            ''' supply the value and its label.
            ''' </summary>
            Public Sub Add(ByVal id As CB.Objets.References.Departement, ByVal description As String)
                MyBase.Add(New DepartementComboItem(id, description))
            End Sub

        End Class


        <System.ComponentModel.Category("Données")>
        <System.ComponentModel.Description("Evènement associé au changement de département")>
        <Browsable(True)>
        Public Event DepartementChanged As EventHandler

        ''' <summary>
        ''' Compares the previous cached value with the model now selected in the combo. If the
        ''' Departement setter changes SelectedValue and that already triggers ValueChanged, the
        ''' setter's own second call finds no difference and raises nothing, so listeners see one
        ''' event per real change.
        ''' </summary>
        Private Sub OnDepartementChanged(ByVal e As EventArgs)

            Dim ancien As CB.Objets.References.Departement = _CurrentDepartement
            _CurrentDepartement = cmbDepartement.GiveSelectedModel(Of CB.Objets.References.Departement)

            If ancien <> _CurrentDepartement Then
                RaiseEvent DepartementChanged(Me, e)
            End If

        End Sub

        ''' <summary>
        ''' The backing fields are set directly, not through the properties, so MajControl runs only
        ''' once at the end.
        ''' </summary>
        Public Sub New()

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

            _ListeEnabled = True
            ' Must match the DefaultValue attribute on Titre, since the designer does not
            ' serialize values equal to the default.
            _Titre = "Dept."
            _ShowLabel = True
            _BackStyleType = CB.Winforms.Krypton.Controls.BackStyleType.Controle

            Enabled = True
            ' Starts the control at the combo's height; OnResize keeps it there afterwards.
            Height = cmbDepartement.Height

            ' Matches the DefaultValue of Departement; no event is raised for this initial value.
            _CurrentDepartement = CB.Objets.References.Departement.None

            ' Apply custom settings.
            MajControl()

        End Sub

#Region "Gestion du focus"

        ''' <summary>
        ''' Hides the inherited Focus and sends focus to the inner combo instead; unlike the base
        ''' method it returns nothing.
        ''' </summary>
        Public Overloads Sub Focus()
            cmbDepartement.Focus()
        End Sub

#End Region

#Region "Gestion de la taille du contrôle"

        ''' <summary>
        ''' Set while OnResize corrects the height, because assigning Height inside OnResize
        ''' re-enters OnResize.
        ''' </summary>
        Private _Resizing As Boolean

        ''' <summary>
        ''' Say the control is dragged to 40 px while the combo is 21 px. Height is set back to 21,
        ''' and the nested call sees _Resizing and skips both the check and the base call. The outer
        ''' call then runs MyBase.OnResize once.
        ''' </summary>
        Protected Overrides Sub OnResize(ByVal e As EventArgs)

            If Not _Resizing Then        'Bug : si on est en cours de minimisation

                'Empêche toute tentative d'agrandissement du contrôle en hauteur
                If Height <> cmbDepartement.Height Then
                    _Resizing = True
                    Height = cmbDepartement.Height
                    _Resizing = False
                End If

                'Exécute le comportement par défaut
                MyBase.OnResize(e)

            End If

        End Sub

#End Region

#Region "Propriétés de contrôle designer"

        ''' <summary>
        ''' Each appearance property keeps its value in a field and forwards it to the combo through
        ''' MajControl, so the combo always mirrors these fields.
        ''' </summary>
        Private _ListeEnabled As Boolean
        <Browsable(True)>
        <System.ComponentModel.Category("Apparence")>
        <System.ComponentModel.DefaultValue(True)>
        <Bindable(True)>
        Public Property ListeEnabled As Boolean
            Get
                Return _ListeEnabled
            End Get
            Set(value As Boolean)
                _ListeEnabled = value
                MajControl()
            End Set
        End Property

        Private _Titre As String
        <Browsable(True)>
        <System.ComponentModel.Category("Apparence")>
        <System.ComponentModel.DefaultValue("Dept.")>
        <Bindable(True)>
        Public Property Titre As String
            Get
                Return _Titre
            End Get
            Set(value As String)
                _Titre = value
                MajControl()
            End Set
        End Property

        Private _ShowLabel As Boolean
        <Browsable(True)>
        <System.ComponentModel.Category("Apparence")>
        <System.ComponentModel.DefaultValue(True)>
        <Bindable(True)>
        Public Property ShowLabel As Boolean
            Get
                Return _ShowLabel
            End Get
            Set(value As Boolean)
                _ShowLabel = value
                MajControl()
            End Set
        End Property

        Private _BackStyleType As CB.Winforms.Krypton.Controls.BackStyleType

        <Browsable(True)>
        <System.ComponentModel.Category("Apparence")>
        <DefaultValue(CB.Winforms.Krypton.Controls.BackStyleType.Controle)>
        <Bindable(True)>
        Public Property BackStyleType As CB.Winforms.Krypton.Controls.BackStyleType
            Get
                Return _BackStyleType
            End Get
            Set(value As CB.Winforms.Krypton.Controls.BackStyleType)
                _BackStyleType = value
                MajControl()
            End Set
        End Property

#End Region

#Region "Propriétés de données"

        ''' <summary>
        ''' Last value reported to listeners; it is written only in OnDepartementChanged, never
        ''' assigned directly from the setter.
        ''' </summary>
        Private _CurrentDepartement As CB.Objets.References.Departement

        <Browsable(False)>
        <System.ComponentModel.Category("Données")>
        <Bindable(True)>
        <DefaultValue(CB.Objets.References.Departement.None)>
        Public Property Departement As CB.Objets.References.Departement

            Get
                Return _CurrentDepartement
            End Get

            Set(ByVal value As CB.Objets.References.Departement)
                ' The field is not set from value; it is refreshed from what the combo actually
                ' selected, so a value absent from the list leaves Departement at whatever the
                ' combo reports.
                cmbDepartement.SelectedValue = value
                OnDepartementChanged(EventArgs.Empty)
            End Set

        End Property

        <Browsable(False)>
        <System.ComponentModel.Category("Données")>
        <Bindable(True)>
        Public ReadOnly Property LibelleDepartement As String

            Get
                ' Reads the combo's SelectedValue rather than the cached field. When SelectedValue
                ' is Nothing, VB's CType gives the enum's zero value instead of throwing.
                Return CType(cmbDepartement.SelectedValue, CB.Objets.References.Departement).ToDepartementString()
            End Get

        End Property

#End Region

#Region "Méthodes publiques"

        ''' <summary>
        ''' Only the combo is emptied; _CurrentDepartement changes only if the combo raises
        ''' ValueChanged.
        ''' </summary>
        Public Sub Clear()
            cmbDepartement.Clear()
        End Sub

        ''' <summary>
        ''' After selecting, every data binding is written back at once and the control validated,
        ''' so the data source gets the new value without waiting for focus to leave.
        ''' </summary>
        Public Sub SelectFirstItem()

            cmbDepartement.SelectFirstItem()

            'Force l'écriture des valeurs liées vers la source de données.
            For Each bnd As Binding In DataBindings
                bnd.WriteValue()
            Next

            Validate()

        End Sub

        Public Sub InitializeAll()
            ' Every enum value is passed, including None, which InitializeFromList then drops.
            InitializeFromList(System.Enum.GetValues(GetType(CB.Objets.References.Departement)).Cast(Of CB.Objets.References.Departement)().ToList())
        End Sub

        ''' <summary>
        ''' ToutDepart is added before the filter, so it is always the first item.
        ''' </summary>
        Public Sub InitializeDepartements()

            'On prévoit le tout départ.
            Dim lst As New List(Of CB.Objets.References.Departement) From {CB.Objets.References.Departement.ToutDepart}

            'Et on filtre tout ce qui n'est pas des départements.
            For Each dept As CB.Objets.References.Departement In System.Enum.GetValues(GetType(CB.Objets.References.Departement))
                ' Both bounds are exclusive. For example, 67 and 975 are kept, while 99 and 990
                ' are dropped.
                If (dept > 0 And dept < 99) Or (dept > 970 And dept < 990) Then
                    lst.Add(dept)
                End If
            Next

            Me.InitializeFromList(lst)

        End Sub

        Public Sub InitializeRegions()

            'On prévoit le tout départ.
            Dim lst As New List(Of CB.Objets.References.Departement) From {CB.Objets.References.Departement.AllRegions}

            'Et on filtre tout ce qui n'est pas des régions.
            For Each dept As CB.Objets.References.Departement In System.Enum.GetValues(GetType(CB.Objets.References.Departement))
                ' Keeps values from 1001 to 1099; AllRegions was added first so it heads the list.
                If dept > 1000 And dept < 1100 Then
                    lst.Add(dept)
                End If
            Next

            Me.InitializeFromList(lst)

        End Sub

        ''' <summary>
        ''' The null check runs before the combo is cleared, so a Nothing argument leaves the
        ''' current list intact. Duplicates are passed through unchanged, and the combo is
        ''' initialized with no preselected value.
        ''' </summary>
        Public Sub InitializeFromList(depts As IEnumerable(Of CB.Objets.References.Departement))

            If depts Is Nothing Then
                Throw New ArgumentNullException(NameOf(depts))
            End If

            'Préparation de la collection d'items
            Dim coll As New DepartementComboItemCollection()

            'Effacement de la liste
            cmbDepartement.Clear()

            'Remplissage : on filtre tout ce qui n'est pas un département 
            'et on retire le 0 (=none), qui sera remis ensuite.
            For Each dept In depts
                ' None is skipped here, whatever its position in the input.
                If dept <> CB.Objets.References.Departement.None Then
                    coll.Add(dept, dept.ToDepartementString())
                End If
            Next

            'Initialisation
            cmbDepartement.Initialize(coll)

            'Contrôle
            MajControl()

        End Sub

        ''' <summary>
        ''' Accepts only DalteRio, HautRhin, Quarelia and ToutDepart, and preselects that value. Quarelia
        ''' lists the region and then both departements. Any other value throws, but only after the
        ''' combo has been cleared, so the combo is left empty.
        ''' </summary>
        Public Sub InitializeFromZone(dept As CB.Objets.References.Departement)

            'Préparation de la collection d'items
            Dim coll As New DepartementComboItemCollection()

            'Effacement de la liste
            cmbDepartement.Clear()

            'Remplissage
            Dim d As CB.Objets.References.Departement : Select Case dept

                Case CB.Objets.References.Departement.DalteRio

                    coll.Add(CB.Objets.References.Departement.DalteRio, "DalteRio")

                    d = CB.Objets.References.Departement.DalteRio

                Case CB.Objets.References.Departement.HautRhin

                    coll.Add(CB.Objets.References.Departement.HautRhin, "Haut-Rhin")

                    d = CB.Objets.References.Departement.HautRhin

                Case CB.Objets.References.Departement.Quarelia

                    coll.Add(CB.Objets.References.Departement.Quarelia, "- QUARELIA - ")
                    coll.Add(CB.Objets.References.Departement.DalteRio, "DalteRio")
                    coll.Add(CB.Objets.References.Departement.HautRhin, "Haut-Rhin")

                    d = CB.Objets.References.Departement.Quarelia

                Case CB.Objets.References.Departement.ToutDepart

                    coll.Add(CB.Objets.References.Departement.ToutDepart, "- Tout départ. - ")

                    d = CB.Objets.References.Departement.ToutDepart

                Case Else
                    Throw New ArgumentException(U.ToFormatInvariant("La valeur '{0}' n'est pas valide.", dept), NameOf(dept))

            End Select

            'Initialisation
            cmbDepartement.Initialize(coll, d)

            'Contrôle
            MajControl()

        End Sub

        ''' <summary>
        ''' The null check comes first, so the combo keeps its items when orga is Nothing.
        ''' </summary>
        Public Sub InitializeFromOrganisme(orga As InterServices.Objets.Organisme)

            If orga Is Nothing Then
                Throw New ArgumentNullException(NameOf(orga))
            End If

            'Préparation de la collection d'items
            Dim coll As New DepartementComboItemCollection()

            'Effacement de la liste
            cmbDepartement.Clear()

            'Remplissage

            Dim d As CB.Objets.References.Departement

            ' Matches the exact organisation codes. An unknown code falls to Case Else and gets a
            ' single None item, whereas InitializeFromZone throws on an unknown value.
            Select Case orga.IdOrganisme

                Case "CRAEL", "ATMRU", "CARAE", "GDSAL", "CAIAE"

                    coll.Add(CB.Objets.References.Departement.Quarelia, "- QUARELIA - ")
                    coll.Add(CB.Objets.References.Departement.DalteRio, "DalteRio")
                    coll.Add(CB.Objets.References.Departement.HautRhin, "Haut-Rhin")

                    d = CB.Objets.References.Departement.Quarelia

                Case "EDE67", "GDS67"

                    coll.Add(CB.Objets.References.Departement.DalteRio, "DalteRio")

                    d = CB.Objets.References.Departement.DalteRio

                Case "ALSVO"

                    coll.Add(CB.Objets.References.Departement.ToutDepart, "- Tout départ. - ")

                    d = CB.Objets.References.Departement.ToutDepart

                Case Else

                    ' Here None is deliberately listed and preselected, unlike in
                    ' InitializeFromList, so the combo is never empty after this call.
                    coll.Add(CB.Objets.References.Departement.None, "- Non défini - ")

                    d = CB.Objets.References.Departement.None


            End Select

            'Initialisation
            cmbDepartement.Initialize(coll, d)

            'Contrôle
            MajControl()

        End Sub

#End Region

#Region "Méthodes privées"

        'Initialise le contrôle
        Private Sub MajControl()

            ' Pushes the four appearance fields to the combo; called from the constructor, each
            ' appearance setter and each Initialize method.
            cmbDepartement.ListeEnabled = _ListeEnabled
            cmbDepartement.Titre = _Titre
            cmbDepartement.ShowLabel = _ShowLabel
            cmbDepartement.BackStyleType = _BackStyleType

            ' The base control gets the same style, so the container background matches the combo.
            MyBase.BackStyleType = _BackStyleType

        End Sub

#End Region

#Region "Gestion des événements des contrôles enfants"

        ''' <summary>
        ''' Every selection change made in the combo goes through OnDepartementChanged, which
        ''' decides whether DepartementChanged fires.
        ''' </summary>
        Private Sub cmbDepartement_ValueChanged(sender As Object, e As EventArgs) Handles cmbDepartement.ValueChanged
            OnDepartementChanged(EventArgs.Empty)
        End Sub

#End Region

    End Class

End Namespace
