' Loads collections of CheptelAnoBellemex rows from SQL Server stored procedures, filtered either
' by department and species flags or by a single status value. The public Load and LoadOnlyStatut
' overloads delegate to two private loaders and pass Nothing when no progress handler is given.
' Each loader creates a BelterexDataWorker and an empty collection, connects data-processing
' events between them and the handler, fetches a DataTable, fills the collection and then
' disconnects the events. A Nothing table produces a Nothing result rather than an empty
' collection.
Imports System.Collections.Generic
Imports GallaTor
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.Statistiques

    <Serializable()>
    Public NotInheritable Class CheptelAnoBellemexCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of CheptelAnoBellemex)


#Region " Constructeurs "

        ''' <summary>
        ''' Private, so callers obtain instances only through NewInstance or the loaders.
        ''' </summary>
        Private Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Deserialization constructor that the runtime calls because the class is marked
        ''' Serializable; all state is restored by the base class.
        ''' </summary>
        Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

        End Sub

        ''' <summary>
        ''' Adds nothing of its own to the base serialization, but the link demand limits direct
        ''' callers to code that holds the serialization formatter permission.
        ''' </summary>
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.SerializationFormatter)>
        Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>
        ''' Shadows the base factory so that callers receive the strongly typed collection.
        ''' </summary>
        Public Shared Shadows Function NewInstance() As CheptelAnoBellemexCollection
            Return New CheptelAnoBellemexCollection()

        End Function

        ''' <summary>
        ''' Wraps an already materialised query result without touching the database; the sequence
        ''' is handed to InitializeCollection on a fresh instance.
        ''' </summary>
        Public Shared Shadows Function NewInstance(queryResult As IEnumerable(Of CheptelAnoBellemex)) As CheptelAnoBellemexCollection
            Dim coll As CheptelAnoBellemexCollection = NewInstance()
            coll.InitializeCollection(queryResult)
            Return coll

        End Function

#End Region

#Region " Chargement "

        ''' <summary>
        ''' Overload without progress reporting; it forwards Nothing as the handler.
        ''' </summary>
        Public Shared Function Load(dept As Departement, onlyWithoutStatut As Boolean, avecBovins As Boolean, avecOvins As Boolean, avecCaprins As Boolean, avecPorcins As Boolean, avecVolailles As Boolean, avecAucuns As Boolean) As CheptelAnoBellemexCollection
            Return InternalLoadActifsDeptEspBrut(dept, onlyWithoutStatut, avecBovins, avecOvins, avecCaprins, avecPorcins, avecVolailles, avecAucuns, Nothing)

        End Function

        Public Shared Function Load(dept As Departement, onlyWithoutStatut As Boolean, avecBovins As Boolean, avecOvins As Boolean, avecCaprins As Boolean, avecPorcins As Boolean, avecVolailles As Boolean, avecAucuns As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAnoBellemexCollection
            Return InternalLoadActifsDeptEspBrut(dept, onlyWithoutStatut, avecBovins, avecOvins, avecCaprins, avecPorcins, avecVolailles, avecAucuns, handler)

        End Function

        Public Shared Function LoadOnlyStatut(statut As String) As CheptelAnoBellemexCollection
            Return InternalLoadOnlyStatut(statut, Nothing)

        End Function

        Public Shared Function LoadOnlyStatut(statut As String, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAnoBellemexCollection
            Return InternalLoadOnlyStatut(statut, handler)

        End Function

        ''' <summary>
        ''' Maps the department to a pattern string, runs the stored procedure with one bit
        ''' parameter per species flag, and fills a new collection from the returned table.
        ''' </summary>
        Private Shared Function InternalLoadActifsDeptEspBrut(dept As Departement, onlyWithoutStatut As Boolean, avecBovins As Boolean, avecOvins As Boolean, avecCaprins As Boolean, avecPorcins As Boolean, avecVolailles As Boolean, avecAucuns As Boolean, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAnoBellemexCollection
            Dim wkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim coll As CheptelAnoBellemexCollection = NewInstance()

            Dim departementFilter As String
            ' Dept67 gives "67%", Dept68 gives "68%" and Dept6 gives "6%". Any other Departement
            ' value falls through to "%".
            If dept = Departement.Dept67 Then
                departementFilter = "67%"
            ElseIf dept = Departement.Dept68 Then
                departementFilter = "68%"
            ElseIf dept = Departement.Dept6 Then
                departementFilter = "6%"
            Else
                departementFilter = "%"
            End If

            ' Wired before GetDataTable so that the handler receives the events raised while the
            ' query runs; the matching disconnect below detaches them again.
            ConnectDataProcessingEvents(coll, wkr, handler)

            Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "stats.sp_getcol_V_ANO_CHEP_BELLEMEX",
                                                   New SqlParameter("@Departement", departementFilter),
                                                   New SqlParameter("@OnlyWithoutStatut", onlyWithoutStatut),
                                                   New SqlParameter("@AvecBovins", avecBovins),
                                                   New SqlParameter("@AvecOvins", avecOvins),
                                                   New SqlParameter("@AvecCaprins", avecCaprins),
                                                   New SqlParameter("@AvecPorcins", avecPorcins),
                                                   New SqlParameter("@AvecVolailles", avecVolailles),
                                                   New SqlParameter("@AvecAucuns", avecAucuns))

            ' A Nothing table makes the whole method return Nothing, so callers must test the
            ' result before enumerating it.
            If dt Is Nothing Then
                coll = Nothing
            Else
                coll.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(coll, wkr, handler)

            Return coll

        End Function

        Private Shared Function InternalLoadOnlyStatut(statut As String, handler As EventHandler(Of DataProcessingEventArgs)) As CheptelAnoBellemexCollection
            Dim wkr As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim coll As CheptelAnoBellemexCollection = NewInstance()

            ConnectDataProcessingEvents(coll, wkr, handler)

            Dim dt As DataTable = wkr.GetDataTable(handler, CommandType.StoredProcedure, "stats.sp_getcol_V_ANO_CHEP_BELLEMEX_OnlyStatut",
                                                   New SqlParameter("@Statut", statut))

            ' As in the department loader, a missing table turns the result into Nothing instead
            ' of an empty collection.
            If dt Is Nothing Then
                coll = Nothing
            Else
                coll.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(coll, wkr, handler)

            Return coll

        End Function

#End Region

    End Class

End Namespace
