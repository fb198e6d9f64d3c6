' Holds RefTpsTravailJour entities read in one pass from the stored procedure
' ref.sp_getcol_CL_TPS_TRAVAIL_JOUR_All. Both Load overloads go through InternalLoad. It attaches
' the optional progress handler to the data worker and the collection, reads the table, fills the
' collection, then detaches the handler. The constructors are private, so instances come only from
' the shared factory functions.
Imports System.Runtime.Serialization
Imports GallaTor.Data.SqlServer
Imports Lordaren.Elevage.Data

Namespace Elevage.Objets.ControlePerfLait

#Region "Collection"

	<Serializable()>
	Public NotInheritable Class RefTpsTravailJourCollection
		Inherits BaseEdeUpdatableDataEntityCollection(Of RefTpsTravailJour)

#Region "Constructeurs"

		Private Sub New()
		End Sub

		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical()>
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#End Region

#Region "Création d'instance"

		Public Shared Shadows Function NewInstance() As RefTpsTravailJourCollection
			Return New RefTpsTravailJourCollection()
		End Function

		''' <summary>
		''' Wraps a sequence the caller already has instead of querying the database; an empty
		''' instance is created first and then initialized from the sequence.
		''' </summary>
		Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of RefTpsTravailJour)) As RefTpsTravailJourCollection
			Dim objReturn As RefTpsTravailJourCollection = NewInstance()
			objReturn.InitializeCollection(queryResult)

			Return objReturn

		End Function

		Public Shared Shadows Function Load() As RefTpsTravailJourCollection
			Return InternalLoad(Nothing)
		End Function

		Public Shared Shadows Function Load(ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As RefTpsTravailJourCollection
			Return InternalLoad(handler)
		End Function

		Private Shared Function InternalLoad(handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As RefTpsTravailJourCollection
			Dim dataWorker As EdeDataWorker = EdeDataWorker.NewInstance()
			Dim objReturn As RefTpsTravailJourCollection = NewInstance()

			ConnectDataProcessingEvents(objReturn, dataWorker, handler)

			Dim dTable As DataTable = dataWorker.GetDataTable(handler, CommandType.StoredProcedure, "ref.sp_getcol_CL_TPS_TRAVAIL_JOUR_All")

			' A missing table gives Nothing rather than an empty collection, so every caller of
			' Load must test the result for Nothing.
			If dTable Is Nothing Then
				objReturn = Nothing
			Else
				objReturn.Fill(True, dTable)
			End If

			DisconnectDataProcessingEvents(objReturn, dataWorker, handler)

			Return objReturn
		End Function

#End Region

	End Class

#End Region

End Namespace
