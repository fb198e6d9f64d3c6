Imports System.Globalization
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.References

    ''' <summary>
    ''' A length of time that can be negative (a balance), added to and taken from in place.
    ''' </summary>
    <Serializable()> _
    Public Class Duree
        Inherits SerializableObject

        ''' <summary>
        ''' The only state. Add and Subtract change it in place, so every holder of the same Duree
        ''' sees the change. The + and - operators leave both operands untouched and return a new
        ''' instance.
        ''' </summary>
        Private _Value As TimeSpan

#Region " Constructeurs "

        Public Sub New(ByVal tSpan As TimeSpan)
            _Value = tSpan
        End Sub

        ''' <summary>
        ''' The TimeSpan constructor normalises the units. For example, (0, 25, 90, 0) becomes 1
        ''' day, 2 hours and 30 minutes. Parts of mixed signs are summed, and a total beyond the
        ''' TimeSpan range throws.
        ''' </summary>
        Public Sub New(ByVal jours As Int32, ByVal heures As Int32, ByVal minutes As Int32, ByVal secondes As Int32)
            _Value = New TimeSpan(jours, heures, minutes, secondes)
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Sérialisation "

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_Value)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            _Value = reader.ReadOptimizedTimeSpan()
        End Sub

#End Region

#Region " Propriétés "

        Public ReadOnly Property Value() As TimeSpan
            Get
                Return _Value
            End Get
        End Property

        ''' <summary>
        ''' Jours, Heures and Minutes are components, not totals. 26h30 gives 1, 2 and 30, and a
        ''' negative duration gives negative components.
        ''' </summary>
        Public ReadOnly Property Jours() As Integer
            Get
                Return _Value.Days
            End Get
        End Property

        Public ReadOnly Property Heures() As Integer
            Get
                Return _Value.Hours
            End Get
        End Property

        Public ReadOnly Property Minutes() As Integer
            Get
                Return _Value.Minutes
            End Get
        End Property

        ''' <summary>Whole seconds of the duration (negative for a negative duration).</summary>
        Public ReadOnly Property DureeTotaleSecondes() As Long
            Get
                ' Truncation goes toward zero, so -90.7 seconds gives -90, not -91.
                Return CLng(Math.Truncate(_Value.TotalSeconds))
            End Get
        End Property

#End Region

#Region " Opérations "

        ''' <summary>
        ''' Nothing is ignored and the value is left unchanged, in Add as in Subtract.
        ''' </summary>
        Public Sub Add(ByVal dur As Duree)
            If dur IsNot Nothing Then _Value = _Value.Add(dur._Value)
        End Sub

        Public Sub Subtract(ByVal dur As Duree)
            If dur IsNot Nothing Then _Value = _Value.Subtract(dur._Value)
        End Sub

        ''' <summary>The duration written as <paramref name="format"/> says.</summary>
        Public Function GetLibelle(ByVal format As FormatDuree) As String
            Select Case format
                Case FormatDuree.FormatMinutesSansSeconde
                    ' Truncation goes toward zero. 26h30m45s has 1590.75 total minutes, which
                    ' gives 1590, written as "26h30". A duration of -20 minutes gives "-0h20". A
                    ' negative duration under one minute truncates to 0 and is written "0h00",
                    ' with no sign.
                    Dim totalMinutes As Long = CLng(Math.Truncate(_Value.TotalMinutes))
                    ' The sign is written once up front and the hours and minutes come from the
                    ' absolute value. Hours are not capped at 24.
                    Return String.Format(CultureInfo.InvariantCulture, "{0}{1}h{2:00}", If(totalMinutes < 0, "-", String.Empty), Math.Abs(totalMinutes) \ 60, Math.Abs(totalMinutes) Mod 60)
                Case Else
                    ' Any value not handled above throws, including an integer cast to FormatDuree
                    ' that matches no member.
                    Throw New ArgumentOutOfRangeException("format", format, "Format de durée inconnu.")
            End Select
        End Function

        Public Shared Operator +(ByVal dur1 As Duree, ByVal dur2 As Duree) As Duree
            ' A Nothing left operand gives Nothing even when the right one is set. A Nothing right
            ' operand gives a new copy of the left, so the result is never one of the operands.
            If dur1 Is Nothing Then Return Nothing
            If dur2 Is Nothing Then Return New Duree(dur1._Value)
            Return New Duree(dur1._Value.Add(dur2._Value))
        End Operator

        Public Shared Operator -(ByVal dur1 As Duree, ByVal dur2 As Duree) As Duree
            ' Same null rules as +. Nothing on the left gives Nothing, and Nothing on the right
            ' gives a copy of the left.
            If dur1 Is Nothing Then Return Nothing
            If dur2 Is Nothing Then Return New Duree(dur1._Value)
            Return New Duree(dur1._Value.Subtract(dur2._Value))
        End Operator

#End Region

    End Class

End Namespace
