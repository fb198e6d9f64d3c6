' Supplies the designer smart-tag panels for BovinSelector and LabeledBovinSelector. Each time
' ActionLists is read, each ControlDesigner builds a new collection holding one action list bound
' to its control. The action-list getters read the control's properties directly. The setters go
' through TypeDescriptor property descriptors, so the designer is notified of each change.
' GetSortedActionItems names those same properties as strings and groups them under headers, so
' each string must match a public property of its action list for the panel to bind it.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports GallaTor.Winforms.Krypton.Controls

Namespace Controls.Belterex.Design
''' <summary>
''' Exposes BovinSelector properties to the smart-tag panel. Each getter uses DirectCast on
''' Component to BovinSelector, which throws InvalidCastException for a component of any other type.
''' </summary>
Public NotInheritable Class BovinSelectorActionList
    Inherits System.ComponentModel.Design.DesignerActionList
    Sub New(ByVal component As System.ComponentModel.IComponent)
        ' Appel obligatoire pour construire la liste de tâches lorsque votre 
        ' contrôle s'exécute dans le concepteur.
        MyBase.New(component)
    End Sub
    ''' <summary>
    ''' The setter looks up the property descriptor by name, so the string must match the control's
    ''' property name exactly.
    ''' </summary>
    Public Property BackStyleType() As BackStyleType
        Get
            Return DirectCast(MyBase.Component, BovinSelector).BackStyleType
        End Get
        Set(ByVal value As BackStyleType)
            TypeDescriptor.GetProperties(MyBase.Component)("BackStyleType").SetValue(MyBase.Component, value)
        End Set
    End Property

    Public Property PaysBovinEnabled() As Boolean
        Get
            Return DirectCast(MyBase.Component, BovinSelector).PaysBovinEnabled
        End Get
        Set(ByVal value As Boolean)
            TypeDescriptor.GetProperties(MyBase.Component)("PaysBovinEnabled").SetValue(MyBase.Component, value)
        End Set
    End Property
    Public Property NumeroBovinEnabled() As Boolean
        Get
            Return DirectCast(MyBase.Component, BovinSelector).NumeroBovinEnabled
        End Get
        Set(ByVal value As Boolean)
            TypeDescriptor.GetProperties(MyBase.Component)("NumeroBovinEnabled").SetValue(MyBase.Component, value)
        End Set
    End Property
    ''' <summary>
    ''' The getter shows the length that MajControl derived from the country code: 10 for FR, 12
    ''' otherwise.
    ''' </summary>
    Public Property MaxLength() As Integer
        Get
            Return DirectCast(MyBase.Component, BovinSelector).MaxLength
        End Get
        Set(ByVal value As Integer)
            TypeDescriptor.GetProperties(MyBase.Component)("MaxLength").SetValue(MyBase.Component, value)
        End Set
    End Property

    Public Property AllowLetterInNumBovin() As Boolean
        Get
            Return DirectCast(MyBase.Component, BovinSelector).AllowLetterInNumBovin
        End Get
        Set(ByVal value As Boolean)
            TypeDescriptor.GetProperties(MyBase.Component)("AllowLetterInNumBovin").SetValue(MyBase.Component, value)
        End Set
    End Property

    ''' <summary>
    ''' Uses a single collection initializer. The second header has the display name Gestion du
    ''' bovin but the category key Bovin, and the last two property items are grouped under that
    ''' key, not under the display text.
    ''' </summary>
    Public Overrides Function GetSortedActionItems() As System.ComponentModel.Design.DesignerActionItemCollection
        Return New System.ComponentModel.Design.DesignerActionItemCollection() From {
            New DesignerActionHeaderItem("Apparence", "Apparence"),
            New DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"),
            New DesignerActionPropertyItem("PaysBovinEnabled", "PaysBovinEnabled", "Apparence", "Définissez si le code pays du bovin est activé"),
            New DesignerActionPropertyItem("NumeroBovinEnabled", "NumeroBovinEnabled", "Apparence", "Définissez si le numéro du bovin est activé"),
            New DesignerActionHeaderItem("Gestion du bovin", "Bovin"),
            New DesignerActionPropertyItem("MaxLength", "MaxLength", "Bovin", "Définissez la longueur maximum du numéro de bovin"),
            New DesignerActionPropertyItem("AllowLetterInNumBovin", "AllowLetterInNumBovin", "Bovin", "Autoriser la saisie de lettres dans le numéro de bovin")}
    End Function
End Class

''' <summary>
''' Attached to BovinSelector through the Designer attribute on that class. The only behaviour it
''' adds is the ActionLists override.
''' </summary>
Public NotInheritable Class BovinSelectorDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' A new collection and a new action list are built on every read. Me.Control is passed as the
    ''' component that the list reads and writes.
    ''' </summary>
    Public Overrides ReadOnly Property ActionLists() As System.ComponentModel.Design.DesignerActionListCollection
        Get
            Dim sactionlists As New System.ComponentModel.Design.DesignerActionListCollection()
            Dim actionlist As New BovinSelectorActionList(Me.Control)
            sactionlists.Add(actionlist)

            Return sactionlists
        End Get
    End Property

End Class

' Code uniquement pour la démonstration d'un contrôle passe-partout,
' ne pas essayer de personaliser les différentes actions.
Public NotInheritable Class LabeledBovinSelectorActionList
    Inherits System.ComponentModel.Design.DesignerActionList

    'La ligne ci-dessous est requise comme exemple
    'Me.Control n'est pas remplie d'une façon typesafe (de toute façon pas par défaut)
    Private ReadOnly _Control As LabeledBovinSelector

    ''' <summary>
    ''' The CType cast runs once, at construction, so a component that is not a LabeledBovinSelector
    ''' fails here rather than in a getter. After that, the getters read _Control while the setters
    ''' still go through the descriptor of MyBase.Component, which is the same object.
    ''' </summary>
    Sub New(ByVal component As System.ComponentModel.IComponent)
        ' Appel obligatoire pour construire la liste de tâches lorsque votre 
        ' contrôle s'exécute dans le concepteur.
        MyBase.New(component)

        'La ligne ci-dessous est requise comme exemple
        '(mais attention: ctype(Component...))
        Me._Control = CType(component, LabeledBovinSelector)
    End Sub

    Public Property BackStyleType() As BackStyleType
        Get
            Return Me._Control.BackStyleType
        End Get
        Set(ByVal value As BackStyleType)
            TypeDescriptor.GetProperties(MyBase.Component)("BackStyleType").SetValue(MyBase.Component, value)
        End Set
    End Property

    Public Property PaysBovinEnabled() As Boolean
        Get
            Return Me._Control.PaysBovinEnabled
        End Get
        Set(ByVal value As Boolean)
            TypeDescriptor.GetProperties(MyBase.Component)("PaysBovinEnabled").SetValue(MyBase.Component, value)
        End Set
    End Property
    Public Property NumeroBovinEnabled() As Boolean
        Get
            Return Me._Control.NumeroBovinEnabled
        End Get
        Set(ByVal value As Boolean)
            TypeDescriptor.GetProperties(MyBase.Component)("NumeroBovinEnabled").SetValue(MyBase.Component, value)
        End Set
    End Property

    ''' <summary>
    ''' ShowLabel and LabelText exist only on the labelled variant, so this list and
    ''' BovinSelectorActionList cannot be swapped for each other.
    ''' </summary>
    Public Property ShowLabel() As Boolean
        Get
            Return Me._Control.ShowLabel
        End Get
        Set(ByVal value As Boolean)
            TypeDescriptor.GetProperties(MyBase.Component)("ShowLabel").SetValue(MyBase.Component, value)
        End Set
    End Property
    Public Property LabelText() As String
        Get
            Return Me._Control.LabelText
        End Get
        Set(ByVal value As String)
            TypeDescriptor.GetProperties(MyBase.Component)("LabelText").SetValue(MyBase.Component, value)
        End Set
    End Property

    ''' <summary>
    ''' The items are added one by one, and all five properties sit under the single Apparence
    ''' category. This list has no Bovin section, and no MaxLength or AllowLetterInNumBovin item.
    ''' </summary>
    Public Overrides Function GetSortedActionItems() As System.ComponentModel.Design.DesignerActionItemCollection

        Dim sactionItems As New System.ComponentModel.Design.DesignerActionItemCollection()

        'Commencez d'ajouter quelques éléments. D'abord, créez un en-tête de section.
        sactionItems.Add(New DesignerActionHeaderItem("Apparence", "Apparence"))

        sactionItems.Add(New DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"))
        sactionItems.Add(New DesignerActionPropertyItem("PaysBovinEnabled", "PaysBovinEnabled", "Apparence", "Définissez si le code pays est activé"))
        sactionItems.Add(New DesignerActionPropertyItem("NumeroBovinEnabled", "NumeroBovinEnabled", "Apparence", "Définissez si le numéro du bovin est activé"))
        sactionItems.Add(New DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre affiché"))

        sactionItems.Add(New DesignerActionPropertyItem("LabelText", "LabelText", "Apparence", "Titre affiché"))

        Return sactionItems

    End Function
End Class

''' <summary>
''' Follows the same pattern as BovinSelectorDesigner but pairs the control with
''' LabeledBovinSelectorActionList. It applies only to a control that names it in a Designer
''' attribute.
''' </summary>
Public NotInheritable Class LabeledBovinSelectorDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property ActionLists() As System.ComponentModel.Design.DesignerActionListCollection
        Get
            Dim sactionlists As New System.ComponentModel.Design.DesignerActionListCollection()
            ' Me.Control is passed as an IComponent, and the action-list constructor casts it to
            ' LabeledBovinSelector.
            Dim actionlist As New LabeledBovinSelectorActionList(Me.Control)
            sactionlists.Add(actionlist)

            Return sactionlists
        End Get
    End Property

End Class
End Namespace
