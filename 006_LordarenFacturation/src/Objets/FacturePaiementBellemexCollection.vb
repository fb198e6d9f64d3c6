Imports Microsoft.Data.SqlClient
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.InterServices.Objets

Imports Lordaren.Facturation.Core.FactureExtensions
Imports Lordaren.Facturation.Core.ConditionsLocalesExtensions

Namespace Objets
	''' <summary>
	''' Invoices of the Bellemex query, loaded either for a year, organisme and prestation, or for a
	''' comptabilite.
	''' </summary>
	<Serializable()> _
	Public NotInheritable Class FacturePaiementBellemexCollection
		Inherits BaseUpdatableDataEntityCollection(Of FacturePaiementBellemex)

#Region " Constructeurs "

		Private Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' A new data worker is created each time this property is read.
		''' </summary>
		Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
			Get
				Return InterServices.Data.InterServicesDataWorker.NewInstance()
			End Get
		End Property

		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical()> Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		Public Shared Function NewInstance() As FacturePaiementBellemexCollection
			Return New FacturePaiementBellemexCollection
		End Function

		Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of FacturePaiementBellemex)) As FacturePaiementBellemexCollection
			Dim obj As FacturePaiementBellemexCollection = NewInstance()
			obj.InitializeCollection(queryResult)
			Return obj
		End Function

#End Region

#Region " Partie Chargement "

		''' <summary>
		''' Charge la liste des factures d'un organisme
		''' </summary>
		''' <param name="an">L'année de facturation</param>
		''' <param name="orga">L'organisme courant</param>
		''' <param name="paye">Indique si les factures sont payées oue non</param>
		''' <param name="prest">La prestation</param>
		''' <returns>FacturePaiementBellemexCollection</returns>
		''' <remarks></remarks>
		Public Shared Function Load(ByVal an As Annee, ByVal orga As Organisme, ByVal paye As TriState, ByVal prest As Prestation) As FacturePaiementBellemexCollection
			Return Load_Query(an, orga, paye, prest, Nothing)
		End Function

		''' <summary>
		''' Charge la liste des factures d'un organisme
		''' </summary>
		''' <param name="an">L'année de facturation</param>
		''' <param name="orga">L'organisme courant</param>
		''' <param name="paye">Indique si les factures sont payées oue non</param>
		''' <param name="prest">La prestation</param>
		''' <param name="handler">Le handler qui gère les erreurs de traitements</param>
		''' <returns>FacturePaiementBellemexCollection</returns>
		''' <remarks></remarks>
		Public Shared Function Load(ByVal an As Annee, ByVal orga As Organisme, ByVal paye As TriState, ByVal prest As Prestation, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FacturePaiementBellemexCollection
			Return Load_Query(an, orga, paye, prest, handler)
		End Function

		''' <summary>
		''' Charge la liste des factures d'un organisme
		''' </summary>
		''' <param name="compta">La comptabilite</param>
		''' <param name="paye">Indique si les factures sont payées oue non</param>
		''' <returns>FacturePaiementBellemexCollection</returns>
		''' <remarks></remarks>
		Public Shared Function LoadTitres(ByVal compta As Comptabilite, ByVal paye As TriState) As FacturePaiementBellemexCollection
			Return Load_Query(compta, paye, Nothing)
		End Function

		''' <summary>
		''' Charge la liste des factures d'un organisme
		''' </summary>
		''' <param name="compta">La comptabilite</param>
		''' <param name="paye">Indique si les factures sont payées oue non</param>
		''' <param name="handler">Le handler qui gère les erreurs de traitements</param>
		''' <returns>FacturePaiementBellemexCollection</returns>
		''' <remarks></remarks>
		Public Shared Function LoadTitres(ByVal compta As Comptabilite, ByVal paye As TriState, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FacturePaiementBellemexCollection
			Return Load_Query(compta, paye, handler)
		End Function

		''' <summary>
		''' Returns Nothing when the query gives no DataTable. an and orga are required; prest is
		''' passed on unchecked.
		''' </summary>
		Private Shared Function Load_Query(ByVal an As Annee, ByVal orga As Organisme, ByVal paye As TriState, ByVal prest As Prestation, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FacturePaiementBellemexCollection
			If an Is Nothing Then Throw New ArgumentNullException("an")
			If orga Is Nothing Then Throw New ArgumentNullException("orga")

			Dim dw As Lordaren.InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance()
			Dim result As FacturePaiementBellemexCollection = NewInstance()
			' Connected before the query so that handler gets the processing events raised while
			' loading.
			ConnectDataProcessingEvents(result, dw, handler)

			' paye is a TriState: True, False or UseDefault, passed unchanged to the query.
			Dim dt As DataTable = FactureCollection.LoadFactBellemexQueryDataTable(an, orga, paye, prest, dw, handler)
			If dt Is Nothing Then
				result = Nothing
			Else
				result.Fill(True, False, dt)
			End If

			DisconnectDataProcessingEvents(result, dw, handler)
			Return result
		End Function

		''' <summary>
		''' Same contract as the other overload, with compta as the only required filter.
		''' </summary>
		Private Shared Function Load_Query(ByVal compta As Comptabilite, ByVal paye As TriState, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As FacturePaiementBellemexCollection
			If compta Is Nothing Then Throw New ArgumentNullException("compta")

			Dim dw As Lordaren.InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance()
			Dim result As FacturePaiementBellemexCollection = NewInstance()
			ConnectDataProcessingEvents(result, dw, handler)

			Dim dt As DataTable = FactureCollection.LoadFactBellemexQueryDataTable(compta, paye, dw, handler)
			If dt Is Nothing Then
				result = Nothing
			Else
				result.Fill(True, False, dt)
			End If

			DisconnectDataProcessingEvents(result, dw, handler)
			Return result
		End Function

#End Region

	End Class
End Namespace
