Imports System.Runtime.CompilerServices

Namespace GallaTor.FastSerializer

    ''' <summary>
    ''' Ecritures et lectures des valeurs facultatives : un booléen de présence, puis la valeur
    ''' optimisée quand elle existe.
    ''' </summary>
    Public Module SerializationExtensions

        ''' <summary>
        ''' Writes a one-byte presence flag from HasValue, then the ticks and kind through
        ''' WriteOptimized(DateTime), but only when a value exists, so an empty value costs that
        ''' single byte and nothing else.
        ''' </summary>
        <Extension()>
        Public Sub WriteOptimized(ByVal writer As SerializationWriter, ByVal value As Date?)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.Write(value.HasValue)
            If value.HasValue Then writer.WriteOptimized(value.Value)
        End Sub

        <Extension()>
        Public Function ReadOptimizedNullableDateTime(ByVal reader As SerializationReader) As Date?
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            ' The flag must be consumed before the value, mirroring the write order; when it is
            ' False no further byte belongs to this field, so the next read starts right after it.
            If Not reader.ReadBoolean() Then Return Nothing
            Return reader.ReadOptimizedDateTime()
        End Function

        ''' <summary>
        ''' Same layout as the Date? overload: Integer? 5 gives the bytes 01 05 and Nothing gives
        ''' 00, read back by ReadOptimizedNullableInt32.
        ''' </summary>
        <Extension()>
        Public Sub WriteOptimized(ByVal writer As SerializationWriter, ByVal value As Integer?)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.Write(value.HasValue)
            If value.HasValue Then writer.WriteOptimized(value.Value)
        End Sub

        <Extension()>
        Public Function ReadOptimizedNullableInt32(ByVal reader As SerializationReader) As Integer?
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            If Not reader.ReadBoolean() Then Return Nothing
            Return reader.ReadOptimizedInt32()
        End Function

        ''' <summary>
        ''' After the flag, the decimal takes the four 7-bit-encoded words that ReadOptimizedDecimal
        ''' expects, and ReadOptimizedNullableDecimal reads it back.
        ''' </summary>
        <Extension()>
        Public Sub WriteOptimized(ByVal writer As SerializationWriter, ByVal value As Decimal?)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            writer.Write(value.HasValue)
            If value.HasValue Then writer.WriteOptimized(value.Value)
        End Sub

        <Extension()>
        Public Function ReadOptimizedNullableDecimal(ByVal reader As SerializationReader) As Decimal?
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            If Not reader.ReadBoolean() Then Return Nothing
            Return reader.ReadOptimizedDecimal()
        End Function

    End Module

End Namespace
