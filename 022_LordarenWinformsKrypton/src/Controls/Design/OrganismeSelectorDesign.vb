' Builds the design-time smart-tag panel for OrganismeSelector. The designer hands the host one
' action list bound to the control. That list mirrors six control properties, including two
' enum-typed modes for display and loading. Getters read the control directly, while setters go
' through TypeDescriptor so the change is recorded by the design surface. GetSortedActionItems
' arranges the properties under an appearance group and a loading-behaviour group, in that order.
Imports System.ComponentModel.Design
Imports GallaTor.Winforms.Krypton.Controls

Namespace Controls.Design

    Friend NotInheritable Class OrganismeSelectorDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner

        Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
            Get
                Dim actionlist1 As New DesignerActionListCollection
                ' The action list and the collection wrapping it are rebuilt each time ActionLists
                ' is read, each time bound to this designer's Control.
                Dim lst As New OrganismeSelectorActionList(Control)

                actionlist1.Add(lst)
                Return actionlist1

            End Get
        End Property

    End Class

    Friend NotInheritable Class OrganismeSelectorActionList
        Inherits System.ComponentModel.Design.DesignerActionList

        Public Sub New(ByVal component As System.ComponentModel.IComponent)
            MyBase.New(component)
        End Sub

        ''' <summary>
        ''' The cast to OrganismeSelector ties this list to that control; any other component makes
        ''' the getter throw InvalidCastException.
        ''' </summary>
        Public Property BackStyleType As BackStyleType
            Get
                Return CType(Component, OrganismeSelector).BackStyleType
            End Get
            Set(value As BackStyleType)
                ' SetValue on the descriptor, instead of a direct assignment, fires the component
                ' change events that drive undo and designer code generation. The string must
                ' match the control's property name or the lookup returns Nothing.
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("BackStyleType").SetValue(Component, value)
            End Set
        End Property

        Public Property ListeEnabled As Boolean
            Get
                Return CType(Component, OrganismeSelector).ListeEnabled
            End Get
            Set(value As Boolean)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("ListeEnabled").SetValue(Component, value)
            End Set
        End Property

        Public Property ShowLabel As Boolean
            Get
                Return CType(Component, OrganismeSelector).ShowLabel
            End Get
            Set(value As Boolean)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("ShowLabel").SetValue(Component, value)
            End Set
        End Property

        Public Property Titre As String
            Get
                Return CType(Component, OrganismeSelector).Titre
            End Get
            Set(value As String)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("Titre").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' DisplayMode is typed CtlOrganismeDisplayMode, and the getter and setter both forward
        ''' that enum unchanged between the panel and the control.
        ''' </summary>
        Public Property DisplayMode As CtlOrganismeDisplayMode
            Get
                Return CType(Component, OrganismeSelector).DisplayMode
            End Get
            Set(value As CtlOrganismeDisplayMode)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("DisplayMode").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' LoadMode uses a separate enum, CtlOrganismeLoadMode, and is shown in its own panel group
        ''' rather than under the appearance group.
        ''' </summary>
        Public Property LoadMode As CtlOrganismeLoadMode
            Get
                Return CType(Component, OrganismeSelector).LoadMode
            End Get
            Set(value As CtlOrganismeLoadMode)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("LoadMode").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' The order of the Add calls is the order shown in the panel. Every property item's member
        ''' name must match a property of this action list, because the panel binds to these
        ''' properties by name.
        ''' </summary>
        Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
            Dim c As New DesignerActionItemCollection()

            c.Add(New DesignerActionHeaderItem("Apparence", "Apparence"))
            c.Add(New DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"))
            c.Add(New DesignerActionPropertyItem("ListeEnabled", "ListeEnabled", "Apparence", "Définissez si le contrôle est activé lorqu'il contient plus d'un organisme"))
            c.Add(New DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre est affiché"))
            c.Add(New DesignerActionPropertyItem("Titre", "Titre", "Apparence", "Titre affiché"))
            c.Add(New DesignerActionPropertyItem("DisplayMode", "DisplayMode", "Apparence", "Définissez le mode d'affichage du contrôle"))

            ' This header's display text and its category key differ; the LoadMode item references
            ' the key "LoadComportement", not the displayed text.
            c.Add(New DesignerActionHeaderItem("Comportement au chargement", "LoadComportement"))
            c.Add(New DesignerActionPropertyItem("LoadMode", "LoadMode", "LoadComportement", "Définissez le comportement du contrôle pour charger les organismes"))

            Return c
        End Function
    End Class


End Namespace
