Imports System.Collections.Generic
Imports System.Collections.ObjectModel
Imports Lordaren.Facturation.Core
Imports Lordaren.InterServices.Data
Imports Lordaren.Facturation.Objets
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient


Namespace Objets
''' <summary>Collection spécialisée d'objets <see cref="AdhesionPrelAuto" />.<br />Chargement des listes d'adhésions aux prélèvements automatiques à partir de la base de données.</summary>
<Serializable()> _
Public NotInheritable Class AdhesionPrelAutoCollection
   Inherits GallaTor.Objets.Core.BaseUpdatableDataEntityCollection(Of AdhesionPrelAuto)
#Region "Constructeur"
   ''' <summary>Constructeur privé (utiliser la factory <see cref="NewInstance()" /> pour obtenir une nouvelle instance).</summary>
   Private Sub New()
   End Sub
#End Region

#Region "Accesseurs en base de données de la collection"
   ''' <summary>Retourne l'objet connection à la base de données de la facturation.</summary>
   Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
      Get
         ' A new worker is returned on every read, so each save uses its own connection object and
         ' none is kept on the collection.
         Return InterServicesDataWorker.NewInstance()
      End Get
   End Property
#End Region

#Region "Sérialisation"
   ''' <summary>Constructeur de déserialialisation pour le remoting (cf. ISerializable)</summary>
   Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      ' Needed for deserialization of this ISerializable collection; all state is restored by the
      ' base class.
      MyBase.New(info, context)
   End Sub
   ''' <summary>Sérialise les données spécifiques de la collection pour le Remoting</summary>
   <System.Security.SecurityCritical()> _
   Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
      ' Adds nothing of its own; overriding only keeps the SecurityCritical attribute on the entry
      ' point.
      MyBase.GetObjectData(info, context)
   End Sub
#End Region

#Region "Factories"
   ''' <summary>
   ''' The constructor is private, so this factory is the only way to get an empty collection.
   ''' </summary>
   Public Shared Function NewInstance() As AdhesionPrelAutoCollection
      Return New AdhesionPrelAutoCollection()
   End Function
   ''' <summary>
   ''' Builds the collection from an already materialised query result instead of from the database.
   ''' </summary>
   Public Shared Function NewInstance(queryResult As IEnumerable(Of AdhesionPrelAuto)) As AdhesionPrelAutoCollection
      Dim f As AdhesionPrelAutoCollection = NewInstance()
      f.InitializeCollection(queryResult)
      Return f
   End Function
#End Region

#Region "Chargement de la collection à partir de la base de données"
   ''' <summary>Charge la collection des adhésions aux prélèvement automatique d'un tiers quelconque (Bureau, Caisse, Institution)</summary>
   ''' <param name="ti">Le tiers pour lequel on veut charger les adhésions aux prélèvements automatiques.</param>
   Public Shared Function Load(ti As Lordaren.InterServices.Objets.Tiers) As AdhesionPrelAutoCollection
      ' Checked here because NumeroTiers is read before the shared loader runs.
      If ti Is Nothing Then Throw New ArgumentNullException("ti")
      Return Load_Tiers(ti.NumeroTiers, Nothing)
   End Function
   ''' <summary>Charge la collection des adhésions aux prélèvement automatique d'un tiers quelconque (Bureau, Caisse, Institution)</summary>
   ''' <param name="ti">Le tiers pour lequel on veut charger les adhésions aux prélèvements automatiques.</param>
   ''' <param name="handler">Handler de traitement des erreurs de la base de données.</param>
   Public Shared Function Load(ti As Lordaren.InterServices.Objets.Tiers, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionPrelAutoCollection
      If ti Is Nothing Then Throw New ArgumentNullException("ti")
      Return Load_Tiers(ti.NumeroTiers, handler)
   End Function
   ''' <summary>Charge la collection des adhésions aux prélèvement automatique d'un tiers quelconque (Bureau, Caisse, Institution)</summary>
   ''' <param name="numeroTiers">Objet <see cref="IdentifiantTiers" /> identifiant le tiers pour lequel on veut charger les adhésions aux prélèvements automatiques.</param>
   Public Shared Function Load(numeroTiers As Lordaren.InterServices.Objets.IdentifiantTiers) As AdhesionPrelAutoCollection
      If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")
      Return Load_Tiers(numeroTiers, Nothing)
   End Function
   ''' <summary>Charge la collection des adhésions aux prélèvement automatique d'un tiers quelconque (Bureau, Caisse, Institution)</summary>
   ''' <param name="numeroTiers">Objet <see cref="IdentifiantTiers" /> identifiant le tiers pour lequel on veut charger les adhésions aux prélèvements automatiques.</param>
   ''' <param name="handler">Handler de traitement des erreurs de la base de données.</param>
   Public Shared Function Load(numeroTiers As Lordaren.InterServices.Objets.IdentifiantTiers, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionPrelAutoCollection
      If numeroTiers Is Nothing Then Throw New ArgumentNullException("numeroTiers")
      Return Load_Tiers(numeroTiers, handler)
   End Function
   ''' <summary>Charge la collection des adhésions aux prélèvements automatiques actifs ou non.</summary>
   ''' <param name="bOnlyActif">TRUE pour ne charger que les adhésions actives, FALSE pour charger les dates de fin d'adhésion.</param>
   Public Shared Function Load(bOnlyActif As Boolean) As AdhesionPrelAutoCollection
      Return Load_Actif(bOnlyActif, Nothing)
   End Function
   ''' <summary>Charge la collection des adhésions aux prélèvements automatiques actifs ou non.</summary>
   ''' <param name="bOnlyActif">TRUE pour ne charger que les adhésions actives, FALSE pour charger les dates de fin d'adhésion.</param>
   ''' <param name="handler">Handler de traitement des erreurs de la base de données.</param>
   Public Shared Function Load(bOnlyActif As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionPrelAutoCollection
      Return Load_Actif(bOnlyActif, handler)
   End Function


   ''' <summary>
   ''' Loads the enrolments of a service category as of a given date; the date must not be the
   ''' default Date value.
   ''' </summary>
   Public Shared Function Load(catPrest As CategoriePrestation, dt As Date) As AdhesionPrelAutoCollection
      Return Load_CatDt(catPrest, dt, Nothing)
   End Function
   Public Shared Function Load(catPrest As CategoriePrestation, dt As Date, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionPrelAutoCollection
      Return Load_CatDt(catPrest, dt, handler)
   End Function

   ''' <summary>
   ''' This overload is told apart from the date overload only by the type of the second argument,
   ''' Boolean instead of Date.
   ''' </summary>
   Public Shared Function Load(catPrest As CategoriePrestation, bOnlyLast As Boolean) As AdhesionPrelAutoCollection
      Return Load_CatLast(catPrest, bOnlyLast, Nothing)
   End Function
   Public Shared Function Load(catPrest As CategoriePrestation, bOnlyLast As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionPrelAutoCollection
      Return Load_CatLast(catPrest, bOnlyLast, handler)
   End Function


#Region "Processus de chargement à partir de la base de données"
   ''' <summary>Processus de chargement de la collection d'adhésions aux prélèvements automatiques d'un tiers quelconque (Bureau, Caisse, Institution)</summary>
   ''' <param name="numeroTiers">Objet <see cref="IdentifiantTiers" /> identifiant le tiers pour lequel on veut charger les adhésions aux prélèvements automatiques.</param>
   ''' <param name="handler">Handler de traitement des erreurs de la base de données.</param>
   Private Shared Function Load_Tiers(numeroTiers As Lordaren.InterServices.Objets.IdentifiantTiers, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionPrelAutoCollection
      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As AdhesionPrelAutoCollection = NewInstance()
      ' Events are connected before the query so that errors raised during GetDataTable reach the
      ' handler and the collection.
      ConnectDataProcessingEvents(col, dw, handler)
      ' The tiers is passed to the procedure as its type and number, the two parts of
      ' IdentifiantTiers.
      Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_ADH_PREL_AUTO_Tiers", _
          New SqlParameter("@TypeTiers", numeroTiers.TypeTiers), _
          New SqlParameter("@NumeroTiers", numeroTiers.Numero))
      ' A missing table means the query failed and gives Nothing to the caller; a table with no
      ' rows still gives an empty collection.
      If (dt Is Nothing) Then
         col = Nothing
      Else : col.Fill(True, False, dt)
      End If
      ' Always reached on the normal path, so the handler is not left attached to the worker after
      ' the load.
      DisconnectDataProcessingEvents(col, dw, handler)
      Return col
   End Function

   ''' <summary>Processus de chargement de la collection d'adhésions aux prélèvements automatiques actifs ou non.</summary>
   ''' <param name="bOnlyActif">TRUE pour ne charger que les adhésions actives, FALSE pour charger les dates de fin d'adhésion.</param>
   ''' <param name="handler">Handler de traitement des erreurs de la base de données.</param>
   Private Shared Function Load_Actif(bOnlyActif As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionPrelAutoCollection
      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As AdhesionPrelAutoCollection = NewInstance()
      ConnectDataProcessingEvents(col, dw, handler)
      ' The flag is passed straight through; the procedure alone decides what inactive enrolments
      ' return.
      Dim dt As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_ADH_PREL_AUTO", _
                                            New SqlParameter("@OnlyActif", bOnlyActif))
      If (dt Is Nothing) Then
         col = Nothing
      Else : col.Fill(True, False, dt)
      End If
      DisconnectDataProcessingEvents(col, dw, handler)
      Return col
   End Function


   Private Shared Function Load_CatDt(catPrest As CategoriePrestation, dt As Date, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionPrelAutoCollection
      If (catPrest Is Nothing) Then Throw New ArgumentNullException("catPrest")
      ' For a Date, Nothing is the default value, so this rejects an unset date rather than a null
      ' reference.
      If (dt = Nothing) Then Throw New ArgumentNullException("dt")
      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As AdhesionPrelAutoCollection = NewInstance()
      ConnectDataProcessingEvents(col, dw, handler)
      ' A category is identified by its id together with its organisation code, so both are sent.
      Dim qRes As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_ADH_PREL_AUTO_CatPrest_DtRech", _
                                              New SqlParameter("@CdCatPrest", catPrest.IdCategorie), _
                                              New SqlParameter("@CdOrganisme", catPrest.CodeOrganisme), _
                                              New SqlParameter("@DtRech", dt))
      If (qRes Is Nothing) Then
         col = Nothing
      Else : col.Fill(True, False, qRes)
      End If
      DisconnectDataProcessingEvents(col, dw, handler)
      Return col
   End Function

   Private Shared Function Load_CatLast(catPrest As CategoriePrestation, bOnlyLast As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As AdhesionPrelAutoCollection
      If (catPrest Is Nothing) Then Throw New ArgumentNullException("catPrest")
      Dim dw As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
      Dim col As AdhesionPrelAutoCollection = NewInstance()
      ConnectDataProcessingEvents(col, dw, handler)
      ' Same category key as the date search; bOnlyLast is left to the procedure to interpret.
      Dim qRes As DataTable = dw.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_ADH_PREL_AUTO_CatPrest", _
                                              New SqlParameter("@CdCatPrest", catPrest.IdCategorie), _
                                              New SqlParameter("@CdOrganisme", catPrest.CodeOrganisme), _
                                              New SqlParameter("@bOnlyLast", bOnlyLast))
      If (qRes Is Nothing) Then
         col = Nothing
      Else : col.Fill(True, False, qRes)
      End If
      DisconnectDataProcessingEvents(col, dw, handler)
      Return col
   End Function



#End Region

#End Region

End Class
End Namespace
