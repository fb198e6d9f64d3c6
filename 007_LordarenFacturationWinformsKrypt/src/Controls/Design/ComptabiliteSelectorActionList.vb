' Feeds the Windows Forms designer's smart-tag panel for a ComptabiliteSelector. Five properties
' mirror the selector's own, and GetSortedActionItems lists them under two headed groups. Getters
' read the selector directly, while setters go through its PropertyDescriptor so the designer
' notices the change.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton.Controls

Namespace Controls.Design
    Friend NotInheritable Class ComptabiliteSelectorActionList
        Inherits DesignerActionList

        Public Sub New(ByVal component As System.ComponentModel.IComponent)
            MyBase.New(component)
        End Sub

        ''' <summary>
        ''' These property names must match the member names given in GetSortedActionItems, which
        ''' are looked up by reflection. The CType throws InvalidCastException if the component is
        ''' not a ComptabiliteSelector.
        ''' </summary>
        Public Property BackStyleType() As GallaTor.Winforms.Krypton.Controls.BackStyleType
            Get
                Return CType(Component, ComptabiliteSelector).BackStyleType
            End Get
            Set(ByVal value As GallaTor.Winforms.Krypton.Controls.BackStyleType)
                ' Setting through TypeDescriptor instead of the property raises the designer's
                ' component-change notifications, so the edit is serialized, can be undone and
                ' refreshes the property grid. A misspelt name makes the indexer return Nothing,
                ' and SetValue then fails.
                TypeDescriptor.GetProperties(Component)("BackStyleType").SetValue(Component, value)
            End Set
        End Property

        Public Property ListeEnabled() As Boolean
            Get
                Return CType(Component, ComptabiliteSelector).ListeEnabled
            End Get
            Set(ByVal value As Boolean)
                TypeDescriptor.GetProperties(Component)("ListeEnabled").SetValue(Component, value)
            End Set
        End Property

        Public Property ShowLabel() As Boolean
            Get
                Return CType(Component, ComptabiliteSelector).ShowLabel
            End Get
            Set(ByVal value As Boolean)
                TypeDescriptor.GetProperties(Component)("ShowLabel").SetValue(Component, value)
            End Set
        End Property

        Public Property Titre() As String
            Get
                Return CType(Component, ComptabiliteSelector).Titre
            End Get
            Set(ByVal value As String)
                TypeDescriptor.GetProperties(Component)("Titre").SetValue(Component, value)
            End Set
        End Property

        Public Property LoadMode() As ComptabiliteSelectorLoadMode
            Get
                Return CType(Component, ComptabiliteSelector).LoadMode
            End Get
            Set(ByVal value As ComptabiliteSelectorLoadMode)
                TypeDescriptor.GetProperties(Component)("LoadMode").SetValue(Component, value)
            End Set
        End Property

        ''' <summary>
        ''' Items appear in the order added, and the second argument is the displayed label. A
        ''' property item joins a group only when its category string equals that header's category,
        ''' "Apparence" or "LoadComportement".
        ''' </summary>
        Public Overrides Function GetSortedActionItems() As DesignerActionItemCollection
            Dim list As New DesignerActionItemCollection()
            With list
                list.Add(New DesignerActionHeaderItem("Apparence", "Apparence"))
                list.Add(New DesignerActionPropertyItem("BackStyleType", "BackStyleType", "Apparence", "Définissez le style fond du contrôle"))
                list.Add(New DesignerActionPropertyItem("ListeEnabled", "ListeEnabled", "Apparence", "Définissez si le contrôle est activé lorqu'il contient plus d'une comptabilité"))
                list.Add(New DesignerActionPropertyItem("ShowLabel", "ShowLabel", "Apparence", "Définissez si le titre est affiché"))
                list.Add(New DesignerActionPropertyItem("Titre", "Titre", "Apparence", "Titre affiché"))

                list.Add(New DesignerActionHeaderItem("Comportement au chargement", "LoadComportement"))
                list.Add(New DesignerActionPropertyItem("LoadMode", "LoadMode", "LoadComportement", "Définissez le comportement du contrôle pour charger les comptabilités"))
            End With

            Return list
        End Function

    End Class
End Namespace
