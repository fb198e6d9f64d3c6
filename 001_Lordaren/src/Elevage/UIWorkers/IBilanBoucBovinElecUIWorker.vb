' Contract for a UI worker that handles a mailing of electronic bovine tag reports. It exposes the
' typed publipostage, adds or removes report entities, selects all or none, and lists the items.
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.Statistiques


Namespace Elevage.UIWorkers

    Public Interface IBilanBoucBovinElecUIWorker

#Region " Propriétés "
        ReadOnly Property Publipostage() As BaseOfficeInteropPublipostage(Of BilanBoucBovinElec)

#End Region

#Region " Méthodes "
        Sub Ajouter(ByVal entity As BilanBoucBovinElec)
        Sub Supprimer(ByVal entity As BilanBoucBovinElec)
        Sub SelectAll()
        Sub SelectNone()

        ReadOnly Property Items() As IEntityCollection

#End Region

    End Interface

End Namespace
