' Reads the rows of an Excel worksheet through OLE DB into a collection of import entities, each
' holding a third-party identifier taken from the sheet's "id" column. LoadExcel builds the
' connection string, creates the collection with the requested type, selects every row of the
' sheet and fills the collection. When an item is inserted, AfterInsertItem gives it the
' collection's default type, which rebuilds its identifier and looks up the matching Tiers. Each
' item caches that lookup in _Tiers, guarded by _LoadedTiers, so it runs once until
' InitializeTiers resets it. A collection built from a query result sets a flag around its
' initialization so its items keep their existing type.
Imports Lordaren.InterServices.Data

Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.OleDb
Imports System.Linq
Imports System.Security
Imports System.Runtime.Serialization

Imports GallaTor
Imports GallaTor.Objets.Core
Imports GallaTor.Data
Imports GallaTor.Data.Common

Imports Lordaren.Core.Data
Imports Lordaren.Core.Objets


Namespace Lordaren.InterServices.Objets

    <Serializable()> _
    Public NotInheritable Class ImportTiers
        Inherits DataEntity
        Implements ICopyable(Of ImportTiers)
#Region "Fields"
        ''' <summary>
        ''' Stays Nothing when the "id" cell is null; the lookup and IdentiteEntiteMetier both
        ''' handle that case.
        ''' </summary>
        Private _NumeroTiers As IdentifiantTiers
        Private _Tiers As Tiers
        ''' <summary>
        ''' Separates "not looked up yet" from "looked up and found nothing", since _Tiers is
        ''' Nothing in both cases.
        ''' </summary>
        Private _LoadedTiers As Boolean
        ''' <summary>
        ''' Type given to IdentiteTiers values; only InitializeTiers sets it, so it holds the enum's
        ''' default value until then.
        ''' </summary>
        Private _InitTypeTiers As TypeTiersEnum
#End Region

#Region "Constructeurs"
        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur utilisé lors de l'initialisation de la collection à partir d'une DataTable
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Constructeur requis pour la serialization / deserialization, typiquement en .NET remoting 
        ''' ou en session ASP.NET
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "ISerialization"
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region "IDataSerializable"
        ''' <summary>
        ''' The field order written here must match the read order in InternalDeserializeOwnedData
        ''' exactly.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            ' Write the fields.
            With writer
                .WriteObject(_NumeroTiers)
                .WriteObject(_Tiers)
                .Write(_LoadedTiers)
                ' The enum is written as a compact Int32, and the reader casts ReadOptimizedInt32
                ' back to TypeTiersEnum.
                .WriteOptimized(CType(_InitTypeTiers, Int32))
            End With
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)
            ' Read the fields.
            With reader
                ' Reads in the same order as the writes: identifier, cached Tiers, loaded flag,
                ' then type.
                _NumeroTiers = DirectCast(.ReadObject(), IdentifiantTiers)
                _Tiers = DirectCast(.ReadObject(), Tiers)
                _LoadedTiers = .ReadBoolean()
                _InitTypeTiers = DirectCast(.ReadOptimizedInt32(), TypeTiersEnum)
            End With
        End Sub
#End Region

#Region "ICopy"
        Public Shadows Function Copy() As ImportTiers Implements ICopyable(Of ImportTiers).Copy
            Return DirectCast(MyBase.CopyCore(), ImportTiers)
        End Function
#End Region

#Region "DataEntity"
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Return Nothing is reached only if ThrowNoReloadSupportException returns without
                ' throwing.
                ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            ' When this runs from the row constructor, _InitTypeTiers still has its default value,
            ' so the identifier gets its real type later in InitializeTiers.
            _NumeroTiers = If(False = dRow.IsNull("id"), New IdentifiantTiers(dRow("id").ToString(), _InitTypeTiers), Nothing)
        End Sub

        ''' <summary>
        ''' Returns an empty string when the row had no id, so callers get text in every case.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                If _NumeroTiers IsNot Nothing Then
                    Return _NumeroTiers.ToString()
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Tiers pour importation"
            End Get
        End Property
#End Region

#Region "Propriétés"
        Public ReadOnly Property NumeroTiers() As IdentifiantTiers
            Get
                Return _NumeroTiers
            End Get
        End Property

        ''' <summary>
        ''' Si le tiers a été trouvé, retourne le tiers
        ''' </summary>
        Public ReadOnly Property Tiers() As Tiers
            Get
                ' The lookup runs on first read only; later reads return the cached value.
                Me.LoadTiers()
                Return _Tiers
            End Get
        End Property

        Public ReadOnly Property TiersIsValid() As Boolean
            Get
                ' Reading Tiers here can start the lookup; the result is False when there is no
                ' identifier or the lookup gave nothing.
                Return Tiers IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Clears the cache, retypes the identifier and then loads at once, so the Tiers matches
        ''' the new type.
        ''' </summary>
        Friend Sub InitializeTiers(ByVal typeTiers As TypeTiersEnum)
            _LoadedTiers = False
            _InitTypeTiers = typeTiers
            If _NumeroTiers IsNot Nothing Then
                ' Example: a row with id 123 is first built with the default type;
                ' InitializeTiers(t) rebuilds it as IdentifiantTiers(123's Numero, t) so the
                ' lookup uses type t.
                _NumeroTiers = New IdentifiantTiers(_NumeroTiers.Numero, _InitTypeTiers)
            End If
            Me.LoadTiers()
        End Sub
#End Region

#Region "Méthodes"
        Private Sub LoadTiers()
            If _LoadedTiers = False Then
                ' The item is marked loaded even when there is no identifier or no match, so a
                ' failed lookup is not repeated.
                _Tiers = If(_NumeroTiers Is Nothing, Nothing, Tiers.LoadTiers(_NumeroTiers))
                _LoadedTiers = True
            End If
        End Sub
#End Region
    End Class

    <Serializable()> _
    Public NotInheritable Class ImportTiersCollection
        Inherits BaseDataEntityCollection(Of ImportTiers)

        ''' <summary>
        ''' Type pushed into each inserted item unless _ConserverTypeTiers is set.
        ''' </summary>
        Private _DefautTypeTiers As TypeTiersEnum
        ''' <summary>
        ''' True only while NewInstance(queryResult) initializes the collection.
        ''' </summary>
        Private _ConserverTypeTiers As Boolean

#Region "Constructeur"
        ''' <summary>
        ''' Constructeur par défaut
        ''' </summary>
        Private Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Constructeur requis pour la serialization / deserialization, typiquement en .NET remoting 
        ''' ou en session ASP.NET
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Propriétés"
        Private Property DefautTypeTiers() As TypeTiersEnum
            Get
                Return _DefautTypeTiers
            End Get
            Set(ByVal value As TypeTiersEnum)
                _DefautTypeTiers = value
            End Set
        End Property
#End Region

#Region "ISerialization"
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub
#End Region

#Region "BaseDataEntityCollection<>"
        ''' <summary>
        ''' Calling InitializeTiers here makes each insert trigger a Tiers lookup, so filling a
        ''' large sheet performs one lookup per row.
        ''' </summary>
        Protected Overrides Sub AfterInsertItem(ByVal index As Integer, ByVal item As ImportTiers)
            If item Is Nothing Then
                Throw New ArgumentNullException("item")
            End If

            ' Every item added to the collection takes the collection's default type. Items of a
            ' collection built from a query result keep their own type.
            If Not _ConserverTypeTiers Then
                item.InitializeTiers(DefautTypeTiers)
            End If
            MyBase.AfterInsertItem(index, item)
        End Sub

#Region "Shared Constructors"
        Private Shared Function NewInstance() As ImportTiersCollection
            Return New ImportTiersCollection
        End Function

        ''' <summary>
        ''' The only public way to set DefautTypeTiers; it must be set before any insert for items
        ''' to receive it.
        ''' </summary>
        Public Shared Function NewInstance(ByVal typeTiers As TypeTiersEnum) As ImportTiersCollection
            Dim oCol As ImportTiersCollection = NewInstance()
            oCol.DefautTypeTiers = typeTiers
            Return oCol
        End Function

        Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of ImportTiers)) As ImportTiersCollection
            Dim oCol As ImportTiersCollection = NewInstance()
            ' The flag is raised around InitializeCollection so the copied items keep their
            ' identifiers and loaded Tiers, then lowered so later adds take DefautTypeTiers, which
            ' here keeps the enum's default value.
            oCol._ConserverTypeTiers = True
            oCol.InitializeCollection(queryResult)
            oCol._ConserverTypeTiers = False
            Return oCol
        End Function
#End Region

#Region "Shared Methods"
        ''' <summary>
        ''' Both Load overloads check their arguments and pass to LoadExcel; this one passes no
        ''' progress handler.
        ''' </summary>
        Public Shared Function Load(sExcelFileName As String, sNomFeuille AS string, typeTiers as TypeTiersEnum) as ImportTiersCollection
            If sExcelFileName Is Nothing Then
                Throw new ArgumentNullException("sExcelFileName")
            End If
            If sNomFeuille Is Nothing Then
                Throw new ArgumentNullException("sNomFeuille")
            End If

            Return LoadExcel(sExcelFileName, sNomFeuille, typeTiers, Nothing)
        End Function

        Public Shared Function Load(sExcelFileName As String, sNomFeuille AS string, typeTiers as TypeTiersEnum, handler As EventHandler(Of DataProcessingEventArgs)) as ImportTiersCollection
            If sExcelFileName Is Nothing Then
                Throw new ArgumentNullException("sExcelFileName")
            End If
            If sNomFeuille Is Nothing Then
                Throw new ArgumentNullException("sNomFeuille")
            End If

            Return LoadExcel(sExcelFileName, sNomFeuille, typeTiers, handler)
        End Function

        Private Shared Function LoadExcel(sExcelFileName As String, sNomFeuille AS string, typeTiers as TypeTiersEnum, handler As EventHandler(Of DataProcessingEventArgs)) as ImportTiersCollection
            If sExcelFileName Is Nothing Then
                Throw new ArgumentNullException("sExcelFileName", sExcelFileName)
            End If
            If sNomFeuille Is Nothing Then
                Throw new ArgumentNullException("sNomFeuille", sNomFeuille)
            End If

            ' Uses the Jet 4.0 provider for Excel 8.0 workbooks; HDR=Yes takes the first row as
            ' column names, which is how the "id" column is found, and IMEX=1 reads mixed-type
            ' columns as text.
            Dim sConnectionString As String = OleDBWorker.BuildConnectionString("Microsoft.Jet.OLEDB.4.0", _
                                                                                sExcelFileName, _
                                                                                ";Extended Properties=""Excel 8.0;HDR=Yes;IMEX=1""")
            Dim dtWorker As MiscOleDBDataWorker = MiscOleDBDataWorker.NewInstance()
            dtWorker.ChaineConnexion = sConnectionString

            ' The collection is created with typeTiers before the data is read, so the items
            ' inserted by Fill get that type.
            Dim oCol As ImportTiersCollection = ImportTiersCollection.NewInstance(typeTiers)
            ' The same handler is connected to the collection and the worker here, and
            ' disconnected after the read.
            ConnectDataProcessingEvents(oCol, dtWorker, handler)

            ' The sheet name is placed in brackets with a "$" suffix, the form Jet uses to name a
            ' whole worksheet as a table.
            Dim dt As DataTable = dtWorker.GetDataTable(handler, CommandType.Text, "SELECT * FROM [" & sNomFeuille & "$];")
            ' When no table comes back, the caller receives Nothing instead of an empty
            ' collection.
            If dt Is Nothing Then
                oCol = Nothing
            Else
                oCol.Fill(True, dt)
            End If

            DisconnectDataProcessingEvents(oCol, dtWorker, handler)
            Return oCol
        End Function
#End Region
#End Region

    End Class
End Namespace
