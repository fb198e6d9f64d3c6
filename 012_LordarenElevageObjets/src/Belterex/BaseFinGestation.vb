' Represents the end of a gestation: the mother's identifier, the end date and its conditions, the
' herd identifier, two codes and the calving rank. FillEntityFromDataRow maps row columns to these
' seven fields, with defaults for null columns. The serializer overrides write and read the fields
' after the base data in one fixed order. The Cheptel property loads the herd object from its
' identifier whenever it is read.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions

Namespace Belterex
<Serializable()> _
Public MustInherit Class BaseFinGestation
    Inherits DataEntity

    ''' <summary>
    ''' Is Nothing when either CpMere or NumMere is null in the row, and IdentiteEntiteMetier then
    ''' returns an empty string.
    ''' </summary>
    Private _NumeroMere As IdentifiantBovin
    Private _DtFinGestation As Date
    Private _ConditionsFinGestation As String
    Private _NumeroCheptel As IdentifiantCheptel
    Private _CodeMultiple As String
    Private _CodeFinGestation As String
    Private _RangVelage As Byte

    Protected Sub New(ByVal dRow As DataRow, _
            ByVal rowPosition As Integer)

        MyBase.New(dRow, rowPosition)

    End Sub

#Region " Sérialisation "

    Protected Sub New(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)

        MyBase.New(info, context)

    End Sub

    <System.Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)

        MyBase.GetObjectData(info, context)

    End Sub

    Protected Overrides Sub InternalSerializeOwnedData( _
    ByVal writer As SerializationWriter, _
    ByVal context As Object)

        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        ' Base data goes first, then the seven owned fields in the order mirrored by
        ' InternalDeserializeOwnedData. Each read must also match its write type; for example, the
        ' calving rank goes out with Write and comes back with ReadByte as one raw byte.
        MyBase.InternalSerializeOwnedData(writer, context)

        ' Serialisation
        writer.WriteObject(_NumeroMere)
        writer.WriteOptimized(_DtFinGestation)
        writer.WriteOptimized(_ConditionsFinGestation)
        writer.WriteObject(_NumeroCheptel)
        writer.WriteOptimized(_CodeMultiple)
        writer.WriteOptimized(_CodeFinGestation)
        writer.Write(_RangVelage)

    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData( _
    ByVal reader As SerializationReader, _
    ByVal context As Object)

        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, context)

        With reader
            '  Deserialisation
            _NumeroMere = .ReadObject()
            _DtFinGestation = .ReadOptimizedDateTime()
            _ConditionsFinGestation = .ReadOptimizedString()
            _NumeroCheptel = .ReadObject()
            _CodeMultiple = .ReadOptimizedString()
            _CodeFinGestation = .ReadOptimizedString()
            _RangVelage = .ReadByte()
        End With

    End Sub

#End Region

    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
            If _NumeroMere IsNot Nothing Then
                ' The key is the mother's identifier, then " Fg:", then the end date in short
                ' form. ToShortDateString follows the current culture, so the same record can
                ' yield different key text under different regional settings.
                Return "{0} Fg:{1}".ToFormatInvariant(_NumeroMere.ToString(), _dtFinGestation.ToShortDateString())
            Else
                Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' Ce remplissage se fait en accord avec la structure de la BD.
    ''' </summary>
    ''' <param name="dRow">la datarow d'entrée</param>
    ''' <param name="rowPosition">position dans le dataset.</param>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

        If dRow Is Nothing Then
            Throw New ArgumentNullException("dRow")
        End If

        ' Both IsNull calls are evaluated, and either null leaves the identifier Nothing rather
        ' than building a partial one. The herd identifier below follows the same rule with
        ' CpCheptel and NumCheptel.
        _NumeroMere = If(Not dRow.IsNull("CpMere") And Not dRow.IsNull("NumMere"), New IdentifiantBovin(dRow.Item("CpMere").ToString(), dRow.Item("NumMere").ToString()), Nothing)
        ' DirectCast requires the column to already hold a Date and throws otherwise. A null
        ' column becomes Date.MinValue, which is what DateFinGestation then returns.
        _DtFinGestation = If(Not dRow.IsNull("DtFinGestation"), DirectCast(dRow.Item("DtFinGestation"), Date), Date.MinValue)
        _ConditionsFinGestation = If(Not dRow.IsNull("ConditionsFinGestation"), dRow.Item("ConditionsFinGestation").ToString(), String.Empty)
        _NumeroCheptel = If(Not dRow.IsNull("CpCheptel") And Not dRow.IsNull("NumCheptel"), New IdentifiantCheptel(dRow.Item("CpCheptel").ToString(), dRow.Item("NumCheptel").ToString()), Nothing)
        _CodeMultiple = If(Not dRow.IsNull("CodeMultiple"), dRow.Item("CodeMultiple").ToString(), String.Empty)
        _CodeFinGestation = If(Not dRow.IsNull("CodeFinGestation"), dRow.Item("CodeFinGestation").ToString(), String.Empty)
        ' CByte throws OverflowException for values outside 0 to 255, and a null rank becomes 0.
        _RangVelage = If(Not dRow.IsNull("RangVelage"), CByte(dRow.Item("RangVelage")), CByte(0))

    End Sub

    Public ReadOnly Property NumeroMere As IdentifiantBovin
        Get
            Return _numeroMere
        End Get
    End Property

    Public ReadOnly Property DateFinGestation As Date
        Get
            Return _dtFinGestation
        End Get
    End Property

    Public ReadOnly Property ConditionsFinGestation As String
        Get
            Return _conditionsFinGestation
        End Get
    End Property

    Public ReadOnly Property NumeroCheptel As IdentifiantCheptel
        Get
            Return _numeroCheptel
        End Get
    End Property

    Public ReadOnly Property CodeMultiple As String
        Get
            Return _codeMultiple
        End Get
    End Property

    Public ReadOnly Property CodeFinGestation As String
        Get
            Return _codeFinGestation
        End Get
    End Property

    Public ReadOnly Property RangVelage As Byte
        Get
            Return _rangVelage
        End Get
    End Property

    ''' <summary>
    ''' Nothing is cached: each read calls Cheptel.Load again with the stored identifier. That
    ''' identifier is Nothing when either herd column was null.
    ''' </summary>
    Public ReadOnly Property Cheptel As Cheptel
        Get
            Return Objets.Belterex.Cheptel.Load(_NumeroCheptel)
        End Get
    End Property

End Class
End Namespace
