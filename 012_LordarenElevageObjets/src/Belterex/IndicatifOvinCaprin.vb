' Holds one ovine/caprine marking prefix record, with its herd, prefix country and number, and
' assignment dates. Apart from deserialization and copying, instances come from Load, which runs
' belterex.sp_get_IND for a prefix and passes the returned DataRow to the private constructor.
' FillEntityFromDataRow is the override that maps that row's columns onto the fields, and
' ReloadDataRow reruns the same query by prefix. Fast serialization writes the base data followed
' by five fields in a fixed order that deserialization mirrors. A shared species reference
' dictionary is loaded lazily and reused across instances until ResetReferences clears it.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports System.Data

Namespace Belterex

    ''' <summary>
    ''' Marking prefix (country and number) assigned to a herd between a start date and an end date.
    ''' It is loaded through the belterex stored procedures.
    ''' </summary>
    <Serializable()> Public Class IndicatifOvinCaprin
        Inherits DataEntity
        Implements ICopyable(Of IndicatifOvinCaprin)

#Region " Declarations et constructeurs "

        ''' <summary>
        ''' Herd the prefix belongs to, built from the row's CpCheptel and Cheptel columns.
        ''' </summary>
        Private _NumeroCheptel As IdentifiantCheptel
        Private _CpIndicatif As String
        Private _NumIndicatif As String
        Private _DtDebAff As DateTime
        ''' <summary>
        ''' End of assignment; DateTime.MinValue when the row has no end date.
        ''' </summary>
        Private _DtFinAff As DateTime

        ''' <summary>
        ''' constructeur depuis un DataRow
        ''' </summary>
        ''' <param name="dRow">le datarow</param>
        ''' <remarks></remarks>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            ' Private, so outside this class new instances from data come through Load.
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Deserialization constructor
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Methodes "

        ''' <summary>
        '''  GetObjectData
        ''' </summary>
        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>
        '''  InternalSerializeOwnedData
        ''' </summary>
        ''' <param name="writer"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            ' The herd identifier goes through WriteObject, while strings and dates use
            ' WriteOptimized; InternalDeserializeOwnedData reads these five values back in exactly
            ' this order, so adding or reordering a field means changing both methods.
            writer.WriteObject(Me._NumeroCheptel)
            writer.WriteOptimized(Me._CpIndicatif)
            writer.WriteOptimized(Me._NumIndicatif)
            writer.WriteOptimized(Me._DtDebAff)
            writer.WriteOptimized(Me._DtFinAff)

        End Sub
        ''' <summary>
        '''  InternalDeserializeOwnedData
        ''' </summary>
        ''' <param name="reader"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' The DirectCast expects the object written first by InternalSerializeOwnedData,
                ' an IdentifiantCheptel.
                Me._NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                Me._CpIndicatif = .ReadOptimizedString()
                Me._NumIndicatif = .ReadOptimizedString()
                Me._DtDebAff = .ReadOptimizedDateTime()
                Me._DtFinAff = .ReadOptimizedDateTime()
            End With

        End Sub

        ''' <summary>
        '''  Copy
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shadows Function Copy() As IndicatifOvinCaprin Implements ICopyable(Of IndicatifOvinCaprin).Copy
            ' CopyCore comes from the base class, and the cast relies on it returning an instance
            ' of this runtime type; Shadows hides the base Copy for callers typed as
            ' IndicatifOvinCaprin.
            Return DirectCast(Me.CopyCore(), IndicatifOvinCaprin)
        End Function

#End Region

#Region " Implementation IBusinessDataEntity "

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The business identity is the prefix pair joined by a space, for example "FR" and
                ' "123456" give "FR 123456"; IndicatifFormatted returns the same text.
                Return Me._CpIndicatif & " " & Me._NumIndicatif
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Indicatif de marquage ovins/caprins"
            End Get
        End Property


#End Region

#Region " Implementation DataEntity "

        ''' <summary>
        '''  FillEntityFromDataRow
        ''' </summary>
        ''' <param name="dRow"></param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            ' The column names below must match what the stored procedure returns; a missing
            ' column makes the DataRow indexer throw ArgumentException.
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' ToString turns a DBNull country or herd value into an empty string, and the
            ' IdentifiantCheptel constructor then trims both values.
            Me._NumeroCheptel = New IdentifiantCheptel(dRow("CpCheptel").ToString, dRow("Cheptel").ToString)
            Me._CpIndicatif = dRow("CpIndic").ToString
            Me._NumIndicatif = dRow("Indic").ToString
            ' The start date is required: a DBNull in TDDebAff makes this cast throw
            ' InvalidCastException.
            Me._DtDebAff = CType(dRow("TDDebAff"), Date)
            ' The end date is optional; IsNull is checked first so that a missing end date becomes
            ' DateTime.MinValue instead of failing the cast.
            Me._DtFinAff = If(dRow.IsNull("TDFinAff"), DateTime.MinValue, CType(dRow("TDFinAff"), Date))

        End Sub

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Reloading looks the record up again by the prefix country and number, the same
                ' key Load uses.
                Return ReadData(Me._CpIndicatif, Me._NumIndicatif)
            End Get
        End Property

#End Region

#Region " Properties "

        ''' <summary>Identifiant cheptel</summary>
        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return Me._NumeroCheptel
            End Get
        End Property

        ''' <summary>Pays indicatif</summary>
        Public ReadOnly Property PaysIndicatif() As String
            Get
                Return Me._CpIndicatif
            End Get
        End Property
        ''' <summary>Numero indicatif</summary>
        Public ReadOnly Property NumIndicatif() As String
            Get
                Return Me._NumIndicatif
            End Get
        End Property

        ''' <summary>date debut affectatin</summary>
        Public ReadOnly Property DateDebutAffectation() As Date
            Get
                Return Me._DtDebAff
            End Get
        End Property
        ''' <summary>date fin affectation</summary>
        Public ReadOnly Property DateFinAffectation() As Date
            Get
                Return Me._DtFinAff
            End Get
        End Property
        ''' <summary>Cheptel</summary>
        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' Calls Cheptel.Load on every read; nothing is cached here, so repeated access
                ' repeats the lookup.
                Return Lordaren.Elevage.Objets.Belterex.Cheptel.Load(Me._NumeroCheptel)
            End Get
        End Property

        ''' <summary>indicatif formatt</summary>
        Public ReadOnly Property IndicatifFormatted() As String
            Get
                Return Me._CpIndicatif & " " & Me._NumIndicatif
            End Get
        End Property

#End Region

#Region "   currently cached references "

        ''' <summary>espece</summary>
        Private Shared _DicEspece As RefSigDiversDictionary

        ''' <summary>espece</summary>
        Public Shared ReadOnly Property RefEspece() As RefSigDiversDictionary
            Get
                ' Loaded on first use with the "COESPE" key, then reused by every instance until
                ' ResetReferences clears it.
                If _DicEspece Is Nothing Then _DicEspece = RefSigDiversDictionary.Load("COESPE")
                Return _DicEspece
            End Get
        End Property

        ''' <summary>
        ''' Reset current references
        ''' </summary>
        ''' <remarks></remarks>
        Public Shared Sub ResetReferences()
            ' Clearing the field makes the next RefEspece access load the dictionary again.
            _DicEspece = Nothing
        End Sub

#End Region

#Region " Shared Methodes "

        ''' <summary>
        '''  ReadData
        ''' </summary>
        ''' <param name="cpIndicatif"></param>
        ''' <param name="numIndicatif"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function ReadData( _
                                          ByVal cpIndicatif As String, _
                                          ByVal numIndicatif As String _
                                         ) As DataRow

            ' Each call creates a new BelterexDataWorker and runs the stored procedure with the
            ' two prefix values as @CpIndic and @Indic.
            Return Lordaren.Belterex.Data.BelterexDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "belterex.sp_get_IND", _
                                                                                New Microsoft.Data.SqlClient.SqlParameter("@CpIndic", cpIndicatif), _
                                                                                New Microsoft.Data.SqlClient.SqlParameter("@Indic", numIndicatif) _
                                                                              )
        End Function

        ''' <summary>
        '''  Load par indicatif
        ''' </summary>
        ''' <param name="cpIndicatif"></param>
        ''' <param name="numIndicatif"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Load(ByVal cpIndicatif As String, ByVal numIndicatif As String) As IndicatifOvinCaprin
            Dim row As DataRow = ReadData(cpIndicatif, numIndicatif)

            ' A missing row means the prefix was not found, which Load reports as Nothing rather
            ' than as an exception.
            If Not row Is Nothing Then
                ' Only one row is handled here, so the row position passed is 1.
                Return New IndicatifOvinCaprin(row, 1)
            Else
                Return Nothing
            End If
        End Function

#End Region

    End Class

End Namespace
