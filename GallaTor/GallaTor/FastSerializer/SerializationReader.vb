Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

Namespace GallaTor.FastSerializer

    ''' <summary>
    ''' Relit ce qu'un <see cref="SerializationWriter"/> a écrit. Chaque lecture doit suivre
    ''' l'écriture correspondante, dans le même ordre et avec le même type.
    ''' </summary>
    Public NotInheritable Class SerializationReader
        Implements IDisposable

#Region " Champs "
        ''' <summary>
        ''' _Stream is kept only for BaseStream and for the position in the unknown-token message;
        ''' all reads go through _Reader, which wraps the same stream.
        ''' </summary>
        Private ReadOnly _Stream As Stream
        Private ReadOnly _Reader As BinaryReader
        Private _Context As Object
#End Region

#Region " Constructeurs "
        ''' <summary>
        ''' A Nothing array reads as an empty, read-only stream, so the first read raises
        ''' EndOfStreamException rather than this constructor failing.
        ''' </summary>
        Public Sub New(ByVal data As Byte())
            Me.New(New MemoryStream(If(data, New Byte() {}), False))
        End Sub

        Public Sub New(ByVal stream As Stream)
            If stream Is Nothing Then Throw New ArgumentNullException("stream")
            _Stream = stream
            ' UTF-8 must match the writer's encoding, because it decides how ReadChar decodes a
            ' Char written by SerializationWriter.Write(Char).
            _Reader = New BinaryReader(stream, Text.Encoding.UTF8)
        End Sub
#End Region

#Region " Propriétés "
        ''' <summary>
        ''' Information libre transmise aux méthodes de désérialisation des objets.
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

        ''' <summary>
        ''' Disposing the BinaryReader also closes the stream given to the constructor.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            _Reader.Dispose()
        End Sub
#End Region

#Region " Lectures taille fixe "
        Public Function ReadBoolean() As Boolean
            Return _Reader.ReadBoolean()
        End Function

        Public Function ReadByte() As Byte
            Return _Reader.ReadByte()
        End Function

        Public Function ReadSByte() As SByte
            Return _Reader.ReadSByte()
        End Function

        Public Function ReadChar() As Char
            Return _Reader.ReadChar()
        End Function

        Public Function ReadInt16() As Int16
            Return _Reader.ReadInt16()
        End Function

        Public Function ReadUInt16() As UInt16
            Return _Reader.ReadUInt16()
        End Function

        Public Function ReadInt32() As Int32
            Return _Reader.ReadInt32()
        End Function

        Public Function ReadUInt32() As UInt32
            Return _Reader.ReadUInt32()
        End Function

        Public Function ReadInt64() As Int64
            Return _Reader.ReadInt64()
        End Function

        Public Function ReadUInt64() As UInt64
            Return _Reader.ReadUInt64()
        End Function

        Public Function ReadSingle() As Single
            Return _Reader.ReadSingle()
        End Function

        Public Function ReadDouble() As Double
            Return _Reader.ReadDouble()
        End Function

        Public Function ReadDecimal() As Decimal
            Return _Reader.ReadDecimal()
        End Function

        ''' <summary>
        ''' Reverses SerializationWriter.Write(DateTime), which stores ToBinary's single 64-bit
        ''' value packing ticks and kind; this is not the layout ReadOptimizedDateTime expects.
        ''' </summary>
        Public Function ReadDateTime() As DateTime
            Return DateTime.FromBinary(_Reader.ReadInt64())
        End Function

        Public Function ReadTimeSpan() As TimeSpan
            Return New TimeSpan(_Reader.ReadInt64())
        End Function

        ''' <summary>
        ''' Always 16 bytes, in the order Guid.ToByteArray produced them.
        ''' </summary>
        Public Function ReadGuid() As Guid
            Return New Guid(_Reader.ReadBytes(16))
        End Function

        Public Function ReadString() As String
            Return ReadOptimizedString()
        End Function

        ''' <summary>
        ''' Same length prefix as strings: 0 is Nothing, otherwise the byte count plus one, so an
        ''' empty array (prefix 1) stays distinct from Nothing.
        ''' </summary>
        Public Function ReadBytes() As Byte()
            Dim length As UInt64 = Read7BitEncoded()
            If length = 0UL Then Return Nothing
            Return _Reader.ReadBytes(CInt(length - 1UL))
        End Function
#End Region

#Region " Lectures optimisées "
        ''' <summary>
        ''' The prefix counts UTF-8 bytes, not characters: "é" is written as 03 then two bytes, and
        ''' a lone 01 reads as an empty string.
        ''' </summary>
        Public Function ReadOptimizedString() As String
            Dim length As UInt64 = Read7BitEncoded()
            If length = 0UL Then Return Nothing
            Return Text.Encoding.UTF8.GetString(_Reader.ReadBytes(CInt(length - 1UL)))
        End Function

        Public Function ReadOptimizedInt16() As Int16
            ' The 7-bit value holds the 16 unsigned bits the writer produced; GetBytes then
            ' ToInt16 reinterprets them, so 65535 (bytes FF FF 03) comes back as -1.
            Return BitConverter.ToInt16(BitConverter.GetBytes(CUShort(Read7BitEncoded())), 0)
        End Function

        Public Function ReadOptimizedUInt16() As UInt16
            Return CUShort(Read7BitEncoded())
        End Function

        ''' <summary>
        ''' Same reinterpretation on 32 bits: a negative Int32 was written in its unsigned form,
        ''' five bytes for -1, and BitConverter restores the sign.
        ''' </summary>
        Public Function ReadOptimizedInt32() As Int32
            Return BitConverter.ToInt32(BitConverter.GetBytes(CUInt(Read7BitEncoded())), 0)
        End Function

        Public Function ReadOptimizedUInt32() As UInt32
            Return CUInt(Read7BitEncoded())
        End Function

        Public Function ReadOptimizedInt64() As Int64
            Return BitConverter.ToInt64(BitConverter.GetBytes(Read7BitEncoded()), 0)
        End Function

        Public Function ReadOptimizedUInt64() As UInt64
            Return Read7BitEncoded()
        End Function

        Public Function ReadOptimizedDateTime() As DateTime
            ' Ticks come first as a 7-bit integer, then one byte holding the DateTimeKind, in the
            ' order WriteOptimized(DateTime) wrote them.
            Dim ticks As Long = CLng(Read7BitEncoded())
            Dim kind As DateTimeKind = CType(_Reader.ReadByte(), DateTimeKind)
            Return New DateTime(ticks, kind)
        End Function

        Public Function ReadOptimizedTimeSpan() As TimeSpan
            Return New TimeSpan(ReadOptimizedInt64())
        End Function

        Public Function ReadOptimizedDecimal() As Decimal
            ' The four words are in Decimal.GetBits order, three for the 96-bit integer and the
            ' last for sign and scale, which the Decimal(Integer()) constructor takes back.
            Dim bits(3) As Integer
            For i As Integer = 0 To 3
                bits(i) = ReadOptimizedInt32()
            Next
            Return New Decimal(bits)
        End Function

        ''' <summary>
        ''' Nothing si le type écrit était Nothing ; une erreur si le type n'est plus chargeable.
        ''' </summary>
        Public Function ReadOptimizedType() As Type
            ' The name travels as an optimized string, so the Nothing check relies on the 0 prefix
            ' that WriteOptimized(Type) writes for a missing type.
            Dim name As String = ReadOptimizedString()
            If name Is Nothing Then Return Nothing
            Return Type.GetType(name, True)
        End Function
#End Region

#Region " Objets "
        Public Function ReadObject() As Object
            ' Each object starts with one ObjectToken byte that selects which reader decodes the
            ' bytes that follow; this switch must stay in step with WriteObject.
            Dim token As Byte = _Reader.ReadByte()
            Select Case token
                Case ObjectToken.Null : Return Nothing
                Case ObjectToken.DBNull : Return DBNull.Value
                Case ObjectToken.String : Return ReadOptimizedString()
                Case ObjectToken.Boolean : Return ReadBoolean()
                Case ObjectToken.Byte : Return ReadByte()
                Case ObjectToken.SByte : Return ReadSByte()
                Case ObjectToken.Char : Return ReadChar()
                Case ObjectToken.Int16 : Return ReadOptimizedInt16()
                Case ObjectToken.UInt16 : Return ReadOptimizedUInt16()
                Case ObjectToken.Int32 : Return ReadOptimizedInt32()
                Case ObjectToken.UInt32 : Return ReadOptimizedUInt32()
                Case ObjectToken.Int64 : Return ReadOptimizedInt64()
                Case ObjectToken.UInt64 : Return ReadOptimizedUInt64()
                Case ObjectToken.Single : Return ReadSingle()
                Case ObjectToken.Double : Return ReadDouble()
                Case ObjectToken.Decimal : Return ReadOptimizedDecimal()
                Case ObjectToken.DateTime : Return ReadOptimizedDateTime()
                Case ObjectToken.Guid : Return ReadGuid()
                Case ObjectToken.TimeSpan : Return ReadOptimizedTimeSpan()
                Case ObjectToken.ByteArray : Return ReadBytes()
                Case ObjectToken.Type : Return ReadOptimizedType()
                ' The enum type is read before its value, matching the writer; Enum.ToObject turns
                ' the Int64 back into a boxed value of that enum type.
                Case ObjectToken.EnumValue
                    Dim enumType As Type = ReadOptimizedType()
                    Return [Enum].ToObject(enumType, ReadOptimizedInt64())
                Case ObjectToken.Formatted
                    ' The payload is a length-prefixed byte array holding a BinaryFormatter graph;
                    ' the Context property reaches the deserialized objects through
                    ' StreamingContext.Context.
                    Using ms As New MemoryStream(ReadBytes())
                        Dim formatter As New BinaryFormatter(Nothing, New Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.All, _Context))
                        Return formatter.Deserialize(ms)
                    End Using
                Case Else
                    ' Position minus one points back at the token byte just read, which locates
                    ' the bad marker in the stream.
                    Throw New InvalidDataException(String.Format(Globalization.CultureInfo.InvariantCulture, "Marqueur de type inconnu ({0}) à la position {1} du flux.", token, _Stream.Position - 1))
            End Select
        End Function
#End Region

#Region " Outils "
        ''' <summary>
        ''' Little-endian base 128: each byte gives 7 bits, lowest first, and a set high bit means
        ''' another byte follows, so AC 02 gives 0x2C + 2 × 128 = 300.
        ''' </summary>
        Private Function Read7BitEncoded() As UInt64
            Dim result As UInt64 = 0UL
            Dim shift As Integer = 0
            Do
                Dim b As Byte = _Reader.ReadByte()
                result = result Or (CULng(b And &H7F) << shift)
                If (b And &H80) = 0 Then Return result
                shift += 7
                ' The tenth byte, read at shift 63, must end the value; if it still has its high
                ' bit set, InvalidDataException is thrown.
                If shift > 63 Then Throw New InvalidDataException("Entier encodé sur 7 bits trop long.")
            Loop
        End Function
#End Region

    End Class

End Namespace
