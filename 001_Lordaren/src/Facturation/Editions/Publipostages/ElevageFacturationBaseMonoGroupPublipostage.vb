' Two abstract generic publishing-run bases for livestock invoicing, each passing fixed edition
' interface types to a shared billing base. The single-group one hands its one group on with one
' interface type. The yearly one hands on the year with two interface types.
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports GallaTor.Extensions

Namespace Facturation.Editions.Publipostages
    Public MustInherit Class ElevageFacturationBaseMonoGroupPublipostage(Of TEntity As DataEntity)

        Inherits FacturationBaseMonoGroupPublipostage(Of TEntity)

#Region "Méthodes"
        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="uniqueGroup">Groupe unique du publipostage.</param>
        Protected Sub New(ByVal uniqueGroup As FacturationBaseGroupeDocument(Of TEntity))
            ' IEditionMasseElevage is always passed here, so subclasses cannot choose another
            ' edition interface.
            MyBase.New(uniqueGroup, GetType(Elevage.Editions.IEditionMasseElevage))
        End Sub

#End Region

    End Class

    Public MustInherit Class ElevageFacturationBasePublipostage(Of TEntity As DataEntity)
        Inherits FacturationBasePublipostage(Of TEntity)

#Region "Méthodes"
        ''' <summary>
        ''' Constructeur
        ''' </summary>
        ''' <param name="annee">Année de facturation.</param>
        Protected Sub New(annee As GallaTor.Objets.References.Annee)
            ' Passes both the livestock edition type and the livestock contribution edition type
            ' alongside the year.
            MyBase.New(annee, GetType(Elevage.Editions.IEditionMasseElevage), GetType(Facturation.Editions.IEditionMasseCotisationElevage))

        End Sub

#End Region

    End Class

End Namespace
