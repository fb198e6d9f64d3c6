' Publishes the cheque-return letter for invoices (Objets.Facture) through the single-group
' mailing base, using a GrpCourrierRenvoiCheque built for the chosen year. Invoices are added or
' removed one at a time, or found again from their edition history. The response-tracking and
' reminder members pass straight to the base class's internal routines. The class adds no rules of
' its own beyond mapping a history entry to its invoice.
Imports Lordaren.Facturation.Editions.GroupeDocuments.DalteRio

Namespace Editions.Publipostages.DalteRio
Public NotInheritable Class LettreRenvoiCheque
    Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Objets.Facture)
    Implements GallaTor.Objets.Editions.IEditionPonctuelle(Of Objets.Facture)
    Implements GallaTor.Objets.Editions.ISuiviReponse
    Implements GallaTor.Objets.Editions.IEditionRelance

    <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> _
    Public Sub New()
        ' Chains to the year constructor with a fixed Annee of 1950, so even this overload ends up
        ' with a document group.
        Me.New(New GallaTor.Objets.References.Annee(1950))
    End Sub

    Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
        ' The base class receives a new GrpCourrierRenvoiCheque for the given year as its one
        ' document group.
        MyBase.New(New GrpCourrierRenvoiCheque(annee))
    End Sub

    ''' <summary>
    ''' A null edit raises ArgumentNullException. Any other edit must be an EditHistoFact, or CType
    ''' throws InvalidCastException. The entity is that entry's LinkedFacture.
    ''' </summary>
    Protected Overrides Function LoadEntity(ByVal edit As GallaTor.Objets.Editions.IEditHisto) As Objets.Facture
        If (edit Is Nothing) Then Throw New ArgumentNullException("edit")
        Return CType(edit, EditHistoFact).LinkedFacture
    End Function

    Protected Overrides ReadOnly Property AllowChooseDocuments() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Sub AjouterElement(ByVal entity As Objets.Facture) Implements GallaTor.Objets.Editions.IEditionPonctuelle(Of Objets.Facture).AjouterElement
        Me.InternalAjouterElement(entity)
    End Sub

    ''' <summary>
    ''' Adds no filter of its own; validity is decided entirely by the base check.
    ''' </summary>
    Protected Overrides Function CheckElementValidity(ByVal entity As Objets.Facture) As Boolean
        Return MyBase.CheckElementValidity(entity)
    End Function

    Public Sub SupprimerElement(ByVal entity As Objets.Facture) Implements GallaTor.Objets.Editions.IEditionPonctuelle(Of Objets.Facture).SupprimerElement
        Me.InternalSupprimerElement(entity)
    End Sub

    ''' <summary>
    ''' The response code is passed unchanged to the base recording routine.
    ''' </summary>
    Public Sub EnregistreReponse(ByVal codeReponse As String) Implements GallaTor.Objets.Editions.ISuiviReponse.EnregistreReponse
        Me.InternalEnregistreReponse(codeReponse)
    End Sub

    Public Sub RechercheNonReponse(ByVal dept As GallaTor.Objets.References.Departement) Implements GallaTor.Objets.Editions.ISuiviReponse.RechercheNonReponse
        Me.InternalFacturationRechercheNonReponse(dept)
    End Sub

    ''' <summary>
    ''' Both limits go unchanged to the base invoicing reminder search, which does the selection.
    ''' </summary>
    Public Sub RechercheRelance(ByVal maxRecords As Integer, ByVal nbJoursDernierEnvoi As Integer) Implements GallaTor.Objets.Editions.IEditionRelance.RechercheRelance
        Me.InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
    End Sub

    Public Sub AjouterElementRelance(ByVal edit As GallaTor.Objets.Editions.BaseEditHisto) Implements GallaTor.Objets.Editions.IEditionRelance.AjouterElementRelance
        Me.InternalAjouterElementRelance(edit)
    End Sub

    Public Sub SupprimerElementRelance(ByVal edit As GallaTor.Objets.Editions.BaseEditHisto) Implements GallaTor.Objets.Editions.IEditionRelance.SupprimerElementRelance
        Me.InternalSupprimerElementRelance(edit)
    End Sub
End Class
End Namespace
