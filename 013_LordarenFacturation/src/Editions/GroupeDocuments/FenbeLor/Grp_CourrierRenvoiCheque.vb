' Defines the edition group for the cheque-return letter. The constructor adds one document that
' takes no year. The overridden properties give the group's code, title, document type, single
' 2013 year list, flags and organism.
Imports System.ComponentModel
Imports Lordaren.Facturation.Editions.Documents.FenbeLor
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor

''' <summary>
''' Groupe pour les envois de courrier de renvoi de chèque.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_CourrierRenvoiCheque
    Inherits GrpBaseFacture

    Public Sub New(annee As Annee)
        MyBase.New(annee)

        ' The document is built with only the argument 1, so the year passed to the constructor
        ' reaches only the base class. The document is disposed when the Using block ends.
        Using courrierRenvoiCheque As New Doc_Lettre_Renvoi_ChequeFenbeLor(1)
            AddDocument(courrierRenvoiCheque)
        End Using
    End Sub

    ''' <summary>
    ''' This group derives from GrpBaseFacture rather than GrpBaseCotisation, and its code sits next
    ''' to the 49102 used by Grp_DetailTitre.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 49103
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Org. Exemple - Courrier Renvoi Chèque"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.RenvoiCheque
        End Get
    End Property

    Public Overrides ReadOnly Property Annees As AnneeCollection
        Get
            Return Annee.GetAnnees(2013)
        End Get
    End Property

    Public Overrides ReadOnly Property HasReedition As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Returns False, like the other single-document facture groups, whereas the contribution call
    ''' groups return True.
    ''' </summary>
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

End Class

End Namespace
