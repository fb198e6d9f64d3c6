' Holds InstructionSql entities. A collection is built empty, from an existing sequence, or loaded
' for one Table through the stored procedure progs.sp_getcol_MAJIC_INSTRUCTIONSQL_Table. Both Load
' overloads go through InternalLoad. InternalLoad rejects a missing table, creates a data worker
' and an empty collection, connects the processing events to the optional handler, fetches a
' DataTable filtered by the table's IdTable, fills the collection and disconnects the events. If
' the fetch gives no table, Load returns Nothing rather than an empty collection.
Imports GallaTor.Objets
Imports GallaTor.Extensions
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient

Namespace MajIC

    ''' <summary>Collection d'instructions SQL</summary>
    <Serializable()> _
    Public NotInheritable Class InstructionSqlCollection
        Inherits BaseBelterexUpdatableDataEntityCollection(Of InstructionSql)

#Region " Constructeur(s) "

        ''' <summary>Constructeur par défaut</summary>
        Private Sub New()
            ' Private, so instances come only from NewInstance or Load.
            MyBase.New()
        End Sub

        ''' <summary>Constructeur de désérialisation</summary>
        Private Sub New _
            (ByVal info As System.Runtime.Serialization.SerializationInfo, _
             ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " GetObjectData "

        ''' <summary>Sérialisation</summary>
        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData _
         (ByVal info As System.Runtime.Serialization.SerializationInfo, _
          ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " New "

        ''' <summary>Créer une nouvelle collection vide.</summary>
        Public Shared Shadows Function NewInstance() As InstructionSqlCollection
            Return New InstructionSqlCollection
        End Function

        ''' <summary>Créer une nouvelle collection à partir d'une autre ensemble de données existante.</summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of InstructionSql)) As InstructionSqlCollection
            Dim coll As InstructionSqlCollection = InstructionSqlCollection.NewInstance()
            ' Starts empty and then adds the given instructions, so both factories share one
            ' construction path.
            coll.InitializeCollection(queryResult)
            Return coll
        End Function

#End Region

#Region " Load "

        ''' <summary>Créer et charger une collection </summary>
        Public Shared Function Load(ByVal tbl As Table) As InstructionSqlCollection
            Return InternalLoad(tbl, Nothing)
        End Function

        ''' <summary>
        ''' The handler is passed both to the event connection and to GetDataTable.
        ''' </summary>
        Public Shared Function Load(ByVal tbl As Table, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As InstructionSqlCollection
            Return InternalLoad(tbl, handler)
        End Function

        Private Shared Function InternalLoad(ByVal tbl As Table, _
         ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As InstructionSqlCollection

            ' Checked first, so a missing table throws before any data worker or query is created.
            If (tbl Is Nothing) Then
                Throw (New ArgumentNullException("tbl"))
            End If

            Dim dataWorker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim coll As InstructionSqlCollection = InstructionSqlCollection.NewInstance()
            InstructionSqlCollection.ConnectDataProcessingEvents(coll, dataWorker, handler)
            ' Filters by the given table: its IdTable goes to the procedure as @CdTable.
            Dim dt As DataTable = dataWorker.GetDataTable _
                (handler, CommandType.StoredProcedure, "progs.sp_getcol_MAJIC_INSTRUCTIONSQL_Table", _
                 New SqlParameter("@CdTable", tbl.IdTable))
            ''Si erreur lors du chargement
            If (dt Is Nothing) Then
                ' A failed read returns Nothing, while a table with no instructions gives an empty
                ' collection.
                coll = Nothing
            Else
                'Chargement de la collection à partir du datatable 
                coll.Fill(True, dt)
            End If
            ' Runs on both branches and matches the connection made before the fetch.
            InstructionSqlCollection.DisconnectDataProcessingEvents(coll, dataWorker, handler)
            Return (coll)

        End Function

#End Region

    End Class

End Namespace
