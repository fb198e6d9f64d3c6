Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization

Namespace MajIC

    ''' -----------------------------------------------------------------------------
    ''' Project	 : Lordaren.Elevage.Objets
    ''' Class	 : MajIC.TableCollection
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Représente la collection de tables rattachées à un processus de mise à jour des tables
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    <Serializable()>
    Public NotInheritable Class TableCollection
        Inherits BaseBelterexUpdatableDataEntityCollection(Of Table)

#Region " Constructors "

        ''' <summary>
        ''' Constructeur privé de collection d'entité
        ''' </summary>
        Private Sub New()
            ' Private; instances come from NewInstance or Load.
            MyBase.New()
        End Sub

#End Region

#Region " Serialization "

        ''' <summary>
        ''' Constructeur privé de désérialisation
        ''' </summary>
        ''' <param name="info"></param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Serializes the object
        ''' </summary>
        ''' <param name="info">info</param>
        ''' <param name="context">context</param>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("vbnet", "ua0001")>
        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(
            ByVal info As SerializationInfo,
            ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Shared "

        Public Shared Function NewInstance() As TableCollection
            Return New TableCollection()
        End Function

        ''' <summary>
        ''' Crée une nouvelle collection à partir d'une autre collection "pré-existante"
        ''' </summary>
        ''' <param name="queryResult"></param>
        ''' <returns>Une nouvelle collection</returns>
        Public Shared Function NewInstance(
            ByVal queryResult As IEnumerable(Of Table)) As TableCollection
            ' The new collection is filled from the supplied entities instead of a database query.
            Dim col As TableCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function

        ''' <summary>
        ''' Loads every table, whatever its element. The result may be Nothing.
        ''' </summary>
        Public Shared Function Load() As TableCollection
            Return InternalLoad(Nothing)
        End Function

        Public Shared Function Load(ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TableCollection
            Return InternalLoad(handler)
        End Function

        ''' <summary>
        ''' Loads only the tables of elem. A Nothing elem throws instead of falling back to loading
        ''' every table.
        ''' </summary>
        Public Shared Function Load(ByVal elem As Element) As TableCollection
            Return InternalLoad(elem, Nothing)
        End Function

        Public Shared Function Load(ByVal elem As Element, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TableCollection
            Return InternalLoad(elem, handler)
        End Function

        ''' <summary>
        ''' Charge les tables rattachées à un "élément de configuration"
        ''' </summary>
        ''' <param name="elem">élément de type "element de configuration"à rattacher</param>
        ''' <returns>La collection de tables correspondant à l'élément "element de configuration" en question ou null s'il n'y en a pas</returns>
        Private Shared Function InternalLoad(
            ByVal elem As Element,
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TableCollection

            ' Checked first so that no worker or collection is created for an invalid call.
            If (elem Is Nothing) Then
                Throw New ArgumentNullException("elem")
            End If

            Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance
            Dim tableCol As TableCollection = NewInstance()

            ' Events are connected before the query so the handler receives its progress. They are
            ' disconnected once loading is done.
            ConnectDataProcessingEvents(tableCol, dao, handler)

            Dim dtb As DataTable = dao.GetDataTable(handler, CommandType.StoredProcedure,
                                       "progs.sp_getcol_MAJIC_TABLES_Element",
                                       New SqlParameter("@CdElement", elem.IdElement))

            ' The caller gets Nothing, not an empty collection, when the query returns no
            ' DataTable.
            If (dtb Is Nothing) Then
                tableCol = Nothing
            Else
                tableCol.Fill(True, dtb)
            End If

            DisconnectDataProcessingEvents(tableCol, dao, handler)

            Return tableCol

        End Function

        ''' <summary>
        ''' Private Load collection data
        ''' </summary>
        ''' <returns>La collection de toutes les tables ou null</returns>
        Private Shared Function InternalLoad(
            ByVal handler As EventHandler(Of DataProcessingEventArgs)) As TableCollection

            ' Same sequence as the per-element load, without the @CdElement filter.
            Dim dao As BelterexDataWorker = BelterexDataWorker.NewInstance
            Dim tableCol As TableCollection = NewInstance()

            ConnectDataProcessingEvents(tableCol, dao, handler)

            Dim dtb As DataTable = dao.GetDataTable(handler, CommandType.StoredProcedure,
                                       "progs.sp_getcol_MAJIC_TABLES")

            If (dtb Is Nothing) Then
                tableCol = Nothing
            Else
                tableCol.Fill(True, dtb)
            End If

            DisconnectDataProcessingEvents(tableCol, dao, handler)

            Return tableCol

        End Function

#End Region

    End Class

End Namespace
