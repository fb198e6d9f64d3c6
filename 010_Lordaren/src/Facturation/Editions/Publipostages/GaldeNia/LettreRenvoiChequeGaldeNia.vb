Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.GaldeNia
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Objets

Namespace Facturation.Editions.Publipostages.GaldeNia

    ''' <summary>
    ''' Cheque return letter of an invoice, with the follow-up of the answers and the reminders.
    ''' </summary>
    Public NotInheritable Class LettreRenvoiChequeGaldeNia
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture), ISuiviReponse, IEditionRelance

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            ' Chains to the year overload with a fixed year. The Obsolete attribute warns at every
            ' direct call.
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(annee As Annee)
            ' The GrpCourrierRenvoiCheque constructor adds both letter documents, the order letter
            ' first.
            MyBase.New(New GrpCourrierRenvoiCheque(annee))
        End Sub

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException(NameOf(edit))
            ' DirectCast throws when the history entry is not an EditHistoFact. The invoice it
            ' links becomes the element again.
            Return DirectCast(edit, EditHistoFact).LinkedFacture
        End Function

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' No CheckElementValidity override exists here, so added invoices meet only the base's own
        ''' validity rules.
        ''' </summary>
        Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            InternalAjouterElement(entity)
        End Sub

        Public Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            InternalSupprimerElement(entity)
        End Sub

        ''' <summary>
        ''' Answer tracking: the response code goes unchanged to the base, which records it.
        ''' </summary>
        Public Sub EnregistreReponse(codeReponse As String) Implements ISuiviReponse.EnregistreReponse
            InternalEnregistreReponse(codeReponse)
        End Sub

        Public Sub RechercheNonReponse(dept As Departement) Implements ISuiviReponse.RechercheNonReponse
            ' Uses the facturation-specific base search for letters that got no answer, restricted
            ' to the given department.
            InternalFacturationRechercheNonReponse(dept)
        End Sub

        Public Sub RechercheRelance(maxRecords As Integer, nbJoursDernierEnvoi As Integer) Implements IEditionRelance.RechercheRelance
            ' Both limits go unchanged to the base's facturation reminder search.
            InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        Public Sub AjouterElementRelance(edit As BaseEditHisto) Implements IEditionRelance.AjouterElementRelance
            ' Reminder elements are history entries (BaseEditHisto), not invoices as in
            ' AjouterElement.
            InternalAjouterElementRelance(edit)
        End Sub

        Public Sub SupprimerElementRelance(edit As BaseEditHisto) Implements IEditionRelance.SupprimerElementRelance
            ' Mirrors AjouterElementRelance and removes a history entry from the reminder run.
            InternalSupprimerElementRelance(edit)
        End Sub

    End Class

End Namespace
