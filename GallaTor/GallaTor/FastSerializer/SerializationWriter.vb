Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace GallaTor.FastSerializer

    ''' <summary>
    ''' Sérialiseur binaire compact. Les méthodes Write écrivent les types primitifs en taille fixe,
    ''' les méthodes WriteOptimized écrivent les entiers en 7 bits par octet (une valeur de 0 à 127
    ''' tient dans un octet). Chaque écriture se relit par la méthode de même nom du
    ''' <see cref="SerializationReader"/>, dans le même ordre.
    ''' </summary>
    Public NotInheritable Class SerializationWriter
        Implements IDisposable

#Region " Champs "
        ''' <summary>
        ''' The stream the bytes go to; ToArray reads it back when it is not a MemoryStream, and
        ''' BaseStream exposes it.
        ''' </summary>
        Private ReadOnly _Stream As Stream
        Private ReadOnly _Writer As BinaryWriter
        Private _Context As Object
#End Region

#Region " Constructeurs "
        ''' <summary>
        ''' Ecrit dans un flux mémoire interne, récupérable par <see cref="ToArray"/>.
        ''' </summary>
        Public Sub New()
            ' The internal MemoryStream lets ToArray return the written bytes without seeking.
            Me.New(New MemoryStream())
        End Sub

        Public Sub New(ByVal stream As Stream)
            If stream Is Nothing Then Throw New ArgumentNullException("stream")
            _Stream = stream
            ' UTF-8 here fixes how Write(Char) encodes a character, and it must match the reader's
            ' encoding.
            _Writer = New BinaryWriter(stream, Text.Encoding.UTF8)
        End Sub
#End Region

#Region " Propriétés "
        ''' <summary>
        ''' Information libre transmise aux méthodes de sérialisation des objets.
        ''' </summary>
        Public Property Context As Object
            Get
                Return _Context
            End Get
            Set(ByVal value As Object)
                _Context = value
            End Set
        End Property

        Public ReadOnly Property BaseStream As Stream
            Get
                Return _Stream
            End Get
        End Property
#End Region

#Region " Résultat "
        ''' <summary>
        ''' Contenu écrit depuis le début du flux.
        ''' </summary>
        Public Function ToArray() As Byte()
            ' Flushing first pushes any bytes the BinaryWriter still holds into the stream, so the
            ' array is complete.
            _Writer.Flush()
            ' MemoryStream.ToArray returns the whole content whatever the current position.
            Dim ms As MemoryStream = TryCast(_Stream, MemoryStream)
            If ms IsNot Nothing Then Return ms.ToArray()
            ' Any other stream is rewound to its start and read over its full Length, so it must
            ' support seeking and reading.
            Dim buffer(CInt(_Stream.Length) - 1) As Byte
            _Stream.Position = 0
            _Stream.Read(buffer, 0, buffer.Length)
            Return buffer
        End Function

        Public Sub Flush()
            _Writer.Flush()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only flushes: the BinaryWriter and the stream stay open, so the caller keeps
            ' ownership of the stream and disposes it.
            _Writer.Flush()
        End Sub
#End Region

#Region " Ecritures taille fixe "
        Public Sub Write(ByVal value As Boolean)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As Byte)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As SByte)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As Char)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As Int16)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As UInt16)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As Int32)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As UInt32)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As Int64)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As UInt64)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As Single)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As Double)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As Decimal)
            _Writer.Write(value)
        End Sub

        Public Sub Write(ByVal value As DateTime)
            ' ToBinary packs ticks and Kind into one 64-bit value, always eight bytes, and
            ' ReadDateTime restores it with FromBinary.
            _Writer.Write(value.ToBinary())
        End Sub

        Public Sub Write(ByVal value As TimeSpan)
            _Writer.Write(value.Ticks)
        End Sub

        Public Sub Write(ByVal value As Guid)
            ' Guid.ToByteArray always gives 16 bytes, written without a length prefix because
            ' ReadGuid reads exactly 16.
            _Writer.Write(value.ToByteArray())
        End Sub

        ''' <summary>
        ''' Nothing et une chaîne vide restent distincts à la relecture.
        ''' </summary>
        Public Sub Write(ByVal value As String)
            WriteOptimized(value)
        End Sub

        ''' <summary>
        ''' Longueur (Nothing compris) puis octets.
        ''' </summary>
        Public Sub Write(ByVal value As Byte())
            ' A prefix of 0 marks Nothing, so every real array, even an empty one, is written with
            ' its length plus one: a 3-byte array gives 04 and then its bytes.
            If value Is Nothing Then
                Write7BitEncoded(0UL)
            Else
                Write7BitEncoded(CULng(value.Length) + 1UL)
                _Writer.Write(value)
            End If
        End Sub
#End Region

#Region " Ecritures optimisées "
        ''' <summary>
        ''' Longueur + 1 en 7 bits (0 pour Nothing), puis les octets UTF-8.
        ''' </summary>
        Public Sub WriteOptimized(ByVal value As String)
            If value Is Nothing Then
                Write7BitEncoded(0UL)
            Else
                ' The prefix is the UTF-8 byte count, not String.Length, because the reader takes
                ' that many bytes before decoding them.
                Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(value)
                Write7BitEncoded(CULng(bytes.Length) + 1UL)
                _Writer.Write(bytes)
            End If
        End Sub

        ''' <summary>
        ''' Les entiers signés sont écrits sous leur forme non signée : une valeur négative prend
        ''' la taille maximale.
        ''' </summary>
        Public Sub WriteOptimized(ByVal value As Int16)
            ' The mask turns the value into its unsigned 16-bit pattern before CUShort, which
            ' would otherwise overflow on a negative number: -1 becomes 65535, written as FF FF
            ' 03.
            Write7BitEncoded(CULng(CUShort(value And &HFFFF)))
        End Sub

        Public Sub WriteOptimized(ByVal value As UInt16)
            Write7BitEncoded(CULng(value))
        End Sub

        Public Sub WriteOptimized(ByVal value As Int32)
            ' Passing through the bytes reinterprets the bits without an overflow check: -1
            ' becomes 4294967295 and takes five bytes, while 0 to 127 take one.
            Write7BitEncoded(CULng(BitConverter.ToUInt32(BitConverter.GetBytes(value), 0)))
        End Sub

        Public Sub WriteOptimized(ByVal value As UInt32)
            Write7BitEncoded(CULng(value))
        End Sub

        Public Sub WriteOptimized(ByVal value As Int64)
            ' Same reinterpretation on 64 bits: any negative Int64 has its top bit set and takes
            ' the full ten bytes.
            Write7BitEncoded(BitConverter.ToUInt64(BitConverter.GetBytes(value), 0))
        End Sub

        Public Sub WriteOptimized(ByVal value As UInt64)
            Write7BitEncoded(value)
        End Sub

        ''' <summary>
        ''' Ticks en 7 bits puis le genre (Local, Utc, Unspecified) sur un octet.
        ''' </summary>
        Public Sub WriteOptimized(ByVal value As DateTime)
            ' Ticks are never negative and fit in 62 bits, so CULng cannot overflow; any date from
            ' about year 230 on takes nine bytes plus the kind byte.
            Write7BitEncoded(CULng(value.Ticks))
            _Writer.Write(CByte(value.Kind))
        End Sub

        Public Sub WriteOptimized(ByVal value As TimeSpan)
            ' TimeSpan ticks are signed, so they go through the Int64 overload, and a negative
            ' span takes ten bytes.
            WriteOptimized(value.Ticks)
        End Sub

        ''' <summary>
        ''' Les quatre mots de Decimal.GetBits, chacun en 7 bits.
        ''' </summary>
        Public Sub WriteOptimized(ByVal value As Decimal)
            ' GetBits gives the low, middle and high words and a flags word holding scale and
            ' sign; 12.50 gives {1250, 0, 0, 131072}, written as 2+1+1+3 = 7 bytes instead of 16.
            For Each part As Integer In Decimal.GetBits(value)
                WriteOptimized(part)
            Next
        End Sub

        ''' <summary>
        ''' Nom qualifié par l'assembly (Nothing admis).
        ''' </summary>
        Public Sub WriteOptimized(ByVal value As Type)
            ' Nothing is passed on as a Nothing string and written as a single 0 byte; otherwise
            ' the assembly-qualified name is written, and ReadOptimizedType resolves it with
            ' Type.GetType.
            WriteOptimized(If(value Is Nothing, Nothing, value.AssemblyQualifiedName))
        End Sub
#End Region

#Region " Objets "
        ''' <summary>
        ''' Un octet indique le type, suivi de la valeur. Les types non primitifs passent par la
        ''' sérialisation binaire du framework (ISerializable, donc aussi les entités).
        ''' </summary>
        Public Sub WriteObject(ByVal value As Object)
            ' Nothing and DBNull are checked before GetType, which cannot be called on Nothing;
            ' each costs only its token byte.
            If value Is Nothing Then
                ' The ObjectToken constants are Byte, so the Write(Byte) overload is chosen and
                ' each token takes exactly one byte, as ReadObject expects.
                _Writer.Write(ObjectToken.Null)
                Return
            End If
            If TypeOf value Is DBNull Then
                _Writer.Write(ObjectToken.DBNull)
                Return
            End If
            Dim t As Type = value.GetType()
            ' Enums must be caught before the TypeCode switch, because Type.GetTypeCode reports an
            ' enum's underlying type; without this an enum would be written as a plain integer and
            ' read back without its type.
            If t.IsEnum Then
                _Writer.Write(ObjectToken.EnumValue)
                WriteOptimized(t)
                ' The value is widened to Int64 whatever the underlying type, matching
                ' ReadOptimizedInt64 on the reading side.
                WriteOptimized(Convert.ToInt64(value, Globalization.CultureInfo.InvariantCulture))
                Return
            End If
            Select Case Type.GetTypeCode(t)
                Case TypeCode.String : _Writer.Write(ObjectToken.String) : WriteOptimized(DirectCast(value, String))
                Case TypeCode.Boolean : _Writer.Write(ObjectToken.Boolean) : Write(DirectCast(value, Boolean))
                Case TypeCode.Byte : _Writer.Write(ObjectToken.Byte) : Write(DirectCast(value, Byte))
                Case TypeCode.SByte : _Writer.Write(ObjectToken.SByte) : Write(DirectCast(value, SByte))
                Case TypeCode.Char : _Writer.Write(ObjectToken.Char) : Write(DirectCast(value, Char))
                Case TypeCode.Int16 : _Writer.Write(ObjectToken.Int16) : WriteOptimized(DirectCast(value, Int16))
                Case TypeCode.UInt16 : _Writer.Write(ObjectToken.UInt16) : WriteOptimized(DirectCast(value, UInt16))
                Case TypeCode.Int32 : _Writer.Write(ObjectToken.Int32) : WriteOptimized(DirectCast(value, Int32))
                Case TypeCode.UInt32 : _Writer.Write(ObjectToken.UInt32) : WriteOptimized(DirectCast(value, UInt32))
                Case TypeCode.Int64 : _Writer.Write(ObjectToken.Int64) : WriteOptimized(DirectCast(value, Int64))
                Case TypeCode.UInt64 : _Writer.Write(ObjectToken.UInt64) : WriteOptimized(DirectCast(value, UInt64))
                Case TypeCode.Single : _Writer.Write(ObjectToken.Single) : Write(DirectCast(value, Single))
                Case TypeCode.Double : _Writer.Write(ObjectToken.Double) : Write(DirectCast(value, Double))
                Case TypeCode.Decimal : _Writer.Write(ObjectToken.Decimal) : WriteOptimized(DirectCast(value, Decimal))
                Case TypeCode.DateTime : _Writer.Write(ObjectToken.DateTime) : WriteOptimized(DirectCast(value, DateTime))
                Case Else
                    ' Guid, TimeSpan, Byte() and Type all report TypeCode.Object, so type tests
                    ' tell them apart here.
                    If TypeOf value Is Guid Then
                        _Writer.Write(ObjectToken.Guid) : Write(DirectCast(value, Guid))
                    ElseIf TypeOf value Is TimeSpan Then
                        _Writer.Write(ObjectToken.TimeSpan) : WriteOptimized(DirectCast(value, TimeSpan))
                    ElseIf TypeOf value Is Byte() Then
                        _Writer.Write(ObjectToken.ByteArray) : Write(DirectCast(value, Byte()))
                    ElseIf TypeOf value Is Type Then
                        _Writer.Write(ObjectToken.Type) : WriteOptimized(DirectCast(value, Type))
                    Else
                        ' Anything else is serialized by BinaryFormatter into a separate
                        ' MemoryStream and written as a length-prefixed byte array, with Context
                        ' handed to the objects through StreamingContext.
                        _Writer.Write(ObjectToken.Formatted)
                        Using ms As New MemoryStream()
                            Dim formatter As New BinaryFormatter(Nothing, New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.All, _Context))
                            formatter.Serialize(ms, value)
                            Write(ms.ToArray())
                        End Using
                    End If
            End Select
        End Sub
#End Region

#Region " Outils "
        Private Sub Write7BitEncoded(ByVal value As UInt64)
            ' Sends the lowest 7 bits with the high bit set while more bits remain: 300 gives AC
            ' then 02, and 0 to 127 take a single byte.
            While value >= &H80UL
                _Writer.Write(CByte((value And &H7FUL) Or &H80UL))
                value >>= 7
            End While
            _Writer.Write(CByte(value))
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Marqueurs de type écrits par WriteObject et lus par ReadObject.
    ''' </summary>
    Friend NotInheritable Class ObjectToken
        ''' <summary>
        ''' These values are what ReadObject dispatches on; changing or reusing one makes data
        ''' already written read back as another type.
        ''' </summary>
        Public Const Null As Byte = 0
        Public Const DBNull As Byte = 1
        Public Const [String] As Byte = 2
        Public Const [Boolean] As Byte = 3
        Public Const [Byte] As Byte = 4
        Public Const [SByte] As Byte = 5
        Public Const [Char] As Byte = 6
        Public Const Int16 As Byte = 7
        Public Const UInt16 As Byte = 8
        Public Const Int32 As Byte = 9
        Public Const UInt32 As Byte = 10
        Public Const Int64 As Byte = 11
        Public Const UInt64 As Byte = 12
        Public Const [Single] As Byte = 13
        Public Const [Double] As Byte = 14
        Public Const [Decimal] As Byte = 15
        Public Const DateTime As Byte = 16
        Public Const Guid As Byte = 17
        Public Const TimeSpan As Byte = 18
        Public Const ByteArray As Byte = 19
        Public Const Type As Byte = 20
        Public Const EnumValue As Byte = 21
        Public Const Formatted As Byte = 22
    End Class

End Namespace
