' Provides the design-time smart-tag panel for ExtendedTiersSelector. The designer returns one
' action list wrapping the designed control. That list mirrors five control properties, and each
' one reads the control directly. Writes go through TypeDescriptor, so the designer's change
' tracking and code serialization see them. GetSortedActionItems lays out those five properties
' under two headed groups, one for appearance and one for how tiers are handled.
Imports System.ComponentModel.Design
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.InterServices.Objets

Namespace Controls.Design

    Friend NotInheritable Class ExtendedTiersSelectorDesigner
        Inherits System.Windows.Forms.Design.ControlDesigner

        Public Overrides ReadOnly Property ActionLists() As DesignerActionListCollection
            Get

                ' Both the collection and its single action list are recreated on every access,
                ' and both are bound to the Control this designer owns.
                Dim actionlist1 As New DesignerActionListCollection
                Dim lst As New ExtendedTiersSelectorActionList(Control)

                actionlist1.Add(lst)
                Return actionlist1

            End Get
        End Property

    End Class

    Friend NotInheritable Class ExtendedTiersSelectorActionList
        Inherits System.ComponentModel.Design.DesignerActionList

        Public Sub New(ByVal component As System.ComponentModel.IComponent)
            MyBase.New(component)
        End Sub

        ''' <summary>
        ''' Reading casts Component to ExtendedTiersSelector, so binding this list to another
        ''' component type fails with InvalidCastException on the first read.
        ''' </summary>
        Public Property BackStyleType As BackStyleType
            Get
                Return CType(Component, ExtendedTiersSelector).BackStyleType
            End Get
            Set(value As BackStyleType)
                ' Going through the property descriptor, rather than assigning the control
                ' property, lets the designer record the change for undo and serialization. A
                ' misspelled name string would make the indexer yield Nothing and SetValue fail.
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("BackStyleType").SetValue(Component, value)
            End Set
        End Property

        Public Property AutoLoadTiers As Boolean
            Get
                Return CType(Component, ExtendedTiersSelector).AutoLoadTiers
            End Get
            Set(value As Boolean)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("AutoLoadTiers").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' TiersFilterMode comes from the imported Lordaren.InterServices.Objets namespace, so the
        ''' panel edits this property with whatever the enum's type converter offers.
        ''' </summary>
        Public Property AllowedTiers As TiersFilterMode
            Get
                Return CType(Component, ExtendedTiersSelector).AllowedTiers
            End Get
            Set(value As TiersFilterMode)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("AllowedTiers").SetValue(Component, value)
            End Set
        End Property

        Public Property NumTiersEnabled As Boolean
            Get
                Return CType(Component, ExtendedTiersSelector).NumTiersEnabled
            End Get
            Set(value As Boolean)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("NumTiersEnabled").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' No range check is done here, so any Integer, including zero or negative values, is
        ''' passed on to the control's own property setter.
        ''' </summary>
        Public Property MaxLength As Integer
            Get
                Return CType(Component, ExtendedTiersSelector).MaxLength
            End Get
            Set(value As Integer)
                System.ComponentModel.TypeDescriptor.GetProperties(Component)("MaxLength").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' Items are grouped by category key, not by header text: the second header displays
        ''' "Gestion des tiers" but uses the key "GestTiers", and its property items must repeat
        ''' that key to appear beneath it.
        ''' </summary>
        Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
            Dim c As New DesignerActionItemCollection()

            c.Add(New DesignerActionHeaderItem("Apparence", "Apparence"))
            c.Add(New DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"))
            c.Add(New DesignerActionPropertyItem("NumTiersEnabled", "NumTiersEnabled", "Apparence", "Définissez si le numéro du tiers est activé"))

            c.Add(New DesignerActionHeaderItem("Gestion des tiers", "GestTiers"))
            c.Add(New DesignerActionPropertyItem("AutoLoadTiers", "AutoLoadTiers", "GestTiers", "Définissez si le mode de chargement des tiers est automatique"))
            c.Add(New DesignerActionPropertyItem("AllowedTiers", "AllowedTiers", "GestTiers", "Définissez si le mode de chargement des tiers est automatique"))
            c.Add(New DesignerActionPropertyItem("MaxLength", "MaxLength", "GestTiers", "Définissez la longueur maximum du numéro de tiers"))
            Return c
        End Function

    End Class

End Namespace
