Imports System.Reflection
Imports System.Windows.Forms
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms.Krypton
Imports Lordaren.Progs.Objets.Security

''' <summary>
''' The invoicing requests, order batches and cattle movements check screens that GestIpg's menu opens, up to their
''' first call to a server.
''' </summary>
<Collection("MajIC")>
Public Class InvoicingScreensTests

    Private Shared Sub WithUser(action As Action)
        WinformsKryptonTests.AsUser(MenuDeadEndsTests.RegisteredLordarenUser(), action)
    End Sub

    ''' <summary>The requests screen builds its list and request control, whose first act is to read a setting from the server.</summary>
    <Fact>
    Public Sub InvoicingRequestsScreenBuildsUntilItsFirstCallToAServer()
        WithUser(Sub()
                     Try
                         Using frm As New Forms.Compta.GestDemFact(New NoEditionWorker())
                         End Using
                     Catch ex As Exception When ReachedServer(ex)
                         ' The request control has read DEMFACT_FORCE_EXPORT.
                     End Try
                 End Sub)
    End Sub

    ''' <summary>The screen takes the batch modified in its control to the database, and tells the user when the batch is refused.</summary>
    <Fact>
    Public Sub OrderBatchesScreenSavesTheBatchModifiedInItsControl()
        Dim shown = MessagesShown(
            Sub()
                WithUser(Sub()
                             Using frm As New Forms.Commandes.LotCommandes(New NoEditionWorker())
                                 Dim ctl As Controls.CtlMajLotCde = DirectCast(frm.Controls.Find("Ctl_MajLotCde", True).Single(), Controls.CtlMajLotCde)
                                 ' The control hands over its working copy as its "Modifier" button does; this one has no category.
                                 Dim raise As MethodInfo = GetType(Controls.CtlMajLotCde).GetMethod("OnLotCdeUpdated", BindingFlags.Instance Or BindingFlags.NonPublic)
                                 raise.Invoke(ctl, {New LotCdeUpdatedEventArgs(New LotCde With {.Annee = New Annee(2024)}, ActionRealiseSurObjet.Modification, True)})
                             End Using
                         End Sub)
            End Sub)
        Assert.Equal(2, shown.Count)
        Assert.EndsWith("La catégorie de lot de commande n'est pas définie !", shown(0))
        Assert.StartsWith("Erreur lors de l'enregistrement du lot !", shown(1))
    End Sub

    ''' <summary>The movements check screen opens and loads its campaigns and species, stopping at its first call to a server.</summary>
    <Fact>
    Public Sub CattleMovementsCheckScreenOpensUntilItsFirstCallToAServer()
        WithUser(Sub()
                     Try
                         Using frm As New Lordaren.Facturation.Winforms.Krypton.Forms.GestionCotisation.VerifCotisationMvtBovin(New NoEditionWorker())
                             frm.Show()
                         End Using
                     Catch ex As Exception When ReachedServer(ex)
                         ' The species or fee types come from the server.
                     End Try
                 End Sub)
    End Sub

End Class
