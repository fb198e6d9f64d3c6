Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Elevage

Namespace Editions.GroupeDocuments.FenbeLor

    ''' <summary>
    ''' Représente le groupe de working-documents de type 'Reçu' - LordaRen (FenbeLor).
    ''' </summary>
    Friend MustInherit Class Grp_BaseRecu : Inherits GrpBaseFacture

        ''' <summary>
        ''' Initialise une nouvelle instance de <see cref="Grp_BaseRecu"/>.
        ''' </summary> 
        Protected Sub New(annee As Annee)
            MyBase.New(annee)
            ' The receipt group holds a single document: one copy of Doc_Recu.
            Using myDoc As New Documents.FenbeLor.Doc_Recu(1)
                MyBase.AddDocument(myDoc)
            End Using
        End Sub

        ''' <summary>
        ''' Représente la liste des années d'utilisation du modèle de document (actuellement annee >= 2013).
        ''' </summary>
        Public Overrides ReadOnly Property Annees() As GallaTor.Objets.References.AnneeCollection
            Get
                ' The group is offered for every year from 2013 onward.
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
                ' The group is not shown in the document list.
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
                ' This type is shared by every receipt group deriving from this base.
                Return TypeDocEdit.Recu
            End Get
        End Property
    End Class

End Namespace
