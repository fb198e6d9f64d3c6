' Supplies the base loader with the concrete Krypton forms for editing an invoice, an order or a
' contribution, through three factory overrides. Each form is built from the entity to edit and
' the UI worker the base passes in.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Commandes
Imports Lordaren.Facturation.Winforms.Krypton.Forms.GestionCotisation

Namespace Facturation.Winforms.Krypton.Forms.CompteTiers
    Public NotInheritable Class ElevageMajFormLoader
        Inherits BaseMajFormLoader

        ''' <summary>
        ''' The worker goes straight to the base loader, and this class keeps no state of its own.
        ''' </summary>
        Public Sub New(factureUIWorker As IEditionFactureUIWorker)
            MyBase.New(factureUIWorker)
        End Sub

        Protected Overrides Function InternalNewMajFacture(fact As Facture, factureUIWorker As IEditionFactureUIWorker) As IMajFactureForm
            ' The form is returned as IMajFactureForm, so callers of the base loader see only that
            ' contract.
            Return New Lordaren.Facturation.Winforms.Krypton.Forms.MajFacture(fact, factureUIWorker)
        End Function

        Protected Overrides Function InternalNewMajCommandeForm(cde As Commande, factureUIWorker As IEditionFactureUIWorker) As IMajCommandeForm
            Return New MajCommande(cde, factureUIWorker)
        End Function

        Protected Overrides Function InternalNewMajCotisationForm(cot As Cotisation, factureUIWorker As IEditionFactureUIWorker) As IMajCotisationForm
            Return New MajCotisation(cot, factureUIWorker)
        End Function
    End Class
End Namespace
