' Defines the order-form group for pork addressed to Chevillot. The constructor adds one order
' document built for the given year. The properties return fixed values: a code, title, the
' BonCommandeFabricant type, 2013 as the listed year, and flags. The group derives from
' GrpBaseCommande, as does the matching wild-boar group.
Imports System.ComponentModel
Imports Lordaren.Facturation.Editions.Documents.FenbeLor
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
<Localizable(False)>
Friend NotInheritable Class Grp_PorcinBonCommandeChevillot
    Inherits GrpBaseCommande

#Region "Constructeur"

    Public Sub New(annee As Annee)
        MyBase.New(annee)

        ' The order document receives the year directly and is disposed once its Using block ends,
        ' after AddDocument.
        Using bonCommandeChevillot As New Doc_BonCommandePorcsChevillot(1, annee)
            AddDocument(bonCommandeChevillot)
        End Using
    End Sub

#End Region


#Region "Propriétés"

    ''' <summary>
    ''' 42201 differs from the wild-boar group's 42202, although both return the same TypeDocument.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 42201
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Porcs - Bon de commande fabricant - Chevillot"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.BonCommandeFabricant
        End Get
    End Property

    Public Overrides ReadOnly Property Annees As AnneeCollection
        Get
            ' Lists only 2013, whereas the wild-boar order group lists 2014.
            Return Annee.GetAnnees(2013)
        End Get
    End Property

    Public Overrides ReadOnly Property HasReedition As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ShowInList As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CodeOrganisme As String
        Get
            Return Elevage.FenbeLorGlobals.ServiceElevageCara
        End Get
    End Property

#End Region

End Class

End Namespace
