Imports System.Runtime.Serialization
Imports Lordaren.Progs.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports Microsoft.Data.SqlClient

Namespace Lordaren.Progs.Objets.Security
	''' <summary>
	''' Collection de type de droits.
	''' </summary>
	<Serializable()> _
	Public NotInheritable Class TypeDroitCollection
		Inherits BaseProgsUpdatableDataEntityCollection(Of TypeDroit)

#Region " Constructeurs "

		''' <summary>
		''' Crée une nouvelle instance de la classe TypeDroitCollection
		''' </summary>
		Private Sub New()
			' Private so that instances come only from the NewInstance factories and the Load
			' methods.
			MyBase.New()
		End Sub

		''' <summary>
		''' Constructeur de désérialisation.
		''' </summary>
		''' <param name="info">Objet SerializationInfo transportant les informations nécessaires à la désérialisation de l'objet.</param>
		''' <param name="context">Objet StreamingContext représentant le contexte de désérialisation de l'objet.</param>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			' Needed to rebuild a serialized collection. The serialization runtime calls it by
			' reflection, so it works while private.
			MyBase.New(info, context)
		End Sub

#End Region

#Region " Sérialisation "

		''' <summary>
		''' Effectue la sérialisation de l'objet courant.
		''' </summary>
		''' <param name="info">Objet SerializationInfo représentant les informations nécessaires à la sérialisation de l'objet.</param>
		''' <param name="context">Objet StreamingContext représentant le contexte de sérialisation de l'objet.</param>
		<System.Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			' The class declares no fields, so the base writes all the state. Any field added here
			' must also be written here and read back in the deserialization constructor.
			MyBase.GetObjectData(info, context)
			' Rien à faire
		End Sub

#End Region

#Region " Fabrique "

		''' <summary>
		''' Retourne une nouvelle instance de la classe <see cref="TypeDroitCollection">TypeDroitCollection</see>.
		''' </summary>
		Public Overloads Shared Function NewInstance() As TypeDroitCollection
			Return New TypeDroitCollection()
		End Function

		''' <summary>
		''' Retourne une nouvelle instance de la classe <see cref="TypeDroitCollection">TypeDroitCollection</see>
		''' contenant les droits dont le critère de recherche est donné.
		''' </summary>
		''' <param name="queryResult">Résultat de recherche.</param>
		''' <exception cref="ArgumentNullException"><paramref name="queryResult" /> est null.</exception>
		Public Overloads Shared Function NewInstance(ByVal queryResult As IEnumerable(Of TypeDroit)) As TypeDroitCollection
			' Starts from an empty collection, so the result holds only the items of queryResult.
			Dim res As TypeDroitCollection = NewInstance()
			res.InitializeCollection(queryResult)
			Return res
		End Function

#End Region

#Region " Méthodes "

		''' <summary>Génère la liste de tous les types de droits (de la base de données) proposés par l'application Progs.</summary>
		''' <returns>Une instance de <see cref="TypeDroitCollection"/> contenant l'ensemble des types de droits.</returns>
		Public Overloads Shared Function Load() As TypeDroitCollection
			' Loads every right type with no application filter and no event handler.
			Return InternalLoad(Nothing)
		End Function

		''' <summary>Génère la liste de tous les types de droits (de la base de données) proposés par l'application Progs.</summary>
		''' <param name="handler">Délégué traitant l'événement de chargement.</param>
		Public Overloads Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeDroitCollection
			Return InternalLoad(handler)
		End Function

		''' <summary>Génère la liste de tous les types de droits (de la base de données) concernant l'application spécifique donnée.</summary>
		''' <param name="app">Une instance valide de <see cref="LordarenApplication"/>.</param>
		''' <returns>Une instance de <see cref="TypeDroitCollection"/> contenant l'ensemble des types de droits pour l'application donnée.</returns>
		Public Overloads Shared Function Load(ByVal app As LordarenApplication) As TypeDroitCollection
			' Throws ArgumentNullException when app is Nothing, before any database access.
			Return InternalLoad(app, Nothing)
		End Function

		''' <summary>Génère la liste de tous les types de droits (de la base de données) concernant l'application spécifique donnée.</summary>
		''' <param name="app">Une instance valide de <see cref="LordarenApplication"/>.</param>
		''' <param name="handler">Délégué traitant l'événement de chargement.</param>
		''' <returns>Une instance de <see cref="TypeDroitCollection"/> contenant l'ensemble des types de droits pour l'application donnée.</returns>
		Public Overloads Shared Function Load(ByVal app As LordarenApplication, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeDroitCollection
			Return InternalLoad(app, handler)
		End Function

		''' <summary>Génère la liste de tous les types de droits disponibles pour l'attribution à un profil de droit.</summary>
		''' <param name="prof">Une instance valide de <see cref="Profil"/>.</param>
		''' <returns>Une instance de <see cref="TypeDroitCollection"/> contenant l'ensemble des types de droits pour l'application donnée.</returns>
		''' <exception cref="ArgumentNullException"><paramref name="prof"/> est null.</exception>
		Public Overloads Shared Function LoadDispoForProfil(ByVal prof As Profil) As TypeDroitCollection
			Return InternalLoadDispoForProfil(prof, Nothing)
		End Function

		''' <summary>Génère la liste de tous les types de droits disponibles pour l'attribution à un profil de droit.</summary>
		''' <param name="prof">Une instance valide de <see cref="Profil"/>.</param>
		''' <param name="handler">Délégué traitant l'événement de chargement.</param>
		''' <returns>Une instance de <see cref="TypeDroitCollection"/> contenant l'ensemble des types de droits pour l'application donnée.</returns>
		''' <exception cref="ArgumentNullException"><paramref name="prof"/> est null.</exception>
		Public Overloads Shared Function LoadDispoForProfil(ByVal prof As Profil, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeDroitCollection
			Return InternalLoadDispoForProfil(prof, handler)
		End Function

#Region " Private "

		Private Overloads Shared Function InternalLoad(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeDroitCollection
			' A new worker is created for each call, so nothing is shared between loads.
			Dim worker As ProgsDataWorker = ProgsDataWorker.NewInstance()
			Dim res As TypeDroitCollection = NewInstance()

			' The events are connected before the query and disconnected after the fill. A handler
			' wired here is therefore in place for the whole load.
			ConnectDataProcessingEvents(res, worker, handler)
			Dim table As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_TYPEDROITS_All")
			' A Nothing table yields Nothing rather than an empty collection, so callers must test
			' the result.
			If table Is Nothing Then
				res = Nothing
			Else
				res.Fill(True, table)
			End If
			DisconnectDataProcessingEvents(res, worker, handler)

			Return res
		End Function

		Private Overloads Shared Function InternalLoad(ByVal app As LordarenApplication, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeDroitCollection
			If app Is Nothing Then
				Throw New ArgumentNullException("app")
			End If

			Dim worker As ProgsDataWorker = ProgsDataWorker.NewInstance()
			Dim res As TypeDroitCollection = NewInstance()

			ConnectDataProcessingEvents(res, worker, handler)
			' The application is sent by its IdApplication under the parameter name
			' @CdApplication.
			Dim args() As SqlParameter = {New SqlParameter("@CdApplication", app.IdApplication)}
			Dim table As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_TYPEDROITS_CdApplication", args)
			If table Is Nothing Then
				res = Nothing
			Else
				res.Fill(True, table)
			End If
			DisconnectDataProcessingEvents(res, worker, handler)

			Return res
		End Function

		''' <summary>
		''' Same steps as InternalLoad. A Nothing profile throws before any database access, and a
		''' missing table gives Nothing.
		''' </summary>
		Private Overloads Shared Function InternalLoadDispoForProfil(ByVal prof As Profil, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TypeDroitCollection
			If prof Is Nothing Then
				Throw New ArgumentNullException("prof")
			End If

			Dim worker As ProgsDataWorker = ProgsDataWorker.NewInstance()
			Dim res As TypeDroitCollection = NewInstance()

			ConnectDataProcessingEvents(res, worker, handler)
			' The application code comes from the profile itself, not from a separately chosen
			' application.
			Dim args() As SqlParameter = {New SqlParameter("@CdProfil", prof.IdProfil), _
				New SqlParameter("@CdApplication", prof.CodeApplication)}
			Dim table As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "progs.sp_getcol_AUTH_TYPEDROITS_DisponibleProfil", args)
			If table Is Nothing Then
				res = Nothing
			Else
				res.Fill(True, table)
			End If
			DisconnectDataProcessingEvents(res, worker, handler)

			Return res
		End Function

#End Region

#End Region

	End Class
End Namespace
