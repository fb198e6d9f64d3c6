' Maps one follow-up entry of an edition history, keyed by CdEditHisto and Rang, to the database
' through EdeDataWorker stored procedures, and groups such entries in a collection. The entity
' reads its row through ReadData and copies it column by column. It saves through one action
' procedure driven by a one-character mode, and asks the database for the highest existing rank of
' its history. The collection loads every entry of one history code. Whenever its list changes, it
' makes each active entry reload its maximum rank before listeners are notified.
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Data
Imports SqlClient = Microsoft.Data.SqlClient

Namespace Elevage.Editions


#Region " Classe EditHistoSuiviElevage "

''' <summary>
''' Follow-up entry identified by the pair CodeEditHisto and Rang.
''' </summary>
<Serializable()>
Public NotInheritable Class EditHistoSuiviElevage
    Inherits GallaTor.Objets.Editions.SqlServer.SqlServerBaseEditHistoSuivi

    Public Sub New()
        MyBase.New()
    End Sub

#Region " Constructeurs complémentaires "

    ''' <summary>
    ''' Used by Load with the row returned by ede.sp_get_EDI_HISTO_SUIVI.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

#End Region

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

#Region " Implémentation des propriétés MustOverride "

    ''' <summary>
    ''' Reloading reads the row again using the entity's current CodeEditHisto and Rang, so it
    ''' depends on both being set.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            Return ReadData(Me.CodeEditHisto, Me.Rang)
        End Get
    End Property

    Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
        Get
            Return EdeDataWorker.NewInstance()
        End Get
    End Property

#End Region

#Region " Implémentation des fonctions MustOverride "

    Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
        Dim p0 As New SqlClient.SqlParameter("@MODE", SqlDbType.Char, 1)
        Dim p1 As New SqlClient.SqlParameter("@CdEditHisto", SqlDbType.Int)
        Dim p2 As New SqlClient.SqlParameter("@Rang", SqlDbType.TinyInt)
        Dim p3 As New SqlClient.SqlParameter("@DtHeEdition", SqlDbType.DateTime)
        Dim p4 As New SqlClient.SqlParameter("@SuiviReponse", SqlDbType.Bit)
        Dim p5 As New SqlClient.SqlParameter("@CdReponse", SqlDbType.Char, 2)
        Dim p6 As New SqlClient.SqlParameter("@DtReponse", SqlDbType.DateTime)

        p0.Value = FillParameter(mode)
        p1.Value = FillParameter(Me.CodeEditHisto)
        ' Rang is a Byte, which matches the TinyInt range of 0 to 255.
        p2.Value = Me.Rang
        p3.Value = FillParameter(Me.DateHeureEdition)
        p4.Value = FillParameter(Me.SuiviReponse)
        p5.Value = FillParameter(Me.CodeReponse)
        p6.Value = FillParameter(Me.DateReponse)


        ' Parameters are bound by name in this stored procedure call; the base class turns the
        ' QueryResult into the Boolean returned here.
        Dim result As GallaTor.Data.QueryResult = ExecuteNonQuery(CommandType.StoredProcedure, "ede.Action_EDI_HISTO_SUIVI", p0, p1, p2, p3, p4, p6, p5)

        Return MyBase.ProcessEntityWithUpdateResults(result)
    End Function

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        ' A null row throws. Each column is copied only when it is not DBNull, so a null column
        ' leaves the matching property at its current value.
        If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

        If Not dRow.IsNull("CdEditHisto") Then Me.CodeEditHisto = dRow.Item("CdEditHisto")
        If Not dRow.IsNull("Rang") Then Me.Rang = dRow.Item("Rang")
        If Not dRow.IsNull("DtHeEdition") Then Me.DateHeureEdition = dRow.Item("DtHeEdition")
        If Not dRow.IsNull("SuiviReponse") Then Me.SuiviReponse = dRow.Item("SuiviReponse")
        If Not dRow.IsNull("CdReponse") Then Me.CodeReponse = dRow.Item("CdReponse").ToString()
        If Not dRow.IsNull("DtReponse") Then Me.DateReponse = dRow.Item("DtReponse")
    End Sub

    ''' <summary>
    ''' Returns the highest Rang the database holds for this CodeEditHisto, or 0 when the worker
    ''' returns Nothing; CByte throws an OverflowException on a value above 255.
    ''' </summary>
    Protected Overrides Function LoadRangMaximum() As Byte
        Dim resExecuteScalar As Object

        resExecuteScalar = EdeDataWorker.NewInstance().ExecuteScalar(CommandType.StoredProcedure, "ede.sp_getmax_EDI_HISTO_SUIVI", _
            New SqlClient.SqlParameter("@CdEditHisto", Me.CodeEditHisto))
        If resExecuteScalar IsNot Nothing Then
            Return CByte(resExecuteScalar)
        Else
            Return 0
        End If
    End Function

#End Region

    ''' <summary>
    ''' Shared by Load and ReloadDataRow, so both read the row through the same procedure and key.
    ''' </summary>
    Private Shared Function ReadData(ByVal cdEditHisto As Integer, ByVal rang As Byte) As DataRow
        Return EdeDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "ede.sp_get_EDI_HISTO_SUIVI", _
            New SqlClient.SqlParameter("@CdEditHisto", cdEditHisto), _
            New SqlClient.SqlParameter("@Rang", rang))
    End Function

    ''' <summary>
    ''' Returns Nothing when no row matches, and passes 1 as the row position.
    ''' </summary>
    Public Shared Function Load(ByVal cdEditHisto As Integer, ByVal rang As Byte) As EditHistoSuiviElevage
        Dim dr As DataRow = ReadData(cdEditHisto, rang)
        If dr IsNot Nothing Then
            Return New EditHistoSuiviElevage(dr, 1)
        Else
            Return Nothing
        End If
    End Function

End Class

#End Region

#Region " Classe EditHistoSuiviElevageCollection "

''' <summary>
''' Collection de <see cref="EditHistoSuiviElevage"/>
''' </summary>
<Serializable()>
Public NotInheritable Class EditHistoSuiviElevageCollection
    Inherits BaseUpdatableDataEntityCollection(Of EditHistoSuiviElevage)

    Private Sub New()
        MyBase.New()
    End Sub

    Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub

    Protected Overrides ReadOnly Property UpdateDataWorker() As GallaTor.Data.DBWorker
        Get
            Return EdeDataWorker.NewInstance()
        End Get
    End Property

    ''' <summary>
    ''' Before listeners see the change, each active item reloads its maximum rank. This runs
    ''' between LockListChangedEvent and UnlockListChangedEvent, and the Guid returned by the lock
    ''' is handed back to release it.
    ''' </summary>
    Protected Overrides Sub OnListChanged(ByVal e As System.ComponentModel.ListChangedEventArgs)
        Dim myGuid As Guid = MyBase.LockListChangedEvent()

        For Each item As EditHistoSuiviElevage In MyBase.ActiveItems
            item.ForceReloadRangMaximum()
        Next

        MyBase.UnlockListChangedEvent(myGuid)

        ' The base notification is raised only after the lock is released.
        MyBase.OnListChanged(e)
    End Sub

    Public Shared Function NewInstance() As EditHistoSuiviElevageCollection
        Return New EditHistoSuiviElevageCollection()
    End Function

    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of EditHistoSuiviElevage)) As EditHistoSuiviElevageCollection
        Dim nc As EditHistoSuiviElevageCollection = NewInstance()
        nc.InitializeCollection(queryResult)
        Return nc
    End Function

    Public Shared Function Load(ByVal cdEditHisto As Integer) As EditHistoSuiviElevageCollection
        Return InternalLoad(cdEditHisto, Nothing)
    End Function

    Public Shared Function Load(ByVal cdEditHisto As Integer, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoSuiviElevageCollection
        Return InternalLoad(cdEditHisto, handler)
    End Function

    ''' <summary>
    ''' A code of zero or less returns an empty collection without querying the database or
    ''' connecting events. A table that is Nothing returns Nothing instead.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal cdEditHisto As Integer, ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As EditHistoSuiviElevageCollection
        If cdEditHisto <= 0 Then
            Return New EditHistoSuiviElevageCollection()
        End If

        Dim dw As EdeDataWorker = EdeDataWorker.NewInstance()

        Dim hc As EditHistoSuiviElevageCollection
        hc = NewInstance()
        ConnectDataProcessingEvents(hc, dw, handler)

        ' Every follow-up entry of the given history code is read in one call.
        Dim dt As DataTable = dw.GetDataTable(handler, _
                                        CommandType.StoredProcedure, _
                                        "ede.sp_getcol_EDI_HISTO_SUIVI", _
                                        New SqlClient.SqlParameter("@CdEditHisto", cdEditHisto))
        If dt Is Nothing Then
            hc = Nothing
        Else
            hc.Fill(True, dt)
        End If

        DisconnectDataProcessingEvents(hc, dw, handler)
        Return hc
    End Function

End Class

#End Region

End Namespace
