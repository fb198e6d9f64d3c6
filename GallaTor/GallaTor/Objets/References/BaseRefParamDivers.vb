Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.FastSerializer.SerializationExtensions
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.References

    ''' <summary>
    ''' One global parameter identified by its code, holding a text, a date, a number and a
    ''' boolean value plus a comment. Derived classes read it from their own table.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseRefParamDivers
        Inherits DataEntity

#Region " Champs "

        ''' <summary>
        ''' Only _RefDate can express "no value", through Nothing. _RefNombre and _RefBoolean fall
        ''' back to 0 and False. The three strings are kept non-null by the constructors and
        ''' setters, except after the DataRow constructor.
        ''' </summary>
        Private _CodeRef As String
        Private _RefTexte As String
        Private _RefDate As Nullable(Of DateTime)
        Private _RefNombre As Integer
        Private _RefBoolean As Boolean
        Private _Commentaire As String

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Strings start empty. The date, number and boolean keep their defaults: Nothing, 0 and
        ''' False.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            _CodeRef = String.Empty
            _RefTexte = String.Empty
            _Commentaire = String.Empty
        End Sub

        ''' <summary>
        ''' This constructor sets none of the six fields. The strings stay Nothing until a derived
        ''' class calls the Set methods.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        ''' <summary>
        ''' Nothing passed for a string becomes an empty string. The date is stored as given, so
        ''' Nothing here means the parameter has no date.
        ''' </summary>
        Protected Sub New(ByVal codeRef As String, _
                          ByVal refTexte As String, _
                          ByVal refDate As Nullable(Of DateTime), _
                          ByVal refNombre As Integer, _
                          ByVal refBoolean As Boolean, _
                          ByVal commentaire As String)
            MyBase.New()
            _CodeRef = If(codeRef, String.Empty)
            _RefTexte = If(refTexte, String.Empty)
            _RefDate = refDate
            _RefNombre = refNombre
            _RefBoolean = refBoolean
            _Commentaire = If(commentaire, String.Empty)
        End Sub

#End Region

#Region " Serialization "

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>After the base data: code, text, date, number, boolean, comment.</summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            ' Writes the base data, then six values in a fixed order. InternalDeserializeOwnedData
            ' reads them back in that same order, so both lists must change together.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CodeRef)
            writer.WriteOptimized(_RefTexte)
            ' The nullable date and the boolean use their own write calls. Each must stay paired
            ' with its read counterpart, ReadOptimizedNullableDateTime and ReadBoolean, or the
            ' stream falls out of step.
            writer.WriteOptimized(_RefDate)
            writer.WriteOptimized(_RefNombre)
            writer.Write(_RefBoolean)
            writer.WriteOptimized(_Commentaire)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Same order as the write: code, text, date, number, boolean, comment. A date written
            ' as Nothing comes back as Nothing.
            _CodeRef = reader.ReadOptimizedString()
            _RefTexte = reader.ReadOptimizedString()
            _RefDate = reader.ReadOptimizedNullableDateTime()
            _RefNombre = reader.ReadOptimizedInt32()
            _RefBoolean = reader.ReadBoolean()
            _Commentaire = reader.ReadOptimizedString()
        End Sub

#End Region

#Region " Propriétés "

        Public ReadOnly Property CodeRef() As String
            Get
                Return _CodeRef
            End Get
        End Property

        Public ReadOnly Property RefTexte() As String
            Get
                Return _RefTexte
            End Get
        End Property

        Public ReadOnly Property RefDate() As Nullable(Of DateTime)
            Get
                Return _RefDate
            End Get
        End Property

        Public ReadOnly Property RefNombre() As Integer
            Get
                Return _RefNombre
            End Get
        End Property

        Public ReadOnly Property RefBoolean() As Boolean
            Get
                Return _RefBoolean
            End Get
        End Property

        Public ReadOnly Property Commentaire() As String
            Get
                Return _Commentaire
            End Get
        End Property

        ''' <summary>The parameter code.</summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The identity is the code alone, unlike BaseRefDivers, which joins code and
                ' value. Two parameters with the same code therefore share an identity whatever
                ' their values.
                Return _CodeRef
            End Get
        End Property

#End Region

#Region " Modification (remplissage par les classes dérivées) "

        ''' <summary>
        ''' Nothing becomes an empty string here, as in the constructor.
        ''' </summary>
        Protected Sub SetCodeRef(ByVal value As String)
            _CodeRef = If(value, String.Empty)
        End Sub

        Protected Sub SetRefTexte(ByVal value As String)
            _RefTexte = If(value, String.Empty)
        End Sub

        ''' <summary>
        ''' Accepts Nothing, which clears the date. This is the only way a derived class can mark
        ''' the date as absent.
        ''' </summary>
        Protected Sub SetRefDate(ByVal value As Nullable(Of DateTime))
            _RefDate = value
        End Sub

        ''' <summary>
        ''' No range check: any integer is stored.
        ''' </summary>
        Protected Sub SetRefNombre(ByVal value As Integer)
            _RefNombre = value
        End Sub

        ''' <summary>
        ''' The boolean has no unset state; False is both the default and an explicit value.
        ''' </summary>
        Protected Sub SetRefBoolean(ByVal value As Boolean)
            _RefBoolean = value
        End Sub

        ''' <summary>
        ''' Nothing becomes an empty string, so Commentaire never returns Nothing after this call.
        ''' </summary>
        Protected Sub SetCommentaire(ByVal value As String)
            _Commentaire = If(value, String.Empty)
        End Sub

#End Region

    End Class

End Namespace
