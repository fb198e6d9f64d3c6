' Defines the edition group for the title detail. The constructor adds a single document and the
' overridden properties return fixed values, including a year list holding only 2013. It follows
' the same shape as the cheque-return group and shares its base class, organism and flags.
Imports System.ComponentModel
Imports Lordaren.Facturation.Editions.Documents.FenbeLor
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
''' <summary>
''' Groupe des détails titre.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_DetailTitre
    Inherits GrpBaseFacture

    Public Sub New(annee As Annee)
        MyBase.New(annee)

        ' Like the cheque-return letter, this document takes only the argument 1 and no year; it
        ' is disposed when its Using block ends.
        Using DetailTitre As New Doc_DetailTitre(1)
            AddDocument(DetailTitre)
        End Using
    End Sub

    ''' <summary>
    ''' 49102 is adjacent to the cheque-return group's 49103, so a new group in this family needs a
    ''' code not already taken.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 49102
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Detail facture suite titre (usage exclusif du service)"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.DetailTitre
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
