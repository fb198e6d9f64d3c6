' Represents one entry cause read from the Belterex database as a code and a label, and gives
' shared lookup by code. Each instance is filled from a data row, written and read by the fast
' serializer in a fixed field order, and can reload its row through a stored procedure keyed on
' its code. Lookups go through a private dictionary built lazily on first use from
' CauseEntreeCollection.Load and kept in a shared field. The first call to GetCauseEntree or
' CauseEntreeExists therefore pays for the database query, and later calls read memory only.
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient

Namespace Belterex

    <Serializable()> _
    Public NotInheritable Class CauseEntree
        Inherits DataEntity
        Implements ICopyable(Of CauseEntree)

#Region " MEMBRES SPECIFIQUES "

        Private _Code As String
        Private _LibEntree As String

        ''' <summary>
        ''' Shared cache of every cause keyed by code; it stays Nothing until the Dictionary
        ''' property first loads it, and nothing in this class clears it, so database changes after
        ''' that first load are not seen.
        ''' </summary>
        <NonSerialized()> Private Shared _DicCauseSortie As CauseEntreeDictionary

#End Region

#Region " CONSTRUCTEURS "

        ''' <summary>
        ''' Both constructors are private: the row constructor passes the row and its position to
        ''' DataEntity, and the second is the one ISerializable deserialization calls.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " SERIALISATION "

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Base data is written first, then the code, then the label; InternalDeserializeOwnedData
        ''' must read in this same order or the two strings end up swapped.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_Code)
            writer.WriteOptimized(_LibEntree)

        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                _Code = .ReadOptimizedString()
                _LibEntree = .ReadOptimizedString()
            End With

        End Sub

#End Region

#Region " COPIABLE "

        ''' <summary>
        ''' Shadows the base Copy to return a typed CauseEntree; the CType throws
        ''' InvalidCastException if CopyCore yields another type.
        ''' </summary>
        Public Shadows Function Copy() As CauseEntree Implements ICopyable(Of CauseEntree).Copy
            Return CType(Me.CopyCore, CauseEntree)
        End Function

#End Region

#Region " IDENTIFIABLE "

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' For example, code "12" and label "Test" give "12 (Test)".
                Return _Code & " (" & _LibEntree & ")"
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Cause d'entrée"
            End Get
        End Property

#End Region

#Region " ACCESSEURS "

        ''' <summary>
        ''' Columns CAENTR and LIBELO must exist in the row or DataRow.Item throws; a DBNull value
        ''' becomes an empty string through ToString.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            _Code = dRow.Item("CAENTR").ToString()
            _LibEntree = dRow.Item("LIBELO").ToString()

        End Sub

        ''' <summary>
        ''' Gets a fresh row for this cause by querying again with its current code.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                Return ReadData(_Code)
            End Get
        End Property

        Public ReadOnly Property Code() As String
            Get
                Return _Code
            End Get
        End Property

        Public ReadOnly Property Libelle() As String
            Get
                Return _LibEntree
            End Get
        End Property

#End Region

#Region " ENTITE DICTIONNAIRE "

        ''' <summary>
        ''' Runs the stored procedure with the code as its single parameter and returns the row the
        ''' worker gives back for it.
        ''' </summary>
        Private Shared Function ReadData(ByVal code As String) As DataRow
            Dim daw As SqlServerWorker = BelterexDataWorker.NewInstance
            Return daw.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_RFSIPG", _
                New SqlParameter("@CASORT", code))
        End Function

        <Serializable()> _
        Private NotInheritable Class CauseEntreeDictionary
            Inherits Dictionary(Of String, CauseEntree)

            Private Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Keys each cause by its Code; a repeated code makes Add throw ArgumentException, and
            ''' queryResult must not be Nothing or the loop throws.
            ''' </summary>
            Public Sub New(ByVal queryResult As IEnumerable(Of CauseEntree))

                MyBase.New()

                For Each item As CauseEntree In queryResult
                    Me.Add(item.Code, item)
                Next
            End Sub

            <System.Security.SecurityCritical()> _
            Public Overrides Sub GetObjectData( _
                    ByVal info As System.Runtime.Serialization.SerializationInfo, _
                    ByVal context As System.Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub

            Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
                MyBase.New(info, context)
            End Sub

            ''' <summary>
            ''' Builds the dictionary from a full database load of the collection.
            ''' </summary>
            Public Shared Function Load() As CauseEntreeDictionary
                Return New CauseEntreeDictionary(CauseEntreeCollection.Load())
            End Function

        End Class

        ''' <summary>
        ''' Returns Nothing for an unknown code rather than throwing; a Nothing code makes
        ''' ContainsKey throw ArgumentNullException.
        ''' </summary>
        Public Shared Function GetCauseEntree(ByVal code As String) As CauseEntree
            If Not Dictionary.ContainsKey(code) Then Return Nothing
            Return Dictionary(code)
        End Function

        Private Shared ReadOnly Property Dictionary() As CauseEntreeDictionary
            Get
                ' If the load throws, the field stays Nothing and the next access tries again.
                If _DicCauseSortie Is Nothing Then
                    _DicCauseSortie = CauseEntreeDictionary.Load()
                End If
                Return _DicCauseSortie
            End Get
        End Property

        Public Shared Function CauseEntreeExists(ByVal code As String) As Boolean
            Return Dictionary.ContainsKey(code)
        End Function

#End Region

    End Class

End Namespace
