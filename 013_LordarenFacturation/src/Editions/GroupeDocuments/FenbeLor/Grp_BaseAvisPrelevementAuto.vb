' Provides the shared base for the direct-debit notice groups. Its constructor adds the same four
' one-copy documents for every derived group, and it fixes years from 2013, reprinting, hidden
' listing, organisme and the AvisPrelevement type. Derived classes add only a model code and a
' title.
Imports GallaTor.Objets.References
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets


Namespace Editions.GroupeDocuments.FenbeLor
    Friend MustInherit Class Grp_BaseAvisPrelevementAuto : Inherits GrpBaseFacture

        ''' <summary>
        ''' Documents are added in this order: the SEPA switchover letter, the SEPA start letter,
        ''' the notice for the year, and the remittance notice for the year. Only the last two
        ''' receive the year.
        ''' </summary>
        Protected Sub New(annee As Annee)
            MyBase.New(annee)
            Using myDoc As New Documents.FenbeLor.Doc_LettreBasculementSEPA(1)
                MyBase.AddDocument(myDoc)
            End Using
            Using myDoc2 As New Documents.FenbeLor.Doc_LettreDemarrageSEPA(1)
                MyBase.AddDocument(myDoc2)
            End Using
            Using doc As New Documents.FenbeLor.Doc_AvisPrelevementAutoFenbeLor(1, annee)
                MyBase.AddDocument(doc)
            End Using
            Using docInfoPaCA As New Documents.FenbeLor.Doc_AvisPrelevementAuto_RemiseFenbeLor(1, annee)
                MyBase.AddDocument(docInfoPaCA)
            End Using
        End Sub

        ''' <summary>
        ''' Only a start year is given, so every derived group is available from 2013 onward.
        ''' </summary>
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
                Return FenbeLorGlobals.ServiceElevageCara
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.AvisPrelevement
            End Get
        End Property
    End Class
End Namespace
