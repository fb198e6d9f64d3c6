' Holds a collection of ATM bordereaux read for one organisme and one accounting year. Both public
' Load overloads go through Load_Bord. It checks its arguments, creates a data worker and connects
' the optional processing handler. It then runs the stored procedure, fills the collection from
' the returned table and disconnects the events. The constructors are private, so instances come
' only from the NewInstance factories or Load. Saving goes through the worker returned by
' UpdateDataWorker.
Imports System.Runtime.Serialization
Imports Lordaren.InterServices.Data
Imports Lordaren.Core.Objets
Imports GallaTor.Objets
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports System.ComponentModel
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports Lordaren.Elections.Objets
Imports GallaTor.Objets.References

Namespace Objets
	''' <summary>Représente la collection de Bordereau ATM</summary>
	<Serializable()> _
	Public NotInheritable Class BordereauAtmCollection
		Inherits BaseUpdatableDataEntityCollection(Of Facturation.Objets.BordereauAtm)

#Region " Constructeurs "

		''' <summary>
		''' Private, so callers must use NewInstance or Load.
		''' </summary>
		Private Sub New()
			MyBase.New()
		End Sub

#End Region

#Region " Serialisation binaire "

		''' <summary>
		''' Binary deserialization constructor; all state is restored by the base collection.
		''' </summary>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#End Region

#Region " Implémentations par défauts "

		''' <summary>Create a new collection</summary>
		Public Shared Shadows Function NewInstance() As Facturation.Objets.BordereauAtmCollection
			Return New Facturation.Objets.BordereauAtmCollection()
		End Function

		''' <summary>Create a new collection from query result</summary>
		Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of Facturation.Objets.BordereauAtm)) As Facturation.Objets.BordereauAtmCollection
			' Builds an empty collection first, then lets the base class add the query results.
			Dim oColl As Facturation.Objets.BordereauAtmCollection = BordereauAtmCollection.NewInstance()
			oColl.InitializeCollection(queryResult)
			Return oColl
		End Function

#End Region

#Region " Chargements "

		''' <summary>Charge la liste des bordereaux ATM</summary>
		''' <param name="orga">Organisme des bordereaux à charger</param>
		''' <param name="anneeCompta">Année de comptabilité</param>
		Public Shared Overloads Function Load(ByVal anneeCompta As GallaTor.Objets.References.Annee, _
		 ByVal orga As Lordaren.InterServices.Objets.Organisme) As Facturation.Objets.BordereauAtmCollection
			' Same load with no handler for processing events.
			Return Load_Bord(anneeCompta, orga, Nothing)
		End Function

		Public Shared Overloads Function Load(ByVal anneeCompta As GallaTor.Objets.References.Annee, _
		 ByVal orga As Lordaren.InterServices.Objets.Organisme, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
		 As Facturation.Objets.BordereauAtmCollection
			Return Load_Bord(anneeCompta, orga, handler)
		End Function

		''' <summary>Charge une collection de bordereaux ATM</summary>
		Private Shared Function Load_Bord(ByVal anneeCompta As GallaTor.Objets.References.Annee, ByVal orga As Lordaren.InterServices.Objets.Organisme, _
				handler As EventHandler(Of DataProcessingEventArgs)) As Facturation.Objets.BordereauAtmCollection
			' Both arguments are checked before any worker is created or any query is run.
			If anneeCompta Is Nothing Then Throw New System.ArgumentNullException("anneeCompta")
			If orga Is Nothing Then Throw New System.ArgumentNullException("orga")
			Dim idw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim oColl As Facturation.Objets.BordereauAtmCollection = Facturation.Objets.BordereauAtmCollection.NewInstance()
			' Events are connected before the query runs and disconnected after Fill, so the
			' handler covers both the read and the filling of the collection.
			ConnectDataProcessingEvents(oColl, idw, handler)
			' The organisme id and the two-digit form of the year are the only filters sent to the
			' stored procedure.
			Dim dt As DataTable = idw.GetDataTable(handler, CommandType.StoredProcedure, _
					"dbo.sp_getcol_FAC_BORDEREAU_ATM", _
					New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
					New SqlParameter("@AnneeCompta", anneeCompta.Notation2Chiffres))
			' When the worker returns no table, the method returns Nothing rather than an empty
			' collection, so callers must test the result.
			If dt Is Nothing Then
				oColl = Nothing
			Else
				oColl.Fill(True, False, dt)
			End If
			DisconnectDataProcessingEvents(oColl, idw, handler)
			Return oColl
		End Function

#End Region

#Region " BaseUpdatableDataEntityCollection "

		Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
			Get
				' Each read of this property creates a new worker instance.
				Return InterServicesDataWorker.NewInstance()
			End Get
		End Property

#End Region

	End Class

End Namespace
