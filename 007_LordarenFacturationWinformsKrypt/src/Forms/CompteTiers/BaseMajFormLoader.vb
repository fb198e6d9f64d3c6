' Builds edit forms for a Facture, Commande or Cotisation, leaving the concrete form types to
' subclasses. Each public method hands its argument and the worker stored at construction to a
' matching protected abstract method. The constructor rejects a null worker, so subclasses always
' receive a non-null one.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers

Namespace Forms.CompteTiers
Public MustInherit Class BaseMajFormLoader

    ''' <summary>
    ''' Set only in the constructor and passed to all three form kinds.
    ''' </summary>
    Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

    Public Function NewMajFactureForm(ByVal vFact As VisuFacture) As IMajFactureForm
        ' A null VisuFacture returns Nothing without reaching the subclass.
        If vFact Is Nothing Then Return Nothing
        Return InternalNewMajFacture(vFact.Facture, _FactureUIWorker)
    End Function

    ''' <summary>
    ''' Unlike the VisuFacture overload, this one does no null check and passes fact on unchanged.
    ''' </summary>
    Public Function NewMajFactureForm(ByVal fact As Facture) As IMajFactureForm
        Return InternalNewMajFacture(fact, _FactureUIWorker)
    End Function

    Protected MustOverride Function InternalNewMajFacture(ByVal fact As Facture, ByVal factureUIWorker As IEditionFactureUIWorker) As IMajFactureForm

    Public Function NewMajCommandeForm(ByVal cde As Commande) As IMajCommandeForm
        Return InternalNewMajCommandeForm(cde, _FactureUIWorker)
    End Function

    Protected MustOverride Function InternalNewMajCommandeForm(ByVal cde As Commande, ByVal factureUIWorker As IEditionFactureUIWorker) As IMajCommandeForm

    Public Function NewMajCotisationForm(ByVal cot As Cotisation) As IMajCotisationForm
        Return InternalNewMajCotisationForm(cot, _FactureUIWorker)
    End Function

    Protected MustOverride Function InternalNewMajCotisationForm(ByVal cot As Cotisation, ByVal factureUIWorker As IEditionFactureUIWorker) As IMajCotisationForm

    Protected Sub New(ByVal factureUIWorker As IEditionFactureUIWorker)
        If factureUIWorker Is Nothing Then Throw New ArgumentNullException(NameOf(factureUIWorker))
        _FactureUIWorker = factureUIWorker
    End Sub

End Class
End Namespace
