' Represents one row of the miscellaneous SIG reference parameters, keyed by a parameter code and
' a value and carrying a label. Load runs a stored procedure for that pair and hands the row to
' the private constructor. FillEntityFromDataRow then copies the three columns into the fields.
' ReloadDataRow uses the same pair to fetch the row again. The three fields go through the fast
' serializer in a fixed order, and reading must follow that same order.
Imports Lordaren.Belterex.Data
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Runtime.Serialization

Namespace Belterex

    <Serializable()> _
    Public NotInheritable Class RefSigDivers
        Inherits DataEntity
        Implements GallaTor.Objets.Core.ICopyable(Of RefSigDivers)

#Region "Attributs"
        Private _CodeParam As String
        Private _ValParam As String
        Private _LibParam As String
#End Region

#Region "Constructeurs"
        ''' <summary>
        ''' Load calls this with row position 1. The fields are not set here; they are set in
        ''' FillEntityFromDataRow and during deserialization.
        ''' </summary>
        Private Sub New(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region "Serialization"
        <System.Security.SecurityCritical(), System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Writes the base data first, then code, value and label. InternalDeserializeOwnedData
        ''' reads them back in exactly this order, so adding or moving a field means changing both
        ''' methods together.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(Me._CodeParam)
            writer.WriteOptimized(Me._ValParam)
            writer.WriteOptimized(Me._LibParam)
        End Sub
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                Me._CodeParam = .ReadOptimizedString()
                Me._ValParam = .ReadOptimizedString()
                Me._LibParam = .ReadOptimizedString()
            End With
        End Sub
#End Region

        Public Function Copy() As RefSigDivers Implements GallaTor.Objets.Core.ICopyable(Of RefSigDivers).Copy
            Return CType(MyBase.CopyCore(), RefSigDivers)
        End Function

#Region "Propriétés"
        ''' <summary>
        ''' Joins code and value with two spaces, a hyphen and a space. For example, code "A" and
        ''' value "B" give "A  - B".
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me._CodeParam & "  - " & Me._ValParam
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Références diverses (SIG)"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            ' ToString turns a DBNull column into an empty string, so a null column becomes ""
            ' rather than Nothing.
            _CodeParam = dRow("COPARA").ToString
            _ValParam = dRow("VAPARA").ToString
            _LibParam = dRow("LIPARA").ToString
        End Sub
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Re-reads the row using the current code and value. It returns whatever ReadData
                ' yields for that pair.
                Return RefSigDivers.ReadData(_CodeParam, _ValParam)
            End Get
        End Property

        Public ReadOnly Property CodeParam() As String
            Get
                Return Me._CodeParam
            End Get
        End Property

        Public ReadOnly Property ValParam() As String
            Get
                Return Me._ValParam
            End Get
        End Property

        Public ReadOnly Property LibParam() As String
            Get
                Return Me._LibParam
            End Get
        End Property
#End Region

#Region "Chargement"
        Private Shared Function ReadData(ByVal codeParam As String, ByVal valParam As String) As System.Data.DataRow
            Dim workerDB As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Return workerDB.GetDataRow(System.Data.CommandType.StoredProcedure, _
                        "belterex.sp_get_RFPADI", _
                        New Microsoft.Data.SqlClient.SqlParameter("@COPARA", codeParam), _
                        New Microsoft.Data.SqlClient.SqlParameter("@VAPARA", valParam))
        End Function
        Public Shared Function Load(ByVal codeParam As String, ByVal valParam As String) As RefSigDivers
            Dim dRow As System.Data.DataRow = RefSigDivers.ReadData(codeParam, valParam)
            ' No row for the pair gives Nothing instead of an entity, so callers must test the
            ' result before use.
            If dRow Is Nothing Then Return Nothing
            Return New RefSigDivers(dRow, 1)
        End Function
#End Region

    End Class

End Namespace
