' Pairs the C.V.O transfer information letter with a matching call document on GrpBaseFacture.
' Both documents are added for every year in one fixed order, with the letter first. The overrides
' set the model code, title, type, years 2009 to 2012, reissue allowed and hidden from the list.
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Documents

Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_LettreAbandonCvo
        Inherits GrpBaseFacture

#Region "Constructeur"

        Public Sub New(ByVal annee As Annee)
            MyBase.New(annee)


            ' The letter comes from the FenbeLor documents and the call from the Quarelia ones.
            ' Both receive the year, and each is disposed at its End Using once it has been added.
            Using doc As New Documents.FenbeLor.Doc_LettreAbandonCvo(1, annee)
                AddDocument(doc)
            End Using
            Using doc As New Documents.Quarelia.Doc_AppelCotisationTransfertDetteCvoQuarelia(1, annee)
                AddDocument(doc)
            End Using

        End Sub

#End Region

#Region "Informations"

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 29107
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
                ' The range ends at 2012, one year earlier than the returned-cheque and
                ' DetailTitre groups.
                Return Annee.GetAnnees(2009, 2012)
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
                Return Elevage.QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property

#End Region

    End Class
End Namespace
