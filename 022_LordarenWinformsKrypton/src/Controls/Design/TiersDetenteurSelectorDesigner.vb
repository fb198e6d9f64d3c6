' Gives TiersDetenteurSelector its design-time smart-tag panel. The designer returns one action
' list wrapping the control. That list mirrors five control properties, each read straight from
' the control. Each write goes through the component's property descriptor, so the designer's
' change tracking sees it. All five items appear under a single appearance group, in the order
' GetSortedActionItems adds them.
Imports System.ComponentModel.Design
Imports GallaTor.Winforms.Krypton.Controls

Namespace Controls.Design

    Friend NotInheritable Class TiersDetenteurSelectorDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner

        Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
            Get
                ' A fresh collection with one fresh action list is returned on every read, bound
                ' to the Control this designer was initialized with.
                Dim actionlist1 As New DesignerActionListCollection
                Dim lst As New TiersDetenteurSelectorActionList(Control)

                actionlist1.Add(lst)
                Return actionlist1

            End Get
        End Property

    End Class

    Friend NotInheritable Class TiersDetenteurSelectorActionList
        Inherits System.ComponentModel.Design.DesignerActionList

        Public Sub New(ByVal component As System.ComponentModel.IComponent)
            MyBase.New(component)
        End Sub

        ''' <summary>
        ''' Getters cast Component to TiersDetenteurSelector, so the list is only usable with that
        ''' control; any other type throws InvalidCastException.
        ''' </summary>
        Public Property BackStyleType As BackStyleType
            Get
                Return CType(Component, TiersDetenteurSelector).BackStyleType
            End Get
            Set(value As BackStyleType)
                ' Writing via TypeDescriptor rather than directly lets undo and serialization
                ' record the change. If the name string does not match a property on the control,
                ' the indexer returns Nothing and SetValue throws.
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("BackStyleType").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' DisplayMode here is typed CtlDetenteurDisplayMode, an enum distinct from the one used by
        ''' OrganismeSelector, even though the property name is the same.
        ''' </summary>
        Public Property DisplayMode As CtlDetenteurDisplayMode
            Get
                Return CType(Component, TiersDetenteurSelector).DisplayMode
            End Get
            Set(value As CtlDetenteurDisplayMode)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("DisplayMode").SetValue(Component, value)
            End Set
        End Property

        Public Property ListeEnabled As Boolean
            Get
                Return CType(Component, TiersDetenteurSelector).ListeEnabled
            End Get
            Set(value As Boolean)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("ListeEnabled").SetValue(Component, value)
            End Set
        End Property

        Public Property ShowLabel As Boolean
            Get
                Return CType(Component, TiersDetenteurSelector).ShowLabel
            End Get
            Set(value As Boolean)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("ShowLabel").SetValue(Component, value)
            End Set
        End Property

        Public Property Titre As String
            Get
                Return CType(Component, TiersDetenteurSelector).Titre
            End Get
            Set(value As String)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("Titre").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' Every item uses the category "Apparence", so the panel shows a single group. The items
        ''' appear in the order they are added, with DisplayMode last even though it is declared
        ''' second.
        ''' </summary>
        Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
            Dim c As New DesignerActionItemCollection()

            c.Add(New DesignerActionHeaderItem("Apparence", "Apparence"))
            c.Add(New DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"))
            c.Add(New DesignerActionPropertyItem("ListeEnabled", "ListeEnabled", "Apparence", "Définissez si le contrôle est activé"))
            c.Add(New DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre est affiché"))
            c.Add(New DesignerActionPropertyItem("Titre", "Titre", "Apparence", "Titre affiché"))
            c.Add(New DesignerActionPropertyItem("DisplayMode", "DisplayMode", "Apparence", "Définissez le type d'information affichée"))

            Return c
        End Function

    End Class


End Namespace
