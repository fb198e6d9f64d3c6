' Loads the RefletCL rows of one herd, either all of them or only those in a date interval. Each
' public Load overload rejects a Nothing argument and forwards the herd identifier to one of two
' private InternalLoad methods. When a Cheptel is given, the identifier is taken from its
' NumeroCheptel. Each InternalLoad attaches the optional handler, runs a stored procedure keyed by
' the herd number, fills the collection from the returned table and detaches the handler. The
' interval version chooses between two procedures according to exclureGenereAuto.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports System.Collections.Generic
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Belterex

    ''' <summary>Représente la collection non modifiable des relevés laitiers "V_CL_REFLETS" d'un sociétaire.</summary>
    <Serializable()> _
    Public NotInheritable Class RefletCLCollection
        Inherits BaseDataEntityCollection(Of RefletCL)

        ''' <summary>
        ''' Private, so collections are created only through NewInstance and Load.
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#Region "Méthodes d'usine"
        Public Shared Function NewInstance() As RefletCLCollection
            Return New RefletCLCollection()
        End Function
        ''' <summary>
        ''' Builds the collection from entities already in memory through the base
        ''' InitializeCollection, with no database call.
        ''' </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of RefletCL)) As RefletCLCollection
            Dim instance As RefletCLCollection = RefletCLCollection.NewInstance()
            instance.InitializeCollection(queryResult)
            Return instance
        End Function
#End Region

#Region "Load"
        ''' <summary>
        ''' A Cheptel argument is reduced to its NumeroCheptel. Overloads without a handler pass
        ''' Nothing in its place.
        ''' </summary>
        Public Shared Function Load(ByVal chept As Cheptel) As RefletCLCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return RefletCLCollection.InternalLoad(chept.NumeroCheptel, Nothing)
        End Function
        Public Shared Function Load(ByVal chept As Cheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefletCLCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return RefletCLCollection.InternalLoad(chept.NumeroCheptel, handler)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As RefletCLCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            Return RefletCLCollection.InternalLoad(numeroCheptel, Nothing)
        End Function
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefletCLCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            Return RefletCLCollection.InternalLoad(numeroCheptel, handler)
        End Function

        ''' <summary>
        ''' Charge la collection de relevés laitiers valides sur l'intervalle passé pour le cheptel passé.
        ''' </summary>
        Public Shared Function Load(ByVal chept As Cheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal exclureGenereAuto As Boolean) As RefletCLCollection
            ' The dates reach the procedure unchanged as @DtDeb and @DtFin. InternalLoad rejects
            ' either date if it is left at the default Date value.
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return RefletCLCollection.InternalLoad(chept.NumeroCheptel, dtDeb, dtFin, exclureGenereAuto, Nothing)
        End Function
        ''' <summary>
        ''' Charge la collection de relevés laitiers valides sur l'intervalle passé pour le cheptel passé.
        ''' </summary>
        Public Shared Function Load(ByVal chept As Cheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal exclureGenereAuto As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefletCLCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return RefletCLCollection.InternalLoad(chept.NumeroCheptel, dtDeb, dtFin, exclureGenereAuto, handler)
        End Function
        ''' <summary>
        ''' Same as the Cheptel overloads but takes the identifier directly. A Nothing identifier is
        ''' rejected here, before InternalLoad runs.
        ''' </summary>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal exclureGenereAuto As Boolean) As RefletCLCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Return RefletCLCollection.InternalLoad(numeroCheptel, dtDeb, dtFin, exclureGenereAuto, Nothing)
        End Function
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal exclureGenereAuto As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefletCLCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Return RefletCLCollection.InternalLoad(numeroCheptel, dtDeb, dtFin, exclureGenereAuto, handler)
        End Function

        Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefletCLCollection
            Dim dataAccess As BelterexDataWorker = BelterexDataWorker.NewInstance

            Dim refletCol As RefletCLCollection = RefletCLCollection.NewInstance()
            ' The handler is attached before the query and detached after Fill, so it is tied only
            ' to this load's processing.
            BaseDataEntityCollection(Of RefletCL).ConnectDataProcessingEvents(refletCol, dataAccess, handler)
            Dim dTable As System.Data.DataTable
            dTable = dataAccess.GetDataTable(handler, System.Data.CommandType.StoredProcedure, "belterex.sp_getcol_V_CL_REFLETS_Cheptel", New Microsoft.Data.SqlClient.SqlParameter("@Cheptel", numeroCheptel.Numero))
            ' No table from the worker gives Nothing rather than an empty collection, so callers
            ' must test the result.
            If dTable Is Nothing Then
                refletCol = Nothing
            Else
                refletCol.Fill(True, dTable)
            End If
            BaseDataEntityCollection(Of RefletCL).DisconnectDataProcessingEvents(refletCol, dataAccess, handler)

            Return refletCol
        End Function

        ''' <summary>
        ''' Charge la collection de relevés laitiers valides sur l'intervalle passé pour le cheptel passé.
        ''' </summary>
        Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtDeb As Date, ByVal dtFin As Date, ByVal exclureGenereAuto As Boolean, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As RefletCLCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            ' Comparing a Date with Nothing tests for the default value, midnight on 1 January of
            ' year 1. An unset date therefore raises ArgumentNullException, even though a Date
            ' itself can never be null.
            If dtDeb = Nothing Then Throw New ArgumentNullException("dtDeb")
            If dtFin = Nothing Then Throw New ArgumentNullException("dtFin")

            Dim dataAccess As BelterexDataWorker = BelterexDataWorker.NewInstance

            Dim refletCol As RefletCLCollection = RefletCLCollection.NewInstance()
            BaseDataEntityCollection(Of RefletCL).ConnectDataProcessingEvents(refletCol, dataAccess, handler)
            Dim dTable As System.Data.DataTable
            Dim storedProcedure As String
            ' The flag only selects which procedure name is used. Both procedures receive the same
            ' three parameters, and the SQL alone decides which rows each one returns.
            If exclureGenereAuto Then
                storedProcedure = "belterex.sp_getcol_V_CL_REFLETS_CheptelIntervalle_HorsGenere"
            Else
                storedProcedure = "belterex.sp_getcol_V_CL_REFLETS_CheptelIntervalle"
            End If
            dTable = dataAccess.GetDataTable(handler, System.Data.CommandType.StoredProcedure, storedProcedure, _
                                                            New Microsoft.Data.SqlClient.SqlParameter("@Cheptel", numeroCheptel.Numero), _
                                                            New Microsoft.Data.SqlClient.SqlParameter("@DtDeb", dtDeb), New Microsoft.Data.SqlClient.SqlParameter("@DtFin", dtFin))
            If dTable Is Nothing Then
                refletCol = Nothing
            Else
                refletCol.Fill(True, dTable)
            End If
            BaseDataEntityCollection(Of RefletCL).DisconnectDataProcessingEvents(refletCol, dataAccess, handler)

            Return refletCol
        End Function
#End Region

    End Class

End Namespace
