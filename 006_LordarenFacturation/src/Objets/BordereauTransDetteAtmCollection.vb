Imports Microsoft.Data.SqlClient

Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports Lordaren.Core.Objets
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Namespace Objets

	''' <summary>
	''' Représente une collection de bordereaux 'Transfert dette ATM'.
	''' </summary>
	<Serializable()>
	Public NotInheritable Class BordereauTransDetteAtmCollection
		Inherits BaseUpdatableDataEntityCollection(Of BordereauTransDetteAtm)

		''' <summary>
		''' Private so that collections are created only through NewInstance or the Load methods.
		''' </summary>
		Private Sub New()
			MyBase.New()
		End Sub

		''' <summary>
		''' A new worker is returned each time this property is read; the collection keeps no
		''' instance of its own.
		''' </summary>
		Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
			Get
				Return InterServicesDataWorker.NewInstance()
			End Get
		End Property

		''' <summary>
		''' Méthode appelée lors de la dé-sérialisation de l'objet
		''' </summary>
		''' <param name="info">Objet contenant les informations</param>
		''' <param name="context">Contexte de la sérialisation</param>
		''' <remarks>
		''' Utilisée lors de du constructeur New de la classe, utiliser la première méthode à cette classe
		''' </remarks>
		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
			ByVal context As System.Runtime.Serialization.StreamingContext)
			' Needed by the runtime serializer to rebuild the collection; kept private so only
			' deserialization reaches it.
			MyBase.New(info, context)
		End Sub

		''' <summary>
		''' Méthode appelée lors de la sérialisation de l'objet
		''' </summary>
		''' <param name="info">Objet contenant les informations</param>
		''' <param name="context">Contexte de la sérialisation</param>
		<Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
			ByVal context As System.Runtime.Serialization.StreamingContext)
			' Serialization is left entirely to the base; the collection adds no state of its own.
			MyBase.GetObjectData(info, context)
		End Sub

#Region " Membres partagés "
#Region " Méthodes 'New' "
		''' <summary>
		''' Crée une collection de 'Bordereau - Transfert de dette ATM'
		''' </summary>
		''' <returns>Une collection de 'Bordereau - Transfert de dette ATM'</returns>
		Public Shared Function NewInstance() As BordereauTransDetteAtmCollection
			Return New BordereauTransDetteAtmCollection
		End Function

		''' <summary>
		''' Crée une collection de 'Bordereau - Transfert de dette ATM'
		''' </summary>
		''' <param name="queryResult">Collection des identifiants</param>
		''' <returns>Une collection de 'Bordereau - Transfert de dette ATM'</returns>
		Public Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of BordereauTransDetteAtm)) As BordereauTransDetteAtmCollection
			' The items from queryResult go into a fresh collection through InitializeCollection,
			' never into an existing one.
			Dim result As BordereauTransDetteAtmCollection = NewInstance()
			result.InitializeCollection(queryResult)
			Return result
		End Function
#End Region

#Region " Méthodes 'Load' "
		''' <overloads>
		''' Charge la collection de bordereaux 'Transfert dette ATM' pour un organisme.
		''' </overloads>
		''' <summary>
		''' Charge la collection ordonnée des bordereaux 'Transfert dette ATM' pour un organisme.
		''' </summary>
		''' <param name="orga">L'organisme dont on veut charger la liste des bordereaux transferts dette ATM</param>
		''' <returns>
		''' La collection ordonnée des bordereaux 'Transfert dette ATM' pour l'organisme demandé (ou Nothing)
		''' </returns>
		''' <remarks>
		''' Appelle Load_Bord
		''' </remarks>
		Public Shared Function Load(ByVal orga As Organisme) As BordereauTransDetteAtmCollection
			' Passing Nothing means no handler is attached for this load.
			Return Load_Bord(orga, Nothing)
		End Function

		''' <summary>
		''' Charge la collection ordonnée des bordereaux 'Transfert dette ATM' pour un organisme.
		''' </summary>
		''' <param name="orga">L'organisme dont on veut charger la liste des bordereaux transferts dette ATM</param>
		''' <param name="handler">Le processus demandant le traitement des données</param>
		''' <returns>
		''' La collection ordonnée des bordereaux 'Transfert dette ATM' pour l'organisme demandé (ou Nothing)
		''' </returns>
		''' <remarks>
		''' Appelle Load_Bord
		''' </remarks>
		Public Shared Function Load(ByVal orga As Organisme, _
		 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BordereauTransDetteAtmCollection
			Return Load_Bord(orga, handler)
		End Function

		''' <overloads>
		''' Charge la collection de bordereaux 'Transfert dette ATM' pour un organisme et une année.
		''' </overloads>
		''' <summary>
		''' Charge la collection ordonnée des bordereaux 'Transfert dette ATM' pour un organisme et une année.
		''' </summary>
		''' <param name="orga">L'organisme dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="an">L'année dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <returns>La collection ordonnée des bordereaux 'Transfert dette ATM' pour l'orgamisme et l'année demandée (ou Nothing)</returns>
		''' <remarks>
		''' Appelle Load_Bord
		''' </remarks>
		Public Shared Function Load(ByVal orga As Organisme, ByVal an As Annee) As BordereauTransDetteAtmCollection
			' Same as the overload with a handler, but with no handler attached.
			Return Load_Bord(orga, an, Nothing)
		End Function

		''' <summary>
		''' Charge la collection ordonnée des bordereaux 'Transfert dette ATM' pour un organisme et une année.
		''' </summary>
		''' <param name="orga">L'organisme dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="an">L'année dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="handler">Le processus demandant le traitement des données</param>
		''' <returns>La collection ordonnée des bordereaux 'Transfert dette ATM' pour l'orgamisme et l'année demandée (ou Nothing)</returns>
		''' <remarks>
		''' Appelle Load_Bord
		''' </remarks>
		Public Shared Function Load(ByVal orga As Organisme, ByVal an As Annee, _
		 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BordereauTransDetteAtmCollection
			Return Load_Bord(orga, an, handler)
		End Function

		''' <summary>
		''' Charge la collection ordonnée des bordereaux 'Transfert dette ATM' pour une comptabilite et une année.
		''' </summary>
		''' <param name="compt">La comptabilite dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="an">L'année dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <returns>
		''' La collection ordonnée des bordereaux 'Transfert dette ATM' pour l'organisme et l'année demandée (ou Nothing)
		''' </returns>
		''' <remarks>
		''' Appelle Load_Bord
		''' </remarks>
		Public Shared Function Load(ByVal compt As Comptabilite, ByVal an As Annee) As BordereauTransDetteAtmCollection
			Return Load_Bord(compt, an, Nothing)
		End Function

		''' <summary>
		''' Charge la collection ordonnée des bordereaux 'Transfert dette ATM' pour une comptabilite et une année.
		''' </summary>
		''' <param name="compt">La comptabilite dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="an">L'année dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="handler">Le processus demandant le traitement des données</param>
		''' <returns>
		''' La collection ordonnée des bordereaux 'Transfert dette ATM' pour l'organisme et l'année demandée (ou Nothing)
		''' </returns>
		''' <remarks>
		''' Appelle Load_Bord
		''' </remarks>
		Public Shared Function Load(ByVal compt As Comptabilite, ByVal an As Annee, _
		 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BordereauTransDetteAtmCollection
			Return Load_Bord(compt, an, handler)
		End Function

		''' <summary>
		''' Charge la collection ordonnée des bordereaux 'Transfert dette ATM' pour un organisme.
		''' </summary>
		''' <param name="orga">L'organisme dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="handler">Le processus demandant le traitement des données</param>
		''' <returns>
		''' La collection ordonnée des bordereaux 'Transfert dette ATM' pour l'organisme demandé (ou Nothing)
		''' </returns>
		''' <remarks>
		''' Appelle les méthodes :
		''' - ConnectDataProcessingEvents
		''' - GetDataTable
		''' - DisconnectDataProcessingEvents
		''' </remarks>
		Private Shared Function Load_Bord(ByVal orga As Organisme, _
		 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BordereauTransDetteAtmCollection
			' Checked before any worker is created, so a missing organisation never reaches the
			' database.
			If (orga Is Nothing) Then
				Throw New ArgumentNullException("orga")
			End If

			Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim lst As BordereauTransDetteAtmCollection = NewInstance()
			' Connected before the query and the fill and disconnected after them, so the handler
			' stays linked only for this one load.
			ConnectDataProcessingEvents(lst, wrk, handler)

			' The only filter is the organisation id, so slips of every year are returned.
			Dim dt As DataTable = wrk.GetDataTable(handler, CommandType.StoredProcedure, _
			 "dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM", _
			 New SqlParameter("@CdOrganisme", orga.IdOrganisme))
			' When no table comes back the result is Nothing, not an empty collection, so callers
			' of every Load overload must test for Nothing.
			If (dt Is Nothing) Then
				lst = Nothing
			Else
				lst.Fill(True, False, dt)
			End If

			DisconnectDataProcessingEvents(lst, wrk, handler)
			Return lst
		End Function

		''' <summary>
		''' Charge la collection ordonnée des bordereaux 'Transfert dette ATM' pour un organisme et une année.
		''' </summary>
		''' <param name="orga">L'organisme dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="an">L'année dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="handler">Le processus demandant le traitement des données</param>
		''' <returns>La collection ordonnée des bordereaux 'Transfert dette ATM' pour l'orgamisme et l'année demandée (ou Nothing)</returns>
		''' <remarks>
		''' Appelle les méthodes :
		''' - ConnectDataProcessingEvents
		''' - GetDataTable
		''' - DisconnectDataProcessingEvents
		''' </remarks>
		Private Shared Function Load_Bord(ByVal orga As Organisme, ByVal an As Annee, _
		 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BordereauTransDetteAtmCollection
			If (orga Is Nothing) Then
				Throw New ArgumentNullException("orga")
			End If
			If (an Is Nothing) Then
				Throw New ArgumentNullException("an")
			End If

			Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim lst As BordereauTransDetteAtmCollection = NewInstance()
			ConnectDataProcessingEvents(lst, wrk, handler)

			' The year goes to the procedure as an.Notation2Chiffres, not as the Annee object
			' itself.
			Dim dt As DataTable = wrk.GetDataTable(handler, CommandType.StoredProcedure, _
			 "dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM_OrganismeAnnee", _
			 New SqlParameter("@CdOrganisme", orga.IdOrganisme), _
			 New SqlParameter("@AnneeCompta", an.Notation2Chiffres))
			If (dt Is Nothing) Then
				lst = Nothing
			Else
				lst.Fill(True, False, dt)
			End If

			DisconnectDataProcessingEvents(lst, wrk, handler)
			Return lst
		End Function

		''' <summary>
		''' Charge la collection ordonnée des bordereaux 'Transfert dette ATM' pour une comptabilite et une année.
		''' </summary>
		''' <param name="compt">La comptabilite dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="an">L'année dont on veut charger la liste des bordereaux 'Transfert dette ATM'</param>
		''' <param name="handler">Le processus demandant le traitement des données</param>
		''' <returns>
		''' La collection ordonnée des bordereaux 'Transfert dette ATM' pour l'organisme et l'année demandée (ou Nothing)
		''' </returns>
		''' <remarks>
		''' Appelle les méthodes :
		''' - ConnectDataProcessingEvents
		''' - GetDataTable
		''' - DisconnectDataProcessingEvents
		''' </remarks>
		Private Shared Function Load_Bord(ByVal compt As Comptabilite, ByVal an As Annee, _
		 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BordereauTransDetteAtmCollection
			If (compt Is Nothing) Then
				Throw New ArgumentNullException("compt")
			End If
			If (an Is Nothing) Then
				Throw New ArgumentNullException("an")
			End If

			Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim lst As BordereauTransDetteAtmCollection = NewInstance()
			ConnectDataProcessingEvents(lst, wrk, handler)

			' Same shape as the organisation-and-year load, but keyed on the accounting unit id.
			Dim dt As DataTable = wrk.GetDataTable(handler, CommandType.StoredProcedure, _
			 "dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM_ComptaAnnee", _
			 New SqlParameter("@CdComptabilite", compt.IdComptabilite), _
			 New SqlParameter("@AnneeCompta", an.Notation2Chiffres))
			' As in the other loads, a missing table gives Nothing rather than an empty
			' collection.
			If (dt Is Nothing) Then
				lst = Nothing
			Else
				lst.Fill(True, False, dt)
			End If

			DisconnectDataProcessingEvents(lst, wrk, handler)
			Return lst
		End Function
#End Region
#End Region

	End Class

	''' <summary>
	''' Représente les données d'un envoi ATM d'un bordereau 'Transfert da detter ATM',
	''' 'c'est-à-dire à une date donnée un utilisateur a envoyé le bordereau à l'ATM pour vérification.'
	''' </summary>
	<Serializable()>
	Public NotInheritable Class BordereauTransDetteAtmEnvoi
		Inherits BaseLordarenUpdatableDataEntity
		Implements ICopyable(Of BordereauTransDetteAtmEnvoi)

		''' <summary>
		''' Code du bordereau transfert de dette ATM de cet envoi ATM
		''' </summary>
		Private _CdBordereauTransDetteATM As Integer

		''' <summary>
		''' Le bordereau transfert de dette ATM de cet envoi ATM
		''' </summary>
		Private _BordereauTransDetteATM As BordereauTransDetteAtm

		''' <summary>
		''' Date d'envoi du bordereau
		''' </summary>
		Private _DtEnvoi As DateTime

		''' <summary>
		''' Nom de l'utilisateur qui a envoyé à l'ATM ce bordereau transfert de dette
		''' </summary>
		Private _UserEnvoi As String

		''' <summary>
		''' Instancie une nouvelle instance de la classe 'BordereauTransDetteAtmEnvoi'.
		''' </summary>
		''' <param name="bordTransDetteAtm">Bordereau 'Transfert dette ATM'</param>
		''' <param name="dtEnvoi">Date de l'envoi à l'ATM</param>
		''' <param name="userEnvoi">Utilisateur qui fait l'envoi à l'ATM</param>
		Public Sub New(ByVal bordTransDetteAtm As BordereauTransDetteAtm, ByVal dtEnvoi As DateTime, ByVal userEnvoi As String)
			' Same four rules as in the DataRow constructor; keep both lists aligned if one
			' changes.
			MyBase.New(RegleAutorisationEntite.Create, RegleAutorisationEntite.Update, _
			 RegleAutorisationEntite.Update, RegleAutorisationEntite.Update)

			If (bordTransDetteAtm Is Nothing) Then
				Throw New ArgumentNullException("bordTransDetteAtm")
			End If
			' DateTime.MinValue stands for "no date" here and in OnValidating. It is rejected even
			' though a DateTime can never be Nothing.
			If (dtEnvoi = DateTime.MinValue) Then
				Throw New ArgumentNullException("dtEnvoi")
			End If
			' Only Nothing is rejected here. An empty user name passes the constructor and is
			' refused later by OnValidating.
			If (userEnvoi Is Nothing) Then
				Throw New ArgumentNullException("userEnvoi")
			End If

			' The code and the object are stored together and must point at the same slip.
			_CdBordereauTransDetteATM = bordTransDetteAtm.IdBordereauTransDetteAtm
			_BordereauTransDetteATM = bordTransDetteAtm
			_DtEnvoi = dtEnvoi
			_UserEnvoi = userEnvoi
		End Sub

		''' <summary>
		''' Initialise une nouvelle instance de la classe 'BordereauTransDetteAtmEnvoi'
		''' par chargement à partir d'une ligne de la base de données
		''' </summary>
		''' <param name="dRow">Ligne de la base de données</param>
		''' <param name="rowPosition">Position de la ligne dans le datatable</param>
		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			' No field is set here; the row and its position go to the base.
			MyBase.New(RegleAutorisationEntite.Create, RegleAutorisationEntite.Update, _
			 RegleAutorisationEntite.Update, RegleAutorisationEntite.Update, _
			 dRow, rowPosition)
		End Sub

		''' <summary>
		''' Méthode appelée lors de la dé-sérialisation de l'objet
		''' </summary>
		''' <param name="info">Objet contenant les informations</param>
		''' <param name="context">Contexte de la sérialisation</param>
		''' <remarks>
		''' Utilisée lors de du constructeur New de la classe, utiliser la première méthode à cette classe
		''' </remarks>
		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
			ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

		''' <summary>
		''' Méthode appelée lors de la sérialisation de l'objet
		''' </summary>
		''' <param name="info">Objet contenant les informations</param>
		''' <param name="context">Contexte de la sérialisation</param>
		<Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
			ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Sérialise les données de la classe dans le flux du writer
		''' </summary>
		''' <param name="writer">Le writer contenant les informations de base</param>
		''' <param name='context'>Contexte propre à la classe de l'objet</param>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
			If (writer Is Nothing) Then
				Throw New ArgumentNullException("writer")
			End If

			' Base data comes first, then the four fields in a fixed order.
			' InternalDeserializeOwnedData must read them back in exactly this order and with
			' matching types.
			MyBase.InternalSerializeOwnedData(writer, context)
			writer.WriteOptimized(_CdBordereauTransDetteATM)
			' The whole slip is written as an object, not just its code, so a deserialized sending
			' carries its slip without a reload.
			writer.WriteObject(_BordereauTransDetteATM)
			writer.WriteOptimized(_DtEnvoi)
			writer.WriteOptimized(_UserEnvoi)
		End Sub

		''' <summary>
		''' Désérialise les données de l'élément (i.e. les propriétés de la classe)
		''' </summary>
		''' <param name="reader">'Reader' contenant les informations sérialisées</param>
		''' <param name='context'>Contexte propre à la classe de l'objet</param>
		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
			If (reader Is Nothing) Then
				Throw New ArgumentNullException("reader")
			End If

			' The reads mirror the writes: base, code, slip, date, user. A new field must be added
			' at the same position on both sides.
			MyBase.InternalDeserializeOwnedData(reader, context)
			With reader
				_CdBordereauTransDetteATM = .ReadOptimizedInt32()
				_BordereauTransDetteATM = CType(.ReadObject(), BordereauTransDetteAtm)
				_DtEnvoi = .ReadOptimizedDateTime()
				_UserEnvoi = .ReadOptimizedString()
			End With
		End Sub

		''' <summary>
		''' Copy itself : espère que toutes les propriétés sont bien 'accessibles'
		''' </summary>
		Public Function Copy() As BordereauTransDetteAtmEnvoi Implements ICopyable(Of BordereauTransDetteAtmEnvoi).Copy
			Return CType(CopyCore(), BordereauTransDetteAtmEnvoi)
		End Function

		Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
			Get
				' A reload goes back to the database using the current primary key.
				Return ReadData(IdBordereauTransDetteAtmEnvoi)
			End Get
		End Property

		Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
			Get
				' A new worker per access, as in the collections.
				Return InterServicesDataWorker.NewInstance()
			End Get
		End Property

		''' <summary>
		''' Remplit l'objet à partir d'une ligne de la base de données
		''' </summary>
		''' <param name="dRow">Ligne contenant les informations de l'objet</param>
		''' <param name="rowPosition">Position de la ligne dans une liste de lignes</param>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			If (dRow Is Nothing) Then
				Throw New ArgumentNullException("dRow")
			End If

			' The primary key is taken from IDBordTransDetteATMEnvoi;
			' IdBordereauTransDetteAtmEnvoi reads it back.
			SetObjectDatabasePrimaryKeyValue(CInt(dRow("IDBordTransDetteATMEnvoi")))
			_CdBordereauTransDetteATM = CInt(dRow("CdTransfertDetteAtm"))
			' BordereauTransDetteAtm.Load is called once per row, so filling a collection of n
			' sendings makes n further loads.
			_BordereauTransDetteATM = BordereauTransDetteAtm.Load(_CdBordereauTransDetteATM)
			' CDate throws on a DBNull date, so this column must hold a value.
			_DtEnvoi = CDate(dRow("DtEnvoi"))
			' ToString turns a DBNull user into an empty string, which OnValidating then refuses.
			_UserEnvoi = dRow("UserEnvoi").ToString()
		End Sub

		''' <summary>
		''' Enregistre cet envoi ATM ; la clé créée revient dans IdBordereauTransDetteAtmEnvoi.
		''' </summary>
		Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
			Dim pIdEnvoi As New SqlParameter("@IDBordTransDetteATMEnvoi", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, CObj(DBNull.Value), CObj(IdBordereauTransDetteAtmEnvoi))}
			Dim qr = ExecuteNonQuery(CommandType.StoredProcedure, "dbo.Action_FAC_TRANSFERT_DETTE_ATM_ENVOI",
			 New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
			 pIdEnvoi,
			 New SqlParameter("@CdTransfertDetteAtm", SqlDbType.Int) With {.Value = FillParameter(_CdBordereauTransDetteATM)},
			 New SqlParameter("@DtEnvoi", SqlDbType.DateTime) With {.Value = FillParameter(_DtEnvoi)},
			 New SqlParameter("@UserEnvoi", SqlDbType.VarChar, 50) With {.Value = FillParameter(_UserEnvoi)})
			Dim success As Boolean = ProcessEntityWithUpdateResults(qr)
			If (success AndAlso mode = ModeInsert AndAlso pIdEnvoi.Value IsNot Nothing AndAlso pIdEnvoi.Value IsNot DBNull.Value) Then
				SetObjectDatabasePrimaryKeyValue(CInt(pIdEnvoi.Value))
			End If
			Return success
		End Function

		''' <summary>
		''' Valide les données de cet objet
		''' </summary>
		''' <param name="e">Argument de l'évènement 'Validating'</param>
		Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
			If (e Is Nothing) Then
				Throw New ArgumentNullException("e")
			End If

			' Base validation runs first. The checks below still run even if the base has already
			' set Validated to False.
			MyBase.OnValidating(e)

			' The checks stop at the first failure, so the user sees one warning at a time, in
			' this order: code, date, user, then duplicate date.
			If (_CdBordereauTransDetteATM = 0) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
				 "Le code du bordereau transfert ATM de cet envoi ATM est obligatoire !")
				e.Validated = False
				Exit Sub
			End If
			If (_DtEnvoi = DateTime.MinValue) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
				 "La date de cet envoi ATM est obligatoire !")
				e.Validated = False
				Exit Sub
			End If
			If (String.IsNullOrEmpty(_UserEnvoi) = True) Then
				UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
				 "L'utilisateur de cet envoi ATM est obligatoire !")
				e.Validated = False
				Exit Sub
			End If
			' The duplicate check runs only for new sendings. Changing the date of a saved sending
			' is not checked against its other sendings.
			If (DataState = DataState.EstNouveau) Then
				' This costs one database query per validation. A stored sending with the same
				' slip code and date makes validation fail.
				If (IdExists(CodeBordereauTransDetteAtm, DateEnvoi) = True) Then
					UserMessage.MessageWarning(WarnTitleSaisieNonValide, _
					 "La date '{0}' n'est pas valide pour cet envoi car elle est déjà utilisé pour le bordereau transfert ATM n°{1} !".ToFormatInvariant( _
					 DateEnvoi, CodeBordereauTransDetteAtm))
					e.Validated = False
					Exit Sub
				End If
			End If

		End Sub

		Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
			Get
				' The id is formatted with the invariant culture, so the text does not vary with
				' the user's locale.
				Return IdBordereauTransDetteAtmEnvoi.ToNumberInvariantString
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Envoi de bordereau Transfert dette ATM"
			End Get
		End Property

		''' <summary>
		''' Identifiant unique de l'envoi ATM
		''' </summary>
		''' <remarks>
		''' Valeur vient de la base de données.
		''' </remarks>
		Public ReadOnly Property IdBordereauTransDetteAtmEnvoi() As Integer
			Get
				' Set from IDBordTransDetteATMEnvoi when the object is filled from a row.
				Return CInt(DatabasePrimaryKeyValue)
			End Get
		End Property

		''' <summary>
		''' Bordereau 'Transfert dette ATM'
		''' </summary>
		Public Property BordereauTransDetteAtm() As BordereauTransDetteAtm
			Get
				Return _BordereauTransDetteATM
			End Get
			Set(ByVal value As BordereauTransDetteAtm)
				' Notifications fire only on a real change. They name both the slip and its code
				' because this setter updates both.
				If (Object.Equals(_BordereauTransDetteATM, value) = False) Then
					OnPropertyChanging("BordereauTransDetteAtm", "CodeBordereauTransDetteAtm")
					_BordereauTransDetteATM = value
					If (value Is Nothing) Then
						' Assigning Nothing to an Integer gives 0, the value OnValidating treats
						' as missing.
						_CdBordereauTransDetteATM = Nothing
						Organisme = Nothing
					Else
						_CdBordereauTransDetteATM = value.IdBordereauTransDetteAtm
						' BordereauTransDetteAtm here is the property just set, so this is
						' value.Organisme.
						Organisme = BordereauTransDetteAtm.Organisme
					End If
					OnPropertyChanged("BordereauTransDetteAtm", "CodeBordereauTransDetteAtm")
				End If
			End Set
		End Property

		''' <summary>
		''' Code du bordereau ATM relié à cet item de l'envoi ATM
		''' </summary>
		Public Property CodeBordereauTransDetteAtm() As Integer
			Get
				Return _CdBordereauTransDetteATM
			End Get
			Set(ByVal value As Integer)
				' Equal codes skip the reload and raise no event.
				If (Object.Equals(_CdBordereauTransDetteATM, value) = False) Then
					OnPropertyChanging("BordereauTransDetteAtm", "CodeBordereauTransDetteAtm")

					' The slip is loaded by its code. When none is found, the object and Organisme
					' become Nothing and the code becomes 0, the value OnValidating treats as missing.
					_BordereauTransDetteATM = BordereauTransDetteAtm.Load(value)
					Organisme = If(_BordereauTransDetteATM Is Nothing, Nothing, BordereauTransDetteAtm.Organisme)
					_CdBordereauTransDetteATM = If(_BordereauTransDetteATM Is Nothing, 0, value)

					OnPropertyChanged("BordereauTransDetteAtm", "CodeBordereauTransDetteAtm")
				End If
			End Set
		End Property

		''' <summary>
		''' Date de l'envoi ATM de ce bordereau 'transfert de dette ATM'
		''' </summary>
		Public Property DateEnvoi() As DateTime
			Get
				Return _DtEnvoi
			End Get
			Set(ByVal value As DateTime)
				' Any difference in ticks counts as a change, so a new time on the same day still
				' raises events.
				If (Object.Equals(_DtEnvoi, value) = False) Then
					OnPropertyChanging("DateEnvoi")
					_DtEnvoi = value
					OnPropertyChanged("DateEnvoi")
				End If
			End Set
		End Property

		''' <summary>
		''' Utilisateur qui a revu et envoyé ce bordereau à l'ATM
		''' </summary>
		Public Property UserEnvoi() As String
			Get
				Return _UserEnvoi
			End Get
			Set(ByVal value As String)
				' Object.Equals treats Nothing and an empty string as different, so switching
				' between them raises events.
				If (Object.Equals(_UserEnvoi, value) = False) Then
					OnPropertyChanging("UserEnvoi")
					_UserEnvoi = value
					OnPropertyChanged("UserEnvoi")
				End If
			End Set
		End Property

#Region " Membres partagés "

		''' <summary>
		''' Lit les données et retourne les informations de la ligne trouvée.
		''' </summary>
		''' <param name="idBordereauTransDetteAtmEnvoi">Identifiant de l'envoi ATM</param>
		''' <returns>Les informations de l'envoi ATM, sous forme de DataRow</returns>
		Private Shared Function ReadData(ByVal idBordereauTransDetteAtmEnvoi As Integer) As DataRow
			'
			' Aller chercher les données
			'
			Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, _
			 "dbo.sp_get_FAC_TRANSFERT_DETTE_ATM_ENVOI", _
			 New SqlParameter("IDBordTransDetteATMEnvoi", idBordereauTransDetteAtmEnvoi))
		End Function

		''' <summary>
		''' Crée l'objet à partir de ses informations sauvegardées dans la base de données.
		''' </summary>
		''' <param name="idBordereauTransDetteAtmEnvoi">Identifiant de l'envoi ATM</param>
		''' <returns>L'objet correspondant à l'identifiant recherché ou Nothing</returns>
		Public Shared Function Load(ByVal idBordereauTransDetteAtmEnvoi As Integer) As BordereauTransDetteAtmEnvoi
			' An id of zero or below returns Nothing without a database call.
			If (idBordereauTransDetteAtmEnvoi <= 0) Then
				Return Nothing
			End If

			Dim row As DataRow = ReadData(idBordereauTransDetteAtmEnvoi)
			' Position 1 is passed as the row position for this single-row load.
			Return If(row Is Nothing, Nothing, _
			 New BordereauTransDetteAtmEnvoi(row, 1))
		End Function

		''' <summary>
		''' Retourne vrai si l'envoi ATM existe déjà.
		''' </summary>
		''' <returns>
		''' Vrai si l'envoi ATM existe déjà, faux sinon
		''' </returns>
		Public Shared Function IdExists(ByVal bordTransDetteAtm As BordereauTransDetteAtm, ByVal dtEnvoi As DateTime) As Boolean
			If (bordTransDetteAtm Is Nothing) Then
				Throw New ArgumentNullException("bordTransDetteAtm")
			End If
			If (dtEnvoi = DateTime.MinValue) Then
				Throw New ArgumentNullException("dtEnvoi")
			End If

			' Delegates using the slip's id. The integer overload does not check the code itself,
			' only the date.
			Return IdExists(bordTransDetteAtm.IdBordereauTransDetteAtm, dtEnvoi)
		End Function

		''' <summary>
		''' Retourne vrai si l'envoi ATM existe déjà.
		''' </summary>
		''' <returns>
		''' Vrai si l'envoi ATM existe déjà, faux sinon
		''' </returns>
		Public Shared Function IdExists(ByVal cdBordereauTransDetteAtm As Integer, ByVal dtEnvoi As DateTime) As Boolean
			If (dtEnvoi = DateTime.MinValue) Then
				Throw New ArgumentNullException("dtEnvoi")
			End If

			' The procedure's scalar is read as a count: any value above zero means a sending
			' already exists for this slip and date.
			Return CInt(InterServicesDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, _
			 "dbo.sp_getexists_FAC_TRANSFERT_DETTE_ATM_ENVOI", _
			 New SqlParameter("@CdTransfertDetteAtm", cdBordereauTransDetteAtm), _
			 New SqlParameter("@DtEnvoi", dtEnvoi))) > 0
		End Function

#End Region

	End Class

	''' <summary>
	''' Représente une collection des envois ATM d'un bordereau 'Transfert dette ATM'
	''' </summary>
	<Serializable()>
	Public NotInheritable Class BordereauTransDetteAtmEnvoiCollection
		Inherits BaseUpdatableDataEntityCollection(Of BordereauTransDetteAtmEnvoi)

		''' <summary>
		''' Private so that instances come only from NewInstance or Load.
		''' </summary>
		Private Sub New()
			MyBase.New()
		End Sub

		Protected Overrides ReadOnly Property UpdateDataWorker() As DBWorker
			Get
				Return InterServicesDataWorker.NewInstance
			End Get
		End Property

		''' <summary>
		''' Méthode appelée lors de la dé-sérialisation de l'objet
		''' </summary>
		''' <param name="info">Objet contenant les informations</param>
		''' <param name="context">Contexte de la sérialisation</param>
		''' <remarks>
		''' Utilisée lors de du constructeur New de la classe, utiliser la première méthode à cette classe
		''' </remarks>
		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
			ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

		''' <summary>
		''' Méthode appelée lors de la sérialisation de l'objet
		''' </summary>
		''' <param name="info">Objet contenant les informations</param>
		''' <param name="context">Contexte de la sérialisation</param>
		<Security.SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
			ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#Region " Membres partagés "
#Region " Méthodes 'New' "
		''' <summary>
		''' Crée une collection des envois ATM d'un bordereau 'Transfert dette ATM'
		''' </summary>
		''' <returns>Une collection des envois ATM d'un bordereau 'Transfert dette ATM'</returns>
		Public Shared Function NewInstance() As BordereauTransDetteAtmEnvoiCollection
			Return New BordereauTransDetteAtmEnvoiCollection
		End Function

		''' <summary>
		''' Crée une collection des envois ATM d'un bordereau 'Transfert dette ATM'
		''' </summary>
		''' <param name="queryResult">Collection des identifiants</param>
		''' <returns>Une collection des envois ATM d'un bordereau 'Transfert dette ATM'</returns>
		Public Shared Function NewInstance(ByVal queryResult As System.Collections.Generic.IEnumerable(Of BordereauTransDetteAtmEnvoi)) As BordereauTransDetteAtmEnvoiCollection
			Dim result As BordereauTransDetteAtmEnvoiCollection = NewInstance()
			result.InitializeCollection(queryResult)
			Return result
		End Function
#End Region

#Region " Méthodes 'Load' "
		''' <overloads>
		''' Charge la collection des envois ATM d'un bordereau 'Transfert dette ATM'.
		''' </overloads>
		''' <summary>
		''' Charge la collection ordonnée des envois ATM d'un bordereau 'Transfert dette ATM'.
		''' </summary>
		''' <param name="bordTransDetteAtm">Le bordereau 'Transfert dette ATM' dont on veut charger la collection des envois ATM</param>
		''' <returns>
		''' La collection ordonnée des envois ATM de ce bordereau 'Transfert dette ATM' demandé
		''' </returns>
		''' <remarks>
		''' Appelle LoadBordereauVersion
		''' </remarks>
		Public Shared Function Load(ByVal bordTransDetteAtm As BordereauTransDetteAtm) As BordereauTransDetteAtmEnvoiCollection
			If (bordTransDetteAtm Is Nothing) Then
				Throw New ArgumentNullException("bordTransDetteAtm")
			End If
			' Both public overloads check for Nothing here, because LoadBordereauVersion takes a
			' bare code and does no check.
			Return LoadBordereauVersion(bordTransDetteAtm.IdBordereauTransDetteAtm, Nothing)
		End Function

		''' <summary>
		''' Charge la collection ordonnée des envois ATM pour un bordereau 'Transfert dette ATM'.
		''' </summary>
		''' <param name="bordTransDetteAtm">Le bordereau 'Transfert dette ATM' dont on veut charger la collection des envois ATM</param>
		''' <param name="handler">Le processus demandant le traitement des données</param>
		''' <returns>
		''' La collection ordonnée des envois ATM de ce bordereau 'Transfert dette ATM' demandé
		''' </returns>
		''' <remarks>
		''' Appelle LoadBordereauVersion
		''' </remarks>
		Public Shared Function Load(ByVal bordTransDetteAtm As BordereauTransDetteAtm, _
		 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BordereauTransDetteAtmEnvoiCollection
			If (bordTransDetteAtm Is Nothing) Then
				Throw New ArgumentNullException("bordTransDetteAtm")
			End If
			Return LoadBordereauVersion(bordTransDetteAtm.IdBordereauTransDetteAtm, handler)
		End Function

		''' <summary>
		''' Charge la collection ordonnée des envois ATM d'un bordereau 'Transfert dette ATM'.
		''' </summary>
		''' <param name="cdBordereauTransDetteAtm">Le bordereau 'Transfert dette ATM' dont on veut charger la collection des envois ATM</param>
		''' <param name="handler">Le processus demandant le traitement des données</param>
		''' <returns>
		''' La collection ordonnée des envois ATM de ce bordereau 'Transfert dette ATM' demandé
		''' </returns>
		''' <remarks>
		''' Appelle les méthodes :
		''' - ConnectDataProcessingEvents
		''' - GetDataTable
		''' - DisconnectDataProcessingEvents
		''' </remarks>
		Private Shared Function LoadBordereauVersion(ByVal cdBordereauTransDetteAtm As Integer, _
		 ByVal handler As EventHandler(Of DataProcessingEventArgs)) As BordereauTransDetteAtmEnvoiCollection
			' There is no check on the code, so zero or a negative value goes to the procedure as
			' it is.
			Dim wrk As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
			Dim lst As BordereauTransDetteAtmEnvoiCollection = NewInstance()
			ConnectDataProcessingEvents(lst, wrk, handler)

			' Selects all sendings of one slip by its code.
			Dim dt As DataTable = wrk.GetDataTable(handler, CommandType.StoredProcedure, _
			 "dbo.sp_getcol_FAC_TRANSFERT_DETTE_ATM_ENVOI", _
			 New SqlParameter("@CdTransfertDetteAtm", cdBordereauTransDetteAtm))

			' As for the slip loads, a missing table gives Nothing rather than an empty
			' collection.
			If (dt Is Nothing) Then
				lst = Nothing
			Else
				lst.Fill(True, False, dt)
			End If

			DisconnectDataProcessingEvents(lst, wrk, handler)
			Return lst
		End Function

#End Region

#End Region

	End Class

End Namespace
