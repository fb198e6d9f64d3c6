Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.References

    ''' <summary>
    ''' One value of a reference list: the list code (<see cref="CodeRef"/>), the value
    ''' (<see cref="ValRef"/>), its label (<see cref="LibRef"/>) and its display order. The code and
    ''' value pair identifies it. Derived classes read it from their own table.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class BaseRefDivers
        Inherits DataEntity

#Region " Champs "

        ''' <summary>
        ''' _CodeRef and _ValRef together make up IdentiteEntiteMetier. The other constructors and
        ''' every Set method turn Nothing into an empty string. The DataRow and serialization
        ''' constructors do not set these fields themselves.
        ''' </summary>
        Private _CodeRef As String
        Private _ValRef As String
        Private _LibRef As String
        Private _Ordre As Integer

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' The three strings start empty rather than Nothing, and _Ordre keeps its default of 0, so
        ''' a fresh instance reads as an empty code/value pair with identity "/".
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            _CodeRef = String.Empty
            _ValRef = String.Empty
            _LibRef = String.Empty
        End Sub

        ''' <summary>
        ''' This constructor sets none of the four fields. They stay Nothing and 0 until a derived
        ''' class fills them through the Set methods below.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Protected Sub New(ByVal codeRef As String, ByVal valRef As String, ByVal libRef As String)
            MyBase.New()
            _CodeRef = If(codeRef, String.Empty)
            _ValRef = If(valRef, String.Empty)
            _LibRef = If(libRef, String.Empty)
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

        ''' <summary>After the base data: code, value, label, order.</summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            ' Writes the base data first and then exactly four values.
            ' InternalDeserializeOwnedData must read the same four in the same order, so a field
            ' added, removed or moved here has to change there too, or every later value in the
            ' stream is misread.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(_CodeRef)
            writer.WriteOptimized(_ValRef)
            writer.WriteOptimized(_LibRef)
            writer.WriteOptimized(_Ordre)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            ' Mirrors the write order: code, value, label, then order. The strings come back as
            ' the reader returns them, not coalesced to empty.
            _CodeRef = reader.ReadOptimizedString()
            _ValRef = reader.ReadOptimizedString()
            _LibRef = reader.ReadOptimizedString()
            _Ordre = reader.ReadOptimizedInt32()
        End Sub

#End Region

#Region " Propriétés "

        Public ReadOnly Property CodeRef() As String
            Get
                Return _CodeRef
            End Get
        End Property

        Public ReadOnly Property ValRef() As String
            Get
                Return _ValRef
            End Get
        End Property

        Public ReadOnly Property LibRef() As String
            Get
                Return _LibRef
            End Get
        End Property

        Public ReadOnly Property Ordre() As Integer
            Get
                Return _Ordre
            End Get
        End Property

        ''' <summary>"CODE/VALEUR".</summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' For example, CodeRef "PAYS" and ValRef "FR" give "PAYS/FR". Two entries with the
                ' same code and value share this identity even when their labels or orders differ.
                Return _CodeRef & "/" & _ValRef
            End Get
        End Property

#End Region

#Region " Modification (remplissage par les classes dérivées) "

        ''' <summary>
        ''' Each string setter turns Nothing into an empty string. After any Set call the property
        ''' therefore never returns Nothing.
        ''' </summary>
        Protected Sub SetCodeRef(ByVal value As String)
            _CodeRef = If(value, String.Empty)
        End Sub

        Protected Sub SetValeurRef(ByVal value As String)
            _ValRef = If(value, String.Empty)
        End Sub

        Protected Sub SetLibelleRef(ByVal value As String)
            _LibRef = If(value, String.Empty)
        End Sub

        ''' <summary>
        ''' No range check: any integer, including a negative one, is kept as the display order.
        ''' </summary>
        Protected Sub SetOrdre(ByVal value As Integer)
            _Ordre = value
        End Sub

#End Region

    End Class

End Namespace
