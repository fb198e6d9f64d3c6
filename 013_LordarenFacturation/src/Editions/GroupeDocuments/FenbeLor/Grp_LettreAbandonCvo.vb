' Builds the information-letter group about the C.V.O transfer. The constructor adds the letter
' and then the matching contribution-call document, each given the year. The properties return
' fixed values, with 2013 as the only listed year. The group derives from GrpBaseFacture even
' though it carries a contribution-call document.
Imports System.ComponentModel
Imports Lordaren.Facturation.Editions.Documents.FenbeLor
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor


<Localizable(False)>
Friend NotInheritable Class Grp_LettreAbandonCvo
    Inherits GrpBaseFacture

    Public Sub New(annee As Annee)
        MyBase.New(annee)

        ' The letter is added first and disposed when its Using block ends.
        Using LettreAbandonCvo As New Doc_LettreAbandonCvo(1, annee)
            AddDocument(LettreAbandonCvo)
        End Using

        ' This call document is given the same year as the letter, so both documents of one group
        ' always refer to a single year.
        Using appelCotis As New Doc_AppelCotisationTransfertDetteCvoFenbeLor(1, annee)
            AddDocument(appelCotis)
        End Using
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 49107
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Lettre d'information - Transfert C.V.O à l'A.T.M"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.LettreAbandonCvo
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
