' Assembles the annual ovine/caprine contribution call group. For a supported year the constructor
' adds a letter and then a contribution call built for that year. The overridden properties return
' a fixed code, title, document type, year list and flags. No document here takes the
' NumeroModeleDocument argument that the bovine reminder group passes.
Imports System.ComponentModel
Imports Lordaren.Facturation.Editions.Documents.FenbeLor
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor

''' <summary>
''' Groupe documents avec les appels de cotisation ovine. Ne s'applique qu'en 2013
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_CotisationOvineCaprine
    Inherits GrpBaseCotisation

    ''' <summary>
    ''' Crée une nouvelle instance de <see cref="Grp_CotisationOvineCaprine"/>.
    ''' </summary>
    ''' <param name="annee">Année des travaux</param>
    Public Sub New(ByVal annee As Annee)
        MyBase.New(annee)

        ' Years 2013 to 2015 get both documents. There is no Case Else, so any other year leaves
        ' the group with no document added and raises no exception, unlike the bovine reminder
        ' group.
        Select Case annee
            Case 2013, 2014, 2015
                Using CourrierCotisOvineCaprine As New Doc_Lettre_Cotis_OvineCaprine_FenbeLor(1, annee)
                    AddDocument(CourrierCotisOvineCaprine)
                End Using


                ' The call document is added after the letter and disposed when its Using block
                ' ends.
                Using appelCotis As New Doc_AppelCotisationFenbeLor(1, annee)
                    AddDocument(appelCotis)
                End Using
        End Select

    End Sub

    ''' <summary>
    ''' Returns 41103, the same value as Grp_CotisationOvineCaprine_Rappel, so CodeModele alone does
    ''' not distinguish the two groups.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 41103
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Ovins/Caprins - Appel Cotisation Annuelle"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.AppelCotisationOC
        End Get
    End Property

    Public Overrides ReadOnly Property Annees As AnneeCollection
        Get
            Return Annee.GetAnnees(2013, 2015)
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
            Return Elevage.FenbeLorGlobals.ServiceElevageCara
        End Get
    End Property

End Class


End Namespace
