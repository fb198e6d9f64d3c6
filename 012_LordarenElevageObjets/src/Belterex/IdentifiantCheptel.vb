' Represents a herd identifier as a specialised IdentifiantTiers and adds display and lookup
' helpers over the base class's data. The string constructors pass TypeTiersEnum.Cheptel and an
' empty holder number to the base, and Copy rebuilds through the two-argument constructor. The
' class declares no fields of its own, so its fast serialization writes only what IdentifiantTiers
' writes. DebuggerStepThrough makes the debugger step over its members.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.FastSerializer
Imports Lordaren.InterServices.Objets
Imports GallaTor.Objets.Core

Namespace Belterex

    <Serializable(), DebuggerStepThrough()> Public NotInheritable Class IdentifiantCheptel
        Inherits IdentifiantTiers
        Implements ICopyable(Of IdentifiantCheptel)

#Region " constructeurs "

        ''' <summary>
        ''' New
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal numeroTiers As IdentifiantTiers)
            ' Wraps an existing IdentifiantTiers; unlike the string constructors, this one does
            ' not pass TypeTiersEnum.Cheptel itself.
            MyBase.New(numeroTiers)
        End Sub

        ''' <summary>
        ''' New
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal paysCheptel As String, ByVal numeroCheptel As String)
            Me.New(paysCheptel, numeroCheptel, String.Empty)
        End Sub

        ''' <summary>
        ''' New privé
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub New(ByVal paysCheptel As String, ByVal numeroCheptel As String, ByVal numeroDetenteur As String)
            ' The holder number is empty on this path because its only caller passes String.Empty.
            MyBase.New(paysCheptel, numeroCheptel, TypeTiersEnum.Cheptel, numeroDetenteur)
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

#Region " Méthodes "

        ''' <summary>
        '''  GetObjectData
        ''' </summary>
        <Security.SecurityCritical()> _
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

        End Sub

        ''' <summary>
        ''' Recopie d'objet
        ''' </summary>
        Public Overloads Function Copy() As IdentifiantCheptel Implements ICopyable(Of IdentifiantCheptel).Copy
            ' The copy is built from CodePays and Numero only, so it gets an empty holder number
            ' and the Cheptel type even if this instance was built from another IdentifiantTiers.
            Return New IdentifiantCheptel(Me.CodePays, Me.Numero)
        End Function

#End Region

#Region " Accesseurs "

        ''' <summary>
        ''' Shadows rather than Overrides: code holding an IdentifiantTiers reference reaches the
        ''' base member, not this one.
        ''' </summary>
        Public Shadows ReadOnly Property TypeTiers() As TypeTiersEnum
            Get
                Return MyBase.TypeTiers
            End Get
        End Property

        ''' <summary>
        ''' Code pays
        ''' </summary>
        Public Shadows ReadOnly Property CodePays() As String
            Get
                ' The country code is the base class's EnteteNumero.
                Return MyBase.EnteteNumero
            End Get
        End Property

        ''' <summary>
        ''' Retourne si le cheptel est celui du service élevage
        ''' </summary>
        Public ReadOnly Property IsCheptelServiceElevage() As Boolean
            Get
                ' True only for country "FR" with this single fixed herd number; And evaluates
                ' both comparisons because it does not short-circuit.
                Return CodePays = "FR" And Me.NumeroSansEntete = "67447999"
            End Get
        End Property

        ''' <summary>
        ''' Libellé du numéro de cheptel
        ''' </summary>
        Public ReadOnly Property LibelleNumeroCheptel() As String
            Get
                ' Trim drops the leading space when the country code is empty, leaving just the
                ' number without its header.
                Return (Me.CodePays & " " & Me.NumeroSansEntete).Trim()
            End Get
        End Property

#End Region

    End Class

End Namespace
