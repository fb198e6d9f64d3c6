' Holds a bovine identifier made of a country code and a national number, both trimmed on
' construction. It gives the identifier value behaviour: equality, ordering, hashing, copying and
' the base class's fast serialization. The comparison operators all go through CompareTo after
' their own Nothing checks, while Equals and GetHashCode read the two fields directly. IsValid
' builds on IsEmpty, and IdentifiantBovinFormatted builds on IsValid, so the display text follows
' the same validation rules. Serialized data is the base payload followed by the country code and
' then the number, and reading expects that same order.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core

Namespace Belterex

    ''' <summary>
    ''' Identifiant de bovin
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()>
    Public NotInheritable Class IdentifiantBovin
        Inherits SerializableObject
        Implements ICopyable(Of IdentifiantBovin)
        Implements IComparable(Of IdentifiantBovin)

#Region " Declaration de variables "

        ''' <summary>
        ''' Country code, trimmed by the public constructor or restored as read by deserialization;
        ''' IsValid requires exactly two characters.
        ''' </summary>
        Private _CodePays As String
        Private _NumeroNational As String

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' New
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            ' Produces the empty identifier: both fields become empty strings, so IsEmpty is True
            ' and IsValid is False.
            Me.New(String.Empty, String.Empty)
        End Sub

        ''' <summary>
        ''' New
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal codePays As String, ByVal numeroNational As String)
            MyBase.New
            ' Trim is called on each argument, so passing Nothing for either one raises
            ' NullReferenceException instead of storing Nothing.
            Me._CodePays = codePays.Trim()
            Me._NumeroNational = numeroNational.Trim()
        End Sub

        ''' <summary>
        ''' Deserialization constructor
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Operateurs statiques "

        ''' <summary>
        ''' Supérieur ou égale
        ''' </summary>
        Public Shared Operator >=(ByVal num1 As IdentifiantBovin, ByVal num2 As IdentifiantBovin) As Boolean
            ' Every operator returns False when either side is Nothing, so with a Nothing operand
            ' both = and <> are False; otherwise the sign of CompareTo decides.
            If num1 Is Nothing Then Return False
            If num2 Is Nothing Then Return False
            Return num1.CompareTo(num2) >= 0
        End Operator

        ''' <summary>
        ''' Supérieur
        ''' </summary>
        Public Shared Operator >(ByVal num1 As IdentifiantBovin, ByVal num2 As IdentifiantBovin) As Boolean
            If num1 Is Nothing Then Return False
            If num2 Is Nothing Then Return False
            Return num1.CompareTo(num2) > 0
        End Operator

        ''' <summary>
        ''' Inférieur
        ''' </summary>
        Public Shared Operator <(ByVal num1 As IdentifiantBovin, ByVal num2 As IdentifiantBovin) As Boolean
            If num1 Is Nothing Then Return False
            If num2 Is Nothing Then Return False
            Return num1.CompareTo(num2) < 0
        End Operator

        ''' <summary>
        ''' Inférieur ou égale
        ''' </summary>
        Public Shared Operator <=(ByVal num1 As IdentifiantBovin, ByVal num2 As IdentifiantBovin) As Boolean
            If num1 Is Nothing Then Return False
            If num2 Is Nothing Then Return False
            Return num1.CompareTo(num2) <= 0
        End Operator

        ''' <summary>
        ''' Différent
        ''' </summary>
        Public Shared Operator <>(ByVal num1 As IdentifiantBovin, ByVal num2 As IdentifiantBovin) As Boolean
            If num1 Is Nothing Then Return False
            If num2 Is Nothing Then Return False
            Return num1.CompareTo(num2) <> 0
        End Operator

        ''' <summary>
        ''' Egale
        ''' </summary>
        Public Shared Operator =(ByVal num1 As IdentifiantBovin, ByVal num2 As IdentifiantBovin) As Boolean
            ' Equality through CompareTo ignores case in both fields, so ("fr", "123") = ("FR",
            ' "123") is True, while Equals, which uses String.Equals, returns False for that pair.
            If num1 Is Nothing Then Return False
            If num2 Is Nothing Then Return False
            Return num1.CompareTo(num2) = 0
        End Operator

#End Region

#Region " Méthodes partagées "

        ''' <summary>
        ''' Hashcode
        ''' </summary>
        Public Overrides Function GetHashCode() As Integer
            ' Combines the two string hashes with a bitwise Or; identifiers that are equal under
            ' Equals have identical field strings and so get identical hash codes.
            Return _CodePays.GetHashCode() Or _NumeroNational.GetHashCode()
        End Function

        ''' <summary>
        ''' Egalité
        ''' </summary>
        Public Overloads Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim other As IdentifiantBovin = TryCast(obj, IdentifiantBovin)
            If other Is Nothing Then Return False
            ' String.Equals without a comparison argument is ordinal and case-sensitive, so both
            ' trimmed fields must match exactly.
            Return String.Equals(_CodePays, other._CodePays) AndAlso String.Equals(_NumeroNational, other._NumeroNational)
        End Function

        ''' <summary>
        ''' ToString
        ''' </summary>
        Public Overrides Function ToString() As String
            ' Joins code and number with a space and trims the result, so an empty country code
            ' with number "123" gives "123" rather than " 123".
            Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0} {1}", _CodePays, _NumeroNational).Trim()
        End Function

        ''' <summary>
        ''' GetObjectData
        ''' </summary>
        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Serialisation
        ''' </summary>
        ''' <param name="writer"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            ' The country code is written before the number, and InternalDeserializeOwnedData
            ' reads them back in this order, so the two methods must change together.
            writer.WriteOptimized(Me._CodePays)
            writer.WriteOptimized(Me._NumeroNational)
        End Sub

        ''' <summary>
        ''' Désérialisation
        ''' </summary>
        ''' <param name="reader"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)

            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' Values are assigned as read, without the Trim that the public constructor
                ' applies.
                _CodePays = .ReadOptimizedString()
                _NumeroNational = .ReadOptimizedString()
            End With

        End Sub

#End Region

#Region " ICopyable(Of IdentifiantBovin) "

        ''' <summary>
        ''' Recopie d'objet
        ''' </summary>
        Public Overloads Function Copy() As IdentifiantBovin Implements ICopyable(Of IdentifiantBovin).Copy
            ' Builds the copy through the public constructor, which trims the values again; it is
            ' equal to this instance under Equals when the fields were already trimmed.
            Return New IdentifiantBovin(Me.CodePays, Me.NumeroNational)
        End Function

#End Region

#Region " IComparable(Of T) "

        ''' <summary>
        ''' Méthode de comparaison
        ''' </summary>
        Public Function CompareTo(ByVal other As IdentifiantBovin) As Integer Implements System.IComparable(Of IdentifiantBovin).CompareTo

            ' Any instance sorts after Nothing.
            If other Is Nothing Then Return 1

            ' The country code decides first, compared ordinally ignoring case; for example "BE"
            ' against "FR" gives a negative value without looking at the numbers.
            If String.Compare(Me._CodePays, other.CodePays, StringComparison.OrdinalIgnoreCase) <> 0 Then
                Return String.Compare(Me._CodePays, other.CodePays, StringComparison.OrdinalIgnoreCase)
            End If

            ' When the codes match, the numbers decide, again ordinal and case-insensitive, so two
            ' numbers differing only in letter case still compare as 0.
            If Me._NumeroNational <> other.NumeroNational Then
                Return String.Compare(Me._NumeroNational, other.NumeroNational, StringComparison.OrdinalIgnoreCase)
            End If

            Return 0

        End Function

#End Region

#Region " Properties "

        ''' <summary>
        ''' Retourne Pays de l'indentifiant national
        ''' </summary>
        Public ReadOnly Property CodePays() As String
            Get
                Return Me._CodePays
            End Get
        End Property

        ''' <summary>
        ''' Retourne numèro de l'indentifiant national
        ''' </summary>
        Public ReadOnly Property NumeroNational() As String
            Get
                Return Me._NumeroNational
            End Get
        End Property

        ''' <summary>
        ''' Retourne si l'indentifiant est vide
        ''' </summary>
        Public ReadOnly Property IsEmpty() As Boolean
            Get
                ' True only when both fields are Nothing or empty; And evaluates both sides, which
                ' works here because IsNullOrEmpty accepts Nothing.
                Return (String.IsNullOrEmpty(Me._CodePays) And String.IsNullOrEmpty(Me._NumeroNational))
            End Get
        End Property

        ''' <summary>
        ''' Retourne si l'indentifiant est valide
        ''' </summary>
        Public ReadOnly Property IsValid() As Boolean
            Get
                If Me.IsEmpty() Then Return False

                ' Every country code must be exactly two characters; a one- or three-character
                ' code is rejected before the per-country checks.
                If String.IsNullOrEmpty(Me._CodePays) OrElse Me._CodePays.Length <> 2 Then Return False

                Select Case Me._CodePays
                    Case "FR" ' Tuilles d'élevage Français
                        ' For "FR" the number must be exactly ten characters; its characters are
                        ' not checked here, so letters still pass this test.
                        If String.IsNullOrEmpty(Me._NumeroNational) OrElse Me._NumeroNational.Length <> 10 Then Return False
                    Case Else
                        ' Any other country only needs a non-empty number, with no length rule.
                        If String.IsNullOrEmpty(Me._NumeroNational) Then Return False
                End Select

                Return True
            End Get
        End Property

        ''' <summary>
        ''' Validité et formattage
        ''' </summary>
        Public ReadOnly Property IdentifiantBovinFormatted() As String
            Get
                If Me.IsValid Then
                    If Me._CodePays = "FR" Then
                        Dim numeroNatInt64 As Int64
                        ' French numbers that parse as Int64 are reformatted with the pattern "00
                        ' 0000 0000"; as a .NET custom numeric format this turns "0123456789",
                        ' parsed to 123456789, back into "01 2345 6789", giving "FR 01 2345 6789".
                        If Int64.TryParse(Me._NumeroNational, numeroNatInt64) Then
                            Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0} {1}", Me._CodePays.Trim(), GallaTor.Extensions.Int64Extensions.ToCustomString(numeroNatInt64, "00 0000 0000").Trim())
                        Else
                            ' A ten-character French number that is not a whole number, such as
                            ' one containing letters, is shown unformatted.
                            Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0} {1}", Me._CodePays.Trim(), Me._NumeroNational.Trim())
                        End If
                    Else
                        Return GallaTor.Extensions.StringExtensions.ToFormatInvariant("{0} {1}", Me._CodePays.Trim(), Me._NumeroNational.Trim())
                    End If
                Else
                    ' Every invalid or empty identifier displays this fixed marker instead of its
                    ' fields.
                    Return "# NON VALIDE #"
                End If
            End Get
        End Property

#End Region

    End Class

End Namespace
