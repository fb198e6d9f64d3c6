Imports System.Diagnostics.CodeAnalysis
Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets
Imports Microsoft.Data.SqlClient

Namespace Objets

	''' <summary>Cette classe contient les EcheancePrelAuto's chargés de la DB.</summary>
	<Serializable()>
	Public NotInheritable Class EcheancePrelAutoCollection : Inherits BaseUpdatableDataEntityCollection(Of EcheancePrelAuto)

		''' <summary>Constructeur par defaut, marque private pour un mauvais usage de la class.</summary>
		Private Sub New()
		End Sub

		''' <summary>Obtient l'instance par defaut du worker permettant la mise à jour des données contenu par cet EcheancePrelAuto.</summary>
		Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
			Get
				' Each read calls NewInstance again, so every access returns a new worker rather
				' than a cached one.
				Return InterServicesDataWorker.NewInstance
			End Get
		End Property

		''' <summary>Constructeur spécial pour la serialisation.</summary>
		''' <param name="info">L'objet <see cref="SerializationInfo"/> qui contient l'information sérialisée associée avec cet EcheancePrelAutoCollection.</param>
		''' <param name="context">L'objet <see cref="StreamingContext"/> qui contient la source et la destination contextuelle associée avec cet EcheancePrelAutoCollection.</param>
		''' <remarks>Attention, le mécanisme de serialisation binaire de .net ne fonctionne pas correctement lorsque l'objet contient une réference
		''' sur lui même ou que deux attributs font reférance sur la même instance. Pour les objets simples s'est à nous d'implementer ISerializable pour palier à ce problème.</remarks>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			' Binary deserialization calls this constructor. Without it, the state written by
			' GetObjectData cannot be rebuilt and deserialization throws.
			MyBase.New(info, context)
		End Sub

		''' <summary>Cette procedure permet de serializer les informations de cet EcheancePrelAutoCollection.</summary>
		''' <param name="info">L'information qui doit être serializée.</param>
		''' <param name="context">Information contextuelle du flux.</param>
		''' <remarks>Attention, utiliser une methode Friend pour la serialisation de l'objet ne marchera pas, il faut que se soit une methode public.</remarks>
		<SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>Retourne une instance vide de cet EcheancePrelAutoCollection.</summary>
		Public Overloads Shared Function NewInstance() As EcheancePrelAutoCollection
			' The parameterless constructor is private, so this is the only way to get an empty
			' collection from outside the class.
			Return New EcheancePrelAutoCollection
		End Function

		''' <summary>Retourne une instance initialisée avec un <see cref="IEnumerable(Of EcheancePrelAuto)"/>.</summary>
		Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EcheancePrelAuto)) As EcheancePrelAutoCollection
			Dim collection As EcheancePrelAutoCollection = NewInstance()
			collection.InitializeCollection(queryResult)
			Return collection
		End Function

		''' <summary>Cette procedure permet de charger tous les EcheancePrelAuto contenu dans la DB. Attention, de par son appelation ("All"), elle ne fonctionne qu'avec des données de petite taille.</summary>
		Public Overloads Shared Function Load() As EcheancePrelAutoCollection
			' No progress handler is passed, so nothing is notified during the load.
			Return LoadAll(Nothing)
		End Function
		''' <summary>Cette procedure permet de charger tous les EcheancePrelAuto contenu dans la DB. Attention, de par son appelation ("All"), elle ne fonctionne qu'avec des données de petite taille.</summary>
		''' <param name="handler">Evénement utilisé lors de la progression du chargement des données.</param>
		Public Overloads Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EcheancePrelAutoCollection
			Return LoadAll(handler)
		End Function

		''' <summary>Cette procedure permet de charger tous les EcheancePrelAuto de la DB d'après une date limite.</summary>
		''' <param name="dtDebut">DateTime: Date début.</param>
		''' <param name="dtFin">DateTime: Date fin.</param>
		Public Overloads Shared Function Load(ByVal dtDebut As Date, ByVal dtFin As Date) As EcheancePrelAutoCollection
			' No progress handler is passed, so nothing is notified during the load.
			Return LoadDt(dtDebut, dtFin, Nothing)
		End Function
		''' <summary>Cette procedure permet de charger tous les EcheancePrelAuto de la DB d'après une date limite.</summary>
		''' <param name="dtDebut">DateTime: Date début.</param>
		''' <param name="dtFin">DateTime: Date fin.</param>
		''' <param name="handler">Evénement utilisé lors de la progression du chargement des données.</param>
		Public Overloads Shared Function Load(ByVal dtDebut As Date, ByVal dtFin As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EcheancePrelAutoCollection
			Return LoadDt(dtDebut, dtFin, handler)
		End Function

		''' <summary>Loads all data from the DB.</summary>
		Private Overloads Shared Function LoadAll(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EcheancePrelAutoCollection

			' Get databases
			Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
			Dim collection As EcheancePrelAutoCollection = NewInstance()
			' Events are connected before the query, so progress raised by GetDataTable can reach
			' the handler. The handler may be Nothing.
			ConnectDataProcessingEvents(collection, worker, handler)

			' Get the DataTable
			Dim tblData As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_PREL_AUTO_ECHEANCE_All")
			' Pour décharger la mémoire
			If tblData Is Nothing Then
				' When no table comes back, the caller receives Nothing, not an empty collection.
				' Callers must test for Nothing before using the result.
				collection = Nothing
			Else
				' Fill the collection
				collection.Fill(True, False, tblData)
			End If

			' Disconnection comes after the fill, so the handler stays attached for the whole
			' load.
			DisconnectDataProcessingEvents(collection, worker, handler)
			Return collection

		End Function
		''' <summary>Loads all data from the DB.</summary>
		Private Overloads Shared Function LoadDt(ByVal dtDebut As Date, ByVal dtFin As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EcheancePrelAutoCollection

			' Get databases
			Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
			Dim collection As EcheancePrelAutoCollection = NewInstance()
			ConnectDataProcessingEvents(collection, worker, handler)

			' Get the DataTable
			Dim params() As SqlParameter = New SqlParameter() {New SqlParameter("@DtDeb", dtDebut), _
														 New SqlParameter("@DtFin", dtFin)}
			' The parameter names must match those declared by the stored procedure. Both dates
			' are passed as given, with no check that the start precedes the end.
			Dim tblData As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_PREL_AUTO_ECHEANCE_Periode", params)
			' Pour décharger la mémoire
			If tblData Is Nothing Then
				' When no table comes back, the caller receives Nothing, not an empty collection.
				collection = Nothing
			Else
				' Fill the collection
				collection.Fill(True, False, tblData)
			End If

			DisconnectDataProcessingEvents(collection, worker, handler)
			Return collection

		End Function

	End Class

End Namespace
