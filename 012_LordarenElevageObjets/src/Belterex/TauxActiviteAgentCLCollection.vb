#Region " Imports "

Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security
Imports System.Security.Permissions

#End Region

Namespace Belterex

#Region " TauxActiviteAgentCLCollection "

	''' <summary>Collection permettant de gérer des taux d'activité des agents</summary>
	<Serializable()>
	Public NotInheritable Class TauxActiviteAgentCLCollection
		Inherits BaseDataEntityCollection(Of TauxActiviteAgentCL)

#Region " Constructors "

		''' <summary>
		''' The constructor is private, so instances come only from NewInstance or from the Load
		''' overloads.
		''' </summary>
		Private Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' Serialization needs this constructor to rebuild the collection; the base class reads all
		''' the state.
		''' </summary>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

#End Region

		''' <summary>Méthode surchargée pour recup associés</summary>
		<SecurityCritical()>
		<SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)>
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			' Nothing is added to the base data, because this class declares no fields of its own.
			MyBase.GetObjectData(info, context)
		End Sub

#Region " NewInstance "

		''' <summary>
		''' Create a new instance of a collection object.
		''' </summary>
		''' <returns>A new instance of this collection object.</returns>
		''' <remarks>
		''' This function creates a new instance of this collection object.
		''' </remarks>
		<Global.System.Security.Permissions.PermissionSetAttribute(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
		Public Shared Shadows Function NewInstance() As TauxActiviteAgentCLCollection

			Return New TauxActiviteAgentCLCollection()

		End Function

		''' <summary>
		''' Create a new instance of a collection object.
		''' </summary>
		''' <param name="queryResult">An IEnumerable(of T) to load into the collection.</param>
		''' <returns>A new instance of this collection object.</returns>
		''' <remarks>
		''' This function creates a new instance of this collection object and
		''' initializes it with the given query result.
		''' </remarks>
		<Global.System.Security.Permissions.PermissionSetAttribute(Global.System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
		Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of TauxActiviteAgentCL)) As TauxActiviteAgentCLCollection

			Dim col As TauxActiviteAgentCLCollection
			' Built through NewInstance so that both factory overloads create the collection the
			' same way.
			col = NewInstance()
			col.InitializeCollection(queryResult)
			Return col

		End Function

#End Region

#Region " Load "

		''' <summary>Chargement de la collection</summary>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Public Shared Function Load() As TauxActiviteAgentCLCollection

			' Passing Nothing as the handler loads without reporting progress.
			Return InternalLoad(Nothing)

		End Function

		''' <summary>Chargement de la collection</summary>
		''' <param name="handler"></param>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TauxActiviteAgentCLCollection

			Return InternalLoad(handler)

		End Function

		''' <summary>Chargement de la collection</summary>
		''' <param name="numOcl"></param>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Public Shared Function Load(ByVal numOcl As String) As TauxActiviteAgentCLCollection

			Return InternalLoad(numOcl, Nothing)

		End Function

		''' <summary>Chargement de la collection</summary>
		''' <param name="numOcl"></param>
		''' <param name="handler"></param>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Public Shared Function Load(ByVal numOcl As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TauxActiviteAgentCLCollection

			Return InternalLoad(numOcl, handler)

		End Function

		''' <summary>Chargement de la collection</summary>
		''' <param name="numOcl"></param>
		''' <param name="dtRech"></param>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Public Shared Function Load(ByVal numOcl As String, ByVal dtRech As Date) As TauxActiviteAgentCLCollection

			Return InternalLoad(numOcl, dtRech, Nothing)

		End Function

		''' <summary>Chargement de la collection</summary>
		''' <param name="numOcl"></param>
		''' <param name="dtRech"></param>
		''' <param name="handler"></param>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Public Shared Function Load(ByVal numOcl As String, ByVal dtRech As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TauxActiviteAgentCLCollection

			Return InternalLoad(numOcl, dtRech, handler)

		End Function

		''' <summary>Chargement de la collection</summary>
		''' <param name="controleur"></param>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Public Shared Function Load(ByVal controleur As Secteur) As TauxActiviteAgentCLCollection

			' InternalLoad reads controleur.NumeroControleur without a check, so the null test
			' must stay in each public overload that takes a Secteur.
			If (controleur Is Nothing) Then
				Throw New ArgumentNullException("controleur")
			End If

			Return InternalLoad(controleur, Nothing)

		End Function

		''' <summary>Chargement de la collection</summary>
		''' <param name="controleur"></param>
		''' <param name="handler"></param>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Public Shared Function Load(ByVal controleur As Secteur, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TauxActiviteAgentCLCollection

			If (controleur Is Nothing) Then
				Throw New ArgumentNullException("controleur")
			End If

			Return InternalLoad(controleur, handler)

		End Function

		''' <summary>
		''' Tout charger
		''' </summary>
		''' <param name="handler">Event Handler</param>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Private Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TauxActiviteAgentCLCollection

			Dim wkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
			Dim objectToLoad As TauxActiviteAgentCLCollection = NewInstance()

			' Events are linked before GetDataTable so that progress raised while the procedure
			' runs reaches the handler.
			ConnectDataProcessingEvents(objectToLoad, wkr, handler)

			Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_CL_RFTXACTI_All")

			' A missing table gives back Nothing, not an empty collection, so every Load overload
			' can return Nothing and callers must test for it.
			If (dt Is Nothing) Then
				objectToLoad = Nothing
			Else
				objectToLoad.Fill(True, dt)
			End If

			' This runs on every path that returns, so the events linked before the query are
			' unlinked before the caller gets the result.
			DisconnectDataProcessingEvents(objectToLoad, wkr, handler)

			Return objectToLoad

		End Function

		''' <summary>Charger par numéro de structure</summary>
		''' <param name="numOcl">Numéro de la structure</param>
		''' <param name="handler">Event Handler</param>
		''' <returns></returns>
		Private Shared Function InternalLoad(ByVal numOcl As String, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TauxActiviteAgentCLCollection

			Dim wkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
			Dim objectToLoad As TauxActiviteAgentCLCollection = NewInstance()

			ConnectDataProcessingEvents(objectToLoad, wkr, handler)

			' numOcl is passed as given, with no check for Nothing or an empty string.
			Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_CL_RFTXACTI_Ocl", New SqlParameter("@NUMOCL", numOcl))

			If (dt Is Nothing) Then
				objectToLoad = Nothing
			Else
				objectToLoad.Fill(True, dt)
			End If

			' Same unlinking step as in the load of all rows; it runs whether or not a table came
			' back.
			DisconnectDataProcessingEvents(objectToLoad, wkr, handler)

			Return objectToLoad

		End Function

		''' <summary>Charger par numéro de structure et date</summary>
		''' <param name="numOcl">Numéro de la structure</param>
		''' <param name="dtRech">Date de calcul du taux</param>
		''' <param name="handler">Event Handler</param>
		''' <returns></returns>
		Private Shared Function InternalLoad(ByVal numOcl As String, ByVal dtRech As Date, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TauxActiviteAgentCLCollection

			Dim wkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
			Dim objectToLoad As TauxActiviteAgentCLCollection = NewInstance()

			ConnectDataProcessingEvents(objectToLoad, wkr, handler)

			' The parameter type is inferred from the Date value, so the procedure receives a date
			' and time, not a string.
			Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_CL_RFTXACTI_OclDtRech",
												   New SqlParameter("@NUMOCL", numOcl),
												   New SqlParameter("@DtRech", dtRech))

			If (dt Is Nothing) Then
				objectToLoad = Nothing
			Else
				objectToLoad.Fill(True, dt)
			End If

			' Same unlinking step; it runs whether or not a table came back.
			DisconnectDataProcessingEvents(objectToLoad, wkr, handler)

			Return objectToLoad

		End Function

		''' <summary>
		''' Charger par numéro de contrôleur
		''' </summary>
		''' <param name="controleur">Contrôleur</param>
		''' <param name="handler">Event Handler</param>
		''' <returns>TauxActiviteAgentCLCollection</returns>
		Private Shared Function InternalLoad(ByVal controleur As Secteur, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TauxActiviteAgentCLCollection

			Dim wkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
			Dim objectToLoad As TauxActiviteAgentCLCollection = NewInstance()

			ConnectDataProcessingEvents(objectToLoad, wkr, handler)

			' The inspector is matched by NumeroControleur alone; no other member of the Secteur
			' is sent to the procedure.
			Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_CL_RFTXACTI_Agent", New SqlParameter("@NAGENT", controleur.NumeroControleur))

			If (dt Is Nothing) Then
				objectToLoad = Nothing
			Else
				objectToLoad.Fill(True, dt)
			End If

			' Same unlinking step; it runs whether or not a table came back.
			DisconnectDataProcessingEvents(objectToLoad, wkr, handler)

			Return objectToLoad

		End Function

#End Region

	End Class

#End Region

End Namespace
