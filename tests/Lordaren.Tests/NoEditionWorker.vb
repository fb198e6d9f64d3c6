Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers

''' <summary>The screens print and open invoices through this worker; nothing here prints.</summary>
Friend NotInheritable Class NoEditionWorker
    Implements IEditionFactureUIWorker
    Public ReadOnly Property Publipostage As IBasePublipostage Implements IEditionFactureUIWorker.Publipostage
        Get
            Return Nothing
        End Get
    End Property
    Public Sub LoadPublipostageLettreAnomalie(fact As Facture, an As Annee) Implements IEditionFactureUIWorker.LoadPublipostageLettreAnomalie
    End Sub
    Public Sub LoadPublipostageDetailTitre(fact As Facture, an As Annee) Implements IEditionFactureUIWorker.LoadPublipostageDetailTitre
    End Sub
    Public Sub ResetPublipostage() Implements IEditionFactureUIWorker.ResetPublipostage
    End Sub
    Public Sub AjouterElement(fact As Facture) Implements IEditionFactureUIWorker.AjouterElement
    End Sub
    Public Sub Print() Implements IEditionFactureUIWorker.Print
    End Sub
End Class
