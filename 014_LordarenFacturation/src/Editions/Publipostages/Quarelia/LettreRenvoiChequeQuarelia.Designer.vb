Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets

Namespace Editions.Publipostages.Quarelia
	Public Class LettreRenvoiChequeQuarelia
		Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
		Implements IEditionPonctuelle(Of Facture), ISuiviReponse, IEditionRelance


#Region " METHODES PUBLIQUES "
		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(ByVal annee As Annee)
			MyBase.New(New Editions.GroupeDocuments.Quarelia.Grp_CourrierRenvoiCheque(annee))
		End Sub

		''' <summary>The same letter printed with another organisation's group (GdsQuarelia).</summary>
		Protected Sub New(ByVal groupe As Editions.GroupeDocuments.FacturationBaseGroupeDocument(Of Facture))
			MyBase.New(groupe)
		End Sub
#End Region

#Region " DECLARATIONS "
		Protected Overrides Function LoadEntity(ByVal edit As IEditHisto) As Facture
			If edit Is Nothing Then Throw New ArgumentNullException("edit")
			Return CType(edit, EditHistoFact).LinkedFacture
		End Function

		Protected Overrides ReadOnly Property AllowChooseDocuments() As Boolean
			Get
				Return True
			End Get
		End Property

#End Region

#Region " INTERFACE IEditHisto"
		Public Sub AjouterElement(ByVal entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
			MyBase.InternalAjouterElement(entity)
		End Sub

		Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
			Return MyBase.CheckElementValidity(entity)
		End Function

		Public Sub SupprimerElement(ByVal entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
			MyBase.InternalSupprimerElement(entity)
		End Sub
#End Region

#Region " INTERFACE ISuiviRéponse"
		Public Sub EnregistreReponse(ByVal codeReponse As String) Implements ISuiviReponse.EnregistreReponse
			MyBase.InternalEnregistreReponse(codeReponse)
		End Sub

		Public Sub RechercheNonReponse(ByVal dept As Departement) Implements ISuiviReponse.RechercheNonReponse
			MyBase.InternalFacturationRechercheNonReponse(dept)
		End Sub
#End Region

#Region " INTERFACE IEditionRelance"
        Public Sub RechercheRelance(ByVal maxRecords As Integer, ByVal nbJoursDernierEnvoi As Integer) Implements IEditionRelance.RechercheRelance
            MyBase.InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        Public Sub AjouterElementRelance(ByVal edit As BaseEditHisto) Implements IEditionRelance.AjouterElementRelance
            MyBase.InternalAjouterElementRelance(edit)
        End Sub

        Public Sub SupprimerElementRelance(ByVal edit As BaseEditHisto) Implements IEditionRelance.SupprimerElementRelance
            MyBase.InternalSupprimerElementRelance(edit)
        End Sub
#End Region

	End Class
End Namespace
