' Holds the marking prefix records of one herd; both constructors are private, so new collections
' come from the shared NewInstance factories. Each Load overload checks its argument for Nothing
' and delegates to InternalLoad. InternalLoad creates a BelterexDataWorker, connects the optional
' handler, runs belterex.sp_getcol_IND for the herd's country and number, fills the collection
' from the table and then disconnects. A Cheptel argument is reduced to its NumeroCheptel first,
' so every overload ends in the same query.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Collections.Generic
Imports GallaTor.Data
Namespace Belterex

    ''' <summary> Collection  </summary>
    <Serializable()> Public NotInheritable Class IndicatifOvinCaprinCollection
        Inherits BaseDataEntityCollection(Of IndicatifOvinCaprin)

#Region " constructeurs "

        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary> Deserialization constructor </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary> GetObjectData </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary> Crée une nouvelle instance </summary>
        Public Shared Function NewInstance() As IndicatifOvinCaprinCollection
            ' Returns an empty collection; the other factory overload and InternalLoad both start
            ' from here.
            Return New IndicatifOvinCaprinCollection()
        End Function

        ''' <summary> Crée une nouvelle instance </summary>
        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of IndicatifOvinCaprin)) As IndicatifOvinCaprinCollection
            Dim collection As IndicatifOvinCaprinCollection = NewInstance()
            ' Entries come from the given query result through the base InitializeCollection, so
            ' this overload wraps objects that are already built.
            collection.InitializeCollection(queryResult)
            Return collection
        End Function

#End Region

#Region "load collection"

        ''' <summary> charge a partie du cheptel </summary>
        Public Shared Function Load(ByVal chept As Cheptel) As IndicatifOvinCaprinCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            ' Nothing is passed as the handler; apart from that, this overload behaves like the
            ' one that takes a handler.
            Return InternalLoad(chept.NumeroCheptel, Nothing)
        End Function

        ''' <summary> charge a partie du cheptel </summary>
        Public Shared Function Load(ByVal chept As Cheptel, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs)) As IndicatifOvinCaprinCollection


            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, handler)

        End Function

        ''' <summary> charge a partie du cheptel </summary>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As IndicatifOvinCaprinCollection

            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            Return InternalLoad(numeroCheptel, Nothing)

        End Function

        ''' <summary> charge a partie du cheptel </summary>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
                                    ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                   ) As IndicatifOvinCaprinCollection

            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            Return InternalLoad(numeroCheptel, handler)

        End Function

        ''' <summary> charge a partie du cheptel </summary>
        Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
                                             ByVal handler As EventHandler(Of DataProcessingEventArgs) _
                                            ) As IndicatifOvinCaprinCollection

            Dim worker As Lordaren.Belterex.Data.BelterexDataWorker = Lordaren.Belterex.Data.BelterexDataWorker.NewInstance()
            Dim col As IndicatifOvinCaprinCollection = NewInstance()
            ' The connect call before the query and the disconnect call after it take the same
            ' three arguments and bracket the whole load.
            ConnectDataProcessingEvents(col, worker, handler)

            ' The herd's CodePays and Numero become the @CpCheptel and @Cheptel parameters.
            Dim dt As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "belterex.sp_getcol_IND", _
                                                      New Microsoft.Data.SqlClient.SqlParameter("@CpCheptel", numeroCheptel.CodePays), _
                                                      New Microsoft.Data.SqlClient.SqlParameter("@Cheptel", numeroCheptel.Numero) _
                                                     )

            ' A Nothing table makes the method return Nothing instead of an empty collection, so
            ' callers must handle both results.
            If dt Is Nothing Then
                col = Nothing
            Else
                ' Otherwise the base Fill loads the table's rows into the new collection.
                col.Fill(True, dt)
            End If

            ' This runs on both paths before the method returns.
            DisconnectDataProcessingEvents(col, worker, handler)
            Return col

        End Function

#End Region

    End Class

End Namespace
