Imports Lordaren.Elevage.Editions.Publipostages
Imports Lordaren.Elevage.Objets.ManifElevage
Imports Lordaren.Elevage.Objets.ManifElevage.Exports

''' <summary>
''' Livestock shows (009). Every show object reads the EDE database (SQL Server) as soon as it is
''' made or loaded, so no show animal can be built here: the tests cover what the screens list
''' before any animal is chosen, the placard models and the exports, each made in full (groups,
''' documents, resources).
''' </summary>
Public Class ManifElevageTests

    ' The placard models are found by reflection, keyed by their model code: one per code from 1
    ' to 11, each printed for animals chosen one by one and shown with its sample image.
    <Fact>
    Public Sub EachPlacardModelIsOfferedOnceForOneOffPrintingWithItsSample()
        Dim panneaux As List(Of PanneauBovinBasePublipostage) = PanneauxtManifElevageCollection.NewInstance().ToList()

        Assert.Equal(Enumerable.Range(1, 11), panneaux.Select(Function(p) p.CodeModele))
        Assert.Equal("[Modèle 67] Panneaux variables en fonction de la race", panneaux(0).Titre)
        Assert.All(panneaux, Sub(p)
                                 Assert.True(p.CanEditPonctuelle)
                                 Assert.False(p.CanEditMasse OrElse p.CanEditRelance OrElse p.CanSuiviReponse)
                                 Assert.NotNull(p.ImageExemple)
                             End Sub)
    End Sub

    ' The exports are found by reflection and listed in the order of their id; each offers one
    ' format, marked by its image, and its save dialog proposes files of its own extension.
    <Fact>
    Public Sub EachExportIsListedInTheOrderOfItsIdWithItsFormatAndFileType()
        Dim exports As List(Of BaseExportManifElevage) = ExportManifElevageCollection.NewInstance().ToList()

        Assert.Equal(Enumerable.Range(1, 11), exports.Select(Function(e) CInt(e.IdExport)))
        Assert.All(exports, Sub(e)
                                Assert.Equal(1, {e.CanExportWord, e.CanExportExcel, e.CanExportOther}.Count(Function(b) b))
                                Assert.EndsWith("|*." & e.FileExtension, e.Filter)
                            End Sub)
        Dim palmares As BaseExportManifElevage = exports.Single(Function(e) e.IdExport = TypeExportManifestation.PalmaresWord67)
        Assert.True(palmares.CanExportWord)
        Assert.NotNull(palmares.CanExportWordImage)
    End Sub

End Class
