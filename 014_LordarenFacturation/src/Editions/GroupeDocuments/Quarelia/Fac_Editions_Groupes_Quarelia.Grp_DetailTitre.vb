' Defines a group holding one Doc_DetailTitre document on GrpBaseFacture. The constructor adds it
' for any year. The overrides give the model code, the title, the DetailTitre document type, the
' years 2009 to 2013, reissue allowed and ShowInList False.
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Documents

Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_DetailTitre
        Inherits GrpBaseFacture

#Region "Constructeur"

        Public Sub New(ByVal annee As Annee)
            MyBase.New(annee)

            ' As in the returned-cheque group, the document takes only the leading 1 and no year,
            ' so the group's content does not change across the years it covers.
            Using doc As New Documents.Quarelia.Doc_DetailTitre(1)
                AddDocument(doc)
            End Using
        End Sub

#End Region

#Region "Informations"

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 29102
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
                Return Annee.GetAnnees(2009, 2013)
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList As Boolean
            Get
                ' This returns False, which matches the title's note that the group is for the
                ' service's own use.
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return Elevage.QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

#End Region

    End Class
End Namespace
