' Defines the reminder variant of the poultry ATM Chair group. Its constructor, model code 30101,
' years and other properties are the same as in Grp_CotisationAtmVolailleChair; only the title
' differs.
Imports Lordaren.Elevage
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.QuareliaVolaille
Friend NotInheritable Class Grp_CotisationAtmVolailleChair_Rappel
    Inherits GrpBaseCotisation

    Public Sub New(annee As Annee)
        MyBase.New(annee)

        ' Only 2010 gets a document: the same Chair-model fee call as the non-reminder group, with
        ' 1 as its first argument. Any other year leaves the group empty.
        If annee = 2010 Then
            Using doc As New Documents.QuareliaVolaille.Doc_AppelCotisationCotisationAtmVolaille(1, annee, NumeroModeleDocument.AppelCotisationChair)
                Me.AddDocument(doc)
            End Using
        End If
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 30101
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Volailles - Cotisation ATM Chair - Rappel"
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
