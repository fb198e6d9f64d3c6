' Describes a Détenteur loaded from a single stored-procedure row; its country and number are held
' by BaseDetenteur, and it has a lazily loaded collection of conduct periods. Load and
' ReloadDataRow both go through ReadData, so a reload fetches the same row again. The
' _Loaded_PeriodesConduite flag and the collection travel together. FillEntityFromDataRow clears
' both, the PeriodesConduite getter sets both, and the serializer writes both, so a restored copy
' keeps any periods already fetched.
Namespace Belterex

<Serializable()> _
Public NotInheritable Class Detenteur
    Inherits BaseDetenteur
    Implements GallaTor.Objets.Core.ICopyable(Of Detenteur)

    ''' <summary>
    ''' Set to True once PeriodesConduite has queried the database, even when that query returned
    ''' nothing; this keeps the getter from querying again.
    ''' </summary>
    Private _Loaded_PeriodesConduite As Boolean
    ''' <summary>
    ''' Nothing until the first read of PeriodesConduite. Afterwards it is never Nothing, since an
    ''' empty collection replaces a missing result.
    ''' </summary>
    Private _PeriodesConduite As PeriodeConduiteCheptelCollection

#Region " Constructeurs "

    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub

    '''' <summary>
    '''' Private Ctor. for serialization
    '''' </summary>
    Private Sub New( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData( _
    ByVal info As Runtime.Serialization.SerializationInfo, _
    ByVal context As Runtime.Serialization.StreamingContext _
    )
        MyBase.GetObjectData(info, context)
    End Sub

    '''' <summary>
    '''' Override InternalSerializeOwnedData : entry point to serialize owned data
    '''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData( _
    ByVal writer As GallaTor.FastSerializer.SerializationWriter, _
    ByVal context As Object _
    )
        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        Else
            MyBase.InternalSerializeOwnedData(writer, context)
            ' The flag is written first, then the collection; InternalDeserializeOwnedData reads
            ' them in this order after the base data.
            writer.Write(Me._Loaded_PeriodesConduite)
            writer.WriteObject(Me._PeriodesConduite)
        End If
    End Sub

    '''' <summary>
    '''' Override InternalDeserializeOwnedData : entry point to deserialize owned data
    '''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData( _
    ByVal reader As GallaTor.FastSerializer.SerializationReader, _
    ByVal context As Object _
    )
        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        Else
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                Me._Loaded_PeriodesConduite = .ReadBoolean()
                Me._PeriodesConduite = DirectCast(.ReadObject(), PeriodeConduiteCheptelCollection)
            End With
        End If
    End Sub

#End Region

#Region " Public properties "

    Public Function Copy() As Detenteur Implements GallaTor.Objets.Core.ICopyable(Of Detenteur).Copy
        Return DirectCast(MyBase.CopyCore(), Detenteur)
    End Function

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
        Get
            Return "Détenteur"
        End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
        ' Once the base has filled from the row, the cached periods are dropped, so data reloaded
        ' from a new row does not keep periods from the old one.
        MyBase.FillEntityFromDataRow(dRow, rowPosition)
        Me._Loaded_PeriodesConduite = False
        Me._PeriodesConduite = Nothing
    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
        Get
            ' Re-reads with the country and number already held, through the same query as Load.
            Return Detenteur.ReadData(MyBase.PaysDetenteur, MyBase.NumeroDetenteur)
        End Get
    End Property

    Public ReadOnly Property PeriodesConduite() As PeriodeConduiteCheptelCollection
        Get
            If (Me._Loaded_PeriodesConduite = False) Then
                ' The collection is loaded by passing this holder, and the query runs on the first
                ' read only.
                Me._PeriodesConduite = PeriodeConduiteCheptelCollection.Load(Me)

                If (Me._PeriodesConduite Is Nothing) Then
                    ' An empty collection stands in for Nothing, so callers and
                    ' PeriodesConduiteActives can enumerate without a null check.
                    Me._PeriodesConduite = PeriodeConduiteCheptelCollection.NewInstance()
                End If

                Me._Loaded_PeriodesConduite = True
            End If

            Return Me._PeriodesConduite
        End Get
    End Property

    '''' <summary>
    '''' Renvoie les périodes de conduite actives à maintenant.
    '''' </summary>
    Public ReadOnly Property PeriodesConduiteActives() As PeriodeConduiteCheptelCollection
        Get
            ' Filters the cached list, loading it first if needed, to periods whose
            ' DateFinConduite equals Nothing (the default of its type). The matches are wrapped in
            ' a new collection, and the cache itself is left unchanged.
            Return PeriodeConduiteCheptelCollection.NewInstance( _
            Me.PeriodesConduite.Where(Function(p) p.DateFinConduite = Nothing) _
            )
        End Get
    End Property

#End Region

    Private Shared Function ReadData(ByVal codePays As String, ByVal numDetenteur As String) As DataRow
        Return Lordaren.Belterex.Data.BelterexDataWorker.NewInstance().GetDataRow( _
        CommandType.StoredProcedure, _
        "belterex.sp_get_DETENTEUR", _
        New Microsoft.Data.SqlClient.SqlParameter("@PaysDetenteur", codePays), _
        New Microsoft.Data.SqlClient.SqlParameter("@NumDetenteur", numDetenteur) _
        )
    End Function

    Public Shared Function Load(ByVal codePays As String, ByVal numDetenteur As String) As Detenteur
        Dim dRow As DataRow

        ' Returns Nothing when the procedure yields no row.
        dRow = Detenteur.ReadData(codePays, numDetenteur)

        If dRow Is Nothing Then
            Return Nothing
        Else
            Return New Detenteur(dRow, 1)
        End If
    End Function

End Class

End Namespace
