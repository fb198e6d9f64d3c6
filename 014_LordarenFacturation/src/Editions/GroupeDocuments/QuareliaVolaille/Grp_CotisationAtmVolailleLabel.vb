' Defines the poultry ATM Label fee call group, with model code 30102. It holds at most one fee
' call, built on the Label model, and its Annees property lists only 2010.
Imports Lordaren.Elevage
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.QuareliaVolaille
Friend NotInheritable Class Grp_CotisationAtmVolailleLabel
    Inherits GrpBaseCotisation

    Public Sub New(annee As Annee)
        MyBase.New(annee)

        ' Any year other than 2010 leaves the group empty. The single document is made with 1 as
        ' its first argument and is disposed at End Using, right after AddDocument.
        If annee = 2010 Then
            Using doc As New Documents.QuareliaVolaille.Doc_AppelCotisationCotisationAtmVolaille(1, annee, NumeroModeleDocument.AppelCotisationLabel)
                Me.AddDocument(doc)
            End Using
        End If
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 30102
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Volailles - Cotisation ATM Label"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.AppelCotisationVolaille
        End Get
    End Property

    Public Overrides ReadOnly Property Annees As AnneeCollection
        Get
            ' Passing 2010 as both bounds limits the offered years to 2010 alone.
            Return Annee.GetAnnees(2010, 2010)
        End Get
    End Property

    Public Overrides ReadOnly Property HasReedition As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ShowInList As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CodeOrganisme As String
        Get
            Return QuareliaGlobals.QuareliaVolaille
        End Get
    End Property
End Class
End Namespace
