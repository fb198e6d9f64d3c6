' Loads collections of invoicing edition-history entries from SQL Server stored procedures, looked
' up by a linked object, by a third party (optionally narrowed to an organisme), or by reminder
' criteria. Each public Load overload checks its reference arguments for Nothing and then hands
' off to a private Load_ routine. Most of those routines create an InterServicesDataWorker and an
' empty collection, attach the optional handler, fetch a DataTable, fill the collection and detach
' the handler. A Nothing DataTable makes them return Nothing rather than an empty collection.
' Load_ARelancer does not query directly: it builds its result from the view collection instead.
Imports GallaTor.Objets.Core
Imports GallaTor.Core
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Data.SqlServer
Imports GallaTor.IO.IOExtensions
Imports Lordaren.InterServices.Data

Imports Microsoft.Data.SqlClient

Namespace Editions

   ''' <summary>
   ''' Both constructors are private, so instances come only from the shared NewInstance and Load
   ''' factories.
   ''' </summary>
   <Serializable()>
   Public NotInheritable Class EditHistoFactCollection
      Inherits BaseUpdatableDataEntityCollection(Of EditHistoFact)

#Region " Declaration "

      ''' <summary>
      ''' Constructeur par défaut
      ''' </summary>
      ''' <remarks></remarks>
      Private Sub New()
         MyBase.New()
      End Sub

#End Region

#Region " Méthodes de sauvegarde du travailleur de données de l'entité métier "

      ''' <summary>
      ''' Recherche et retourne le travailleur de données lié à cet objet et qui sera utilisé pour effectuer les opérations de mise à jour dans la base de données et de gestion de transactions (le cas échéant).
      ''' </summary>
      Protected Overrides ReadOnly Property UpdateDataWorker As DBWorker
         Get
            ' Saving the collection and handling its transactions go through the InterServices
            ' database worker returned here.
            Return InterServicesDataWorker.NewInstance
         End Get
      End Property

#End Region

#Region " Constructeurs supplémentaires "

      ''' <summary>
      ''' Constructeur à partir des données sérialisées
      ''' </summary>
      ''' <param name="info"></param>
      ''' <param name="context"></param>
      ''' <remarks></remarks>
      Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
                      ByVal context As System.Runtime.Serialization.StreamingContext)
         ' The runtime calls this when deserializing, and the base class restores all of the
         ' state.
         MyBase.New(info, context)
      End Sub

      ''' <summary>
      ''' Adds nothing of its own: the base class writes all of the serialized state.
      ''' </summary>
      <System.Security.SecurityCritical()>
      Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
         MyBase.GetObjectData(info, context)
      End Sub

      ''' <summary>
      ''' Créer un objet collection vide
      ''' </summary>
      Public Shared Shadows Function NewInstance() As EditHistoFactCollection
         Return New EditHistoFactCollection
      End Function

      ''' <summary>
      ''' Créer un objet collection à partir de la collection spécifiée
      ''' </summary>
      ''' <param name="queryResult"></param>
      Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of EditHistoFact)) As EditHistoFactCollection
         ' Creates an empty collection first and then seeds it from the given sequence through the
         ' base InitializeCollection.
         Dim cLink As EditHistoFactCollection = NewInstance()
         cLink.InitializeCollection(queryResult)
         Return cLink
      End Function

#End Region

#Region " Constructeur/Loader "

      ''' <summary>
      ''' Only a missing link throws. A link whose Id is zero or negative passes this check, and
      ''' Load_ExtLink then returns Nothing for it.
      ''' </summary>
      Public Shared Function Load(ByVal extLink As EditLinkedObjectFact) As EditHistoFactCollection
         If (extLink Is Nothing) Then
            Throw New ArgumentNullException("extLink")
         End If
         Return Load_ExtLink(extLink, Nothing)
      End Function

      ''' <summary>
      ''' Same check as the overload above, but the handler is passed on to the worker and the
      ''' collection for the duration of the query.
      ''' </summary>
      Public Shared Function Load(ByVal extLink As EditLinkedObjectFact, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection
         If (extLink Is Nothing) Then
            Throw New ArgumentNullException("extLink")
         End If
         Return Load_ExtLink(extLink, handler)
      End Function

      ''' <summary>
      ''' The lookup uses the composite number of the third party, built from TypeTiers and Numero.
      ''' </summary>
      Public Shared Function Load(ByVal ti As Lordaren.InterServices.Objets.Tiers) As EditHistoFactCollection
         If (ti Is Nothing) Then
            Throw New ArgumentNullException("ti")
         End If
         Return Load_Tiers(ti, Nothing)
      End Function

      Public Shared Function Load(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection
         If (ti Is Nothing) Then
            Throw New ArgumentNullException("ti")
         End If
         Return Load_Tiers(ti, handler)
      End Function

      ''' <summary>
      ''' Both ti and orga must be non-Nothing, and each raises its own ArgumentNullException.
      ''' </summary>
      Public Shared Function Load(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal orga As Lordaren.InterServices.Objets.Organisme) As EditHistoFactCollection
         If (ti Is Nothing) Then
            Throw New ArgumentNullException("ti")
         End If
         If (orga Is Nothing) Then
            Throw New ArgumentNullException("orga")
         End If
         Return Load_Tiers(ti, orga, Nothing)
      End Function

      Public Shared Function Load(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal orga As Lordaren.InterServices.Objets.Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection
         If (ti Is Nothing) Then
            Throw New ArgumentNullException("ti")
         End If
         If (orga Is Nothing) Then
            Throw New ArgumentNullException("orga")
         End If
         Return Load_Tiers(ti, orga, handler)
      End Function

      ''' <summary>
      ''' nombreJours counts back from the current time, and maxRecords = 0 means no cap. Only the
      ''' year is checked for Nothing; dept is passed on as given.
      ''' </summary>
      Public Shared Function LoadARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal maxRecords As Integer, ByVal dept As GallaTor.Objets.References.Departement) As EditHistoFactCollection
         If (an Is Nothing) Then
            Throw New ArgumentNullException("an")
         End If
         Return Load_ARelancer(nombreJours, idEdition, an, maxRecords, dept, Nothing)
      End Function

      Public Shared Function LoadARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal maxRecords As Integer, ByVal dept As GallaTor.Objets.References.Departement, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection
         If (an Is Nothing) Then
            Throw New ArgumentNullException("an")
         End If
         Return Load_ARelancer(nombreJours, idEdition, an, maxRecords, dept, handler)
      End Function

      ''' <summary>
      ''' The four Boolean flags become bit parameters of the search procedure. Only the year is
      ''' checked for Nothing before delegating.
      ''' </summary>
      Public Shared Function LoadFactureARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal bAdhHcp As Boolean, ByVal bAdhCpl As Boolean, _
                                                  ByVal bAdhCpv As Boolean, ByVal bAdhCplv As Boolean, ByVal maxRecords As Integer) As EditHistoFactCollection
         If (an Is Nothing) Then
            Throw New ArgumentNullException("an")
         End If
         Return Load_FactureARelancer(nombreJours, idEdition, an, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, maxRecords, Nothing)
      End Function

      Public Shared Function LoadFactureARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, ByVal bAdhHcp As Boolean, ByVal bAdhCpl As Boolean, _
                                                  ByVal bAdhCpv As Boolean, ByVal bAdhCplv As Boolean, ByVal maxRecords As Integer, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection
         If (an Is Nothing) Then
            Throw New ArgumentNullException("an")
         End If
         Return Load_FactureARelancer(nombreJours, idEdition, an, bAdhHcp, bAdhCpl, bAdhCpv, bAdhCplv, maxRecords, handler)
      End Function


      ''' <summary>
      ''' A link Id of zero or less returns Nothing at once, with no database access.
      ''' </summary>
      Private Shared Function Load_ExtLink(ByVal extLink As EditLinkedObjectFact, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection
         If extLink.Id <= 0 Then
            Return Nothing
         End If

         Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
         Dim newCol As EditHistoFactCollection = EditHistoFactCollection.NewInstance
         ' The handler is attached before the query and Fill and detached after them, so the
         ' events are wired only while this load runs.
         ConnectDataProcessingEvents(newCol, dbWorker, handler)
         ' The procedure receives both the Id of the link and its TypeObjet.
         Dim dt As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_EDI_HISTO_ExtLink", _
                                 New SqlParameter() {New SqlParameter("@ExtLinkID", extLink.Id), _
                                                     New SqlParameter("@ExtLinkType", extLink.TypeObjet)})
         ' A Nothing table makes the method return Nothing. An empty table still gives a filled,
         ' empty collection.
         If dt Is Nothing Then
            newCol = Nothing
         Else
            newCol.Fill(True, False, dt)
         End If
         DisconnectDataProcessingEvents(newCol, dbWorker, handler)

         Return newCol
      End Function

      Private Shared Function Load_Tiers(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection
         Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
         Dim newCol As EditHistoFactCollection = EditHistoFactCollection.NewInstance
         ConnectDataProcessingEvents(newCol, dbWorker, handler)
         ' The history is selected by the type of the third party and its number.
         Dim dt As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_EDI_HISTO_Tiers", _
                                 New SqlParameter() {New SqlParameter("@TypeTiers", ti.NumeroTiers.TypeTiers), _
                                                     New SqlParameter("@NumeroTiers", ti.NumeroTiers.Numero)})
         If dt Is Nothing Then
            newCol = Nothing
         Else
            newCol.Fill(True, False, dt)
         End If
         DisconnectDataProcessingEvents(newCol, dbWorker, handler)

         Return newCol
      End Function

      Private Shared Function Load_Tiers(ByVal ti As Lordaren.InterServices.Objets.Tiers, ByVal orga As Lordaren.InterServices.Objets.Organisme, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection
         Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
         Dim newCol As EditHistoFactCollection = EditHistoFactCollection.NewInstance
         ConnectDataProcessingEvents(newCol, dbWorker, handler)
         ' The organisme code is added to the third-party key to narrow the history to that
         ' organisme.
         Dim dt As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_getcol_FAC_EDI_HISTO_TiersOrganisme ", _
                                 New SqlParameter() {New SqlParameter("@TypeTiers", ti.NumeroTiers.TypeTiers), _
                                                     New SqlParameter("@NumeroTiers", ti.NumeroTiers.Numero), _
                                                     New SqlParameter("@CdOrganisme", orga.IdOrganisme)})
         If dt Is Nothing Then
            newCol = Nothing
         Else
            newCol.Fill(True, False, dt)
         End If
         DisconnectDataProcessingEvents(newCol, dbWorker, handler)

         Return newCol
      End Function

      ''' <summary>
      ''' Collects the EditHisto behind each view returned by
      ''' EditHistoViewFactCollection.LoadAttenteReponse, instead of querying a procedure of its
      ''' own. It returns the collection it created, never Nothing.
      ''' </summary>
      Private Shared Function Load_ARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, _
                                             ByVal maxRecords As Integer, ByVal dept As GallaTor.Objets.References.Departement, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection


         Dim newCol As EditHistoFactCollection = NewInstance()

         ' The cut-off is the current moment minus nombreJours days, time of day included. For
         ' example, nombreJours = 15 gives exactly 15 days before now.
         For Each e As EditHistoViewFact In EditHistoViewFactCollection.LoadAttenteReponse(DateTime.Now.AddDays(nombreJours * -1), idEdition, an, dept, handler)
            ' maxRecords = 0 keeps every view. A positive value stops adding once Count reaches
            ' it: with 3, the first three are kept and the loop still runs over the rest without
            ' adding. A negative value adds nothing.
            If maxRecords = 0 Or (newCol.Count < maxRecords And maxRecords > 0) Then

               newCol.Add(e.EditHisto)

            End If

         Next

         Return newCol

      End Function


      ''' <summary>
      ''' Searches for invoices to remind through a dedicated procedure, using explicitly typed
      ''' parameters. The result is built in the same Fill pattern as the other loaders.
      ''' </summary>
      Private Shared Function Load_FactureARelancer(ByVal nombreJours As Integer, ByVal idEdition As Integer, ByVal an As GallaTor.Objets.References.Annee, _
                                                    ByVal bAdhHcp As Boolean, ByVal bAdhCpl As Boolean, ByVal bAdhCpv As Boolean, ByVal bAdhCplv As Boolean, _
                                                    ByVal maxRecords As Integer, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As EditHistoFactCollection

         Dim dbWorker As InterServicesDataWorker = InterServicesDataWorker.NewInstance
         Dim newCol As EditHistoFactCollection = EditHistoFactCollection.NewInstance
         Dim NbTiersMAx As New SqlParameter("@MaxTiers", SqlDbType.Int)
         Dim idEdit As New SqlParameter("@idEdit", SqlDbType.Int)
         ' The year is sent as a fixed two-character code.
         Dim CdAnnee As New SqlParameter("@CdAnnee", SqlDbType.Char, 2)
         Dim AdhCPL As New SqlParameter("@AdhCPL", SqlDbType.Bit)
         Dim AdhCPV As New SqlParameter("@AdhCPV", SqlDbType.Bit)
         Dim AdhHCP As New SqlParameter("@AdhHCP", SqlDbType.Bit)
         Dim AdhCPLV As New SqlParameter("@AdhCPLV", SqlDbType.Bit)
         Dim DtLimite As New SqlParameter("@DtLimite", SqlDbType.DateTime)


         ' maxRecords is passed unchanged, with no local check for zero or negative values.
         NbTiersMAx.Value = maxRecords
         idEdit.Value = idEdition
         ' The two-digit notation of the year matches the Char(2) size of @CdAnnee.
         CdAnnee.Value = an.Notation2Chiffres
         AdhCPL.Value = bAdhCpl
         AdhCPV.Value = bAdhCpv
         AdhHCP.Value = bAdhHcp
         AdhCPLV.Value = bAdhCplv
         ' The cut-off follows the same rule as Load_ARelancer: nombreJours = 30 gives the instant
         ' 30 days before now.
         DtLimite.Value = Date.Now.AddDays(nombreJours * -1)

         ConnectDataProcessingEvents(newCol, dbWorker, handler)
         Dim dt As DataTable = dbWorker.GetDataTable(handler, CommandType.StoredProcedure, "dbo.sp_cherche_facture_a_relancer", _
                                                        NbTiersMAx, _
                                                        idEdit, _
                                                        CdAnnee, _
                                                        AdhCPL, _
                                                        AdhCPV, _
                                                        AdhHCP, _
                                                        AdhCPLV, _
                                                        DtLimite)


         ' As in the other loaders, a Nothing table returns Nothing, while an empty table gives an
         ' empty collection.
         If dt Is Nothing Then
            newCol = Nothing
         Else
            newCol.Fill(True, False, dt)
         End If
         DisconnectDataProcessingEvents(newCol, dbWorker, handler)

         Return newCol
      End Function

#End Region

   End Class
End Namespace
