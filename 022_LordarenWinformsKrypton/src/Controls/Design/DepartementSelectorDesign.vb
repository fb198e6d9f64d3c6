' Supplies the design-time smart-tag panel for the DepartementSelector control. The designer gives
' the design host a collection that holds one action list bound to the control being designed.
' That list exposes four of the control's properties and says how the panel groups and orders
' them. Reads go straight to the control. Writes pass through the component's property
' descriptors, so the design surface records every change made from the panel.
Imports System.ComponentModel.Design
Imports GallaTor.Winforms.Krypton.Controls

Namespace Controls.Design

    Friend NotInheritable Class DepartementSelectorDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner

        Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
            Get

                ' A new collection and action list are built on each read of ActionLists, so no
                ' list instance is kept between calls; Control is the component this designer was
                ' initialized with.
                Dim actionlist1 As New DesignerActionListCollection
                Dim lst As New DepartementSelectorActionList(Control)

                actionlist1.Add(lst)
                Return actionlist1

            End Get
        End Property

    End Class

    Friend NotInheritable Class DepartementSelectorActionList
        Inherits System.ComponentModel.Design.DesignerActionList

        Public Sub New(ByVal component As System.ComponentModel.IComponent)
            MyBase.New(component)
        End Sub

        ''' <summary>
        ''' The getter casts Component to DepartementSelector, so this list only works on that
        ''' control; any other component type makes the cast throw InvalidCastException.
        ''' </summary>
        Public Property BackStyleType As BackStyleType
            Get
                Return CType(Component, DepartementSelector).BackStyleType
            End Get
            Set(value As BackStyleType)
                ' Setting through the PropertyDescriptor instead of the control property raises
                ' component change notifications, so undo and the generated designer code pick up
                ' the new value; the name string must match a control property exactly, otherwise
                ' the indexer returns Nothing.
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("BackStyleType").SetValue(Component, value)
            End Set
        End Property

        Public Property ListeEnabled As Boolean
            Get
                Return CType(Component, DepartementSelector).ListeEnabled
            End Get
            Set(value As Boolean)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("ListeEnabled").SetValue(Component, value)
            End Set
        End Property

        Public Property ShowLabel As Boolean
            Get
                Return CType(Component, DepartementSelector).ShowLabel
            End Get
            Set(value As Boolean)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("ShowLabel").SetValue(Component, value)
            End Set
        End Property

        Public Property Titre As String
            Get
                Return CType(Component, DepartementSelector).Titre
            End Get
            Set(value As String)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("Titre").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' The panel shows items in the order they are added. Each property item's first argument
        ''' must name a public property of this action list, and the category "Apparence" links the
        ''' item to the header added before it.
        ''' </summary>
        Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
            Dim c As New DesignerActionItemCollection()

            c.Add(New DesignerActionHeaderItem("Apparence", "Apparence"))
            c.Add(New DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"))
            c.Add(New DesignerActionPropertyItem("ListeEnabled", "ListeEnabled", "Apparence", "Définissez si le contrôle est activé"))
            c.Add(New DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre est affiché"))
            c.Add(New DesignerActionPropertyItem("Titre", "Titre", "Apparence", "Titre affiché"))

            Return c
        End Function

    End Class

End Namespace
