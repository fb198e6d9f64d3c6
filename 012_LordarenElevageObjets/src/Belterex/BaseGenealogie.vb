' Holds a bovine's genealogy: its own identifier, name and breed code, the genetic mother and
' father with their names, two initial breed codes, and the maternal grandfather with his name.
' Subclasses fill these fields through the protected Set methods. Serialization writes and reads
' all eleven fields after the base data in one fixed order. The three breed properties turn stored
' codes into Race objects each time they are read.
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions

Namespace Belterex
<Serializable()> _
Public MustInherit Class BaseGenealogie
    Inherits DataEntity

    Private _NumBovin As IdentifiantBovin           'c'est la clé, celle pour charger et récupérer ce genre de données
    Private _RaceSujet As String 
    Private _MereGen As IdentifiantBovin 
    Private _PereGen As IdentifiantBovin 
    Private _CodeRaceInit1 As String 
    Private _CodeRaceInit2 As String 
    Private _NomMereGen As String 
    Private _NomPereGen As String 
    Private _Nom As String 
    Private _GrandPereMat As IdentifiantBovin
    Private _NomGrandPereMat As String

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

        ' The order and types here form the contract with InternalDeserializeOwnedData.
        ' Identifiers go through WriteObject and strings through WriteOptimized, interleaved as
        ' listed, so inserting a field means inserting its read at the same position.
        MyBase.InternalSerializeOwnedData(writer, context)

        ' Serialisation
        writer.WriteObject(_NumBovin)
        writer.WriteOptimized(_RaceSujet)
        writer.WriteObject(_MereGen)
        writer.WriteObject(_PereGen)
        writer.WriteOptimized(_CodeRaceInit1)
        writer.WriteOptimized(_CodeRaceInit2)
        writer.WriteOptimized(_NomMereGen)
        writer.WriteOptimized(_NomPereGen)
        writer.WriteOptimized(_Nom)
        writer.WriteObject(_GrandPereMat)
        writer.WriteOptimized(_NomGrandPereMat)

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
            _NumBovin = .ReadObject()
            ' _raceSujet binds to the declared _RaceSujet because VB identifiers are
            ' case-insensitive; the same holds for the other lower-case spellings in this class.
            _raceSujet = .ReadOptimizedString()
            _MereGen = .ReadObject()
            _PereGen = .ReadObject()
            _CodeRaceInit1 = .ReadOptimizedString()
            _CodeRaceInit2 = .ReadOptimizedString()
            _NomMereGen = .ReadOptimizedString()
            _NomPereGen = .ReadOptimizedString()
            _Nom = .ReadOptimizedString()
            _GrandPereMat = .ReadObject()
            _NomGrandPereMat = .ReadOptimizedString()

        End With

    End Sub

#End Region

    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
            ' The key is the bovine identifier's text alone. It is empty until SetNumAnimal has
            ' received two non-empty parts or deserialization has restored the identifier.
            If _NumBovin IsNot Nothing Then
                Return _numBovin.ToString()
            Else
                Return String.Empty
            End If
        End Get
    End Property
    ''' <summary>
    ''' Both parts must be non-empty. If either is Nothing or empty, the call is ignored and the
    ''' previous identifier stays, possibly Nothing. For example, SetNumAnimal("FR", "") leaves
    ''' Numero unchanged.
    ''' </summary>
    Protected Sub SetNumAnimal(ByVal paysBovin As String, ByVal numBovin As String)
        If Not String.IsNullOrEmpty(paysBovin) And Not String.IsNullOrEmpty(numBovin) Then
            _numBovin = New IdentifiantBovin(paysBovin, numBovin)
        End If
    End Sub
    ''' <summary>
    ''' An empty or Nothing code is ignored rather than clearing an earlier value, so the breed
    ''' setters can set a code but never reset one.
    ''' </summary>
    Protected Sub SetRaceSujet(ByVal sRace As String)
        If Not String.IsNullOrEmpty(sRace) Then
            _raceSujet = sRace
        End If
    End Sub
    Protected Sub SetNumMereGen(ByVal paysMereGen As String, ByVal numMereGen As String)
        If Not String.IsNullOrEmpty(paysMereGen) And Not String.IsNullOrEmpty(numMereGen) Then
            _MereGen = New IdentifiantBovin(paysMereGen, numMereGen)
        End If
    End Sub
    Protected Sub SetNumPereGen(ByVal paysPereGen As String, ByVal numPereGen As String)
        If Not String.IsNullOrEmpty(paysPereGen) And Not String.IsNullOrEmpty(numPereGen) Then
            _PereGen = New IdentifiantBovin(paysPereGen, numPereGen)
        End If
    End Sub
    Protected Sub SetRaceInit1(ByVal sRace As String)
        If Not String.IsNullOrEmpty(sRace) Then
            _codeRaceInit1 = sRace
        End If
    End Sub
    Protected Sub SetRaceInit2(ByVal sRace As String)
        If Not String.IsNullOrEmpty(sRace) Then
            _codeRaceInit2 = sRace
        End If
    End Sub
    ''' <summary>
    ''' Unlike the identifier and breed setters, the name setters store any value, including Nothing
    ''' or an empty string, overwriting what was there.
    ''' </summary>
    Protected Sub SetNomMereGen(ByVal nom As String)
        _nomMereGen = nom
    End Sub
    Protected Sub SetNomPereGen(ByVal nom As String)
        _nomPereGen = nom
    End Sub
    Protected Sub SetNom(ByVal nom As String)
        _nom = nom
    End Sub
    ''' <summary>
    ''' Uses the same both-parts-non-empty rule as SetNumAnimal, here for the maternal grandfather.
    ''' </summary>
    Protected Sub SetNumGrandPereMat(ByVal paysGrandPereMat As String, ByVal numGrandPereMat As String)
        If Not String.IsNullOrEmpty(paysGrandPereMat) And Not String.IsNullOrEmpty(numGrandPereMat) Then
            _GrandPereMat = New IdentifiantBovin(paysGrandPereMat, numGrandPereMat)
        End If
    End Sub
    Protected Sub SetNomGrandPereMat(ByVal nom As String)
        _NomGrandPereMat = nom
    End Sub
    Public ReadOnly Property Numero As IdentifiantBovin
        Get
            Return _numBovin
        End Get
    End Property

    ''' <summary>
    ''' Each read looks the code up again through Race.RaceExists and Race.GetRace, and an unknown
    ''' code yields Nothing. CodeRaceInitial1 and CodeRaceInitial2 follow the same pattern.
    ''' </summary>
    Public ReadOnly Property RaceSujet As Race
        Get
            If Race.RaceExists(_raceSujet) Then
                Return Race.GetRace(_raceSujet)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property MereGenetique As IdentifiantBovin
        Get
            Return _mereGen
        End Get
    End Property

    Public ReadOnly Property PereGenetique As IdentifiantBovin
        Get
            Return _pereGen
        End Get
    End Property

    Public ReadOnly Property CodeRaceInitial1 As Race
        Get
            If Race.RaceExists(_codeRaceInit1) Then
                Return Race.GetRace(_codeRaceInit1)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property CodeRaceInitial2 As Race
        Get
            If Race.RaceExists(_codeRaceInit2) Then
                Return Race.GetRace(_codeRaceInit2)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property NomMereGenetique As String
        Get
            Return _nomMereGen
        End Get
    End Property

    Public ReadOnly Property NomPereGenetique As String
        Get
            Return _nomPereGen
        End Get
    End Property

    Public ReadOnly Property Nom As String
        Get
            Return _Nom
        End Get
    End Property

    Public ReadOnly Property GrandPereMaternel As IdentifiantBovin
        Get
            Return _grandPereMat
        End Get
    End Property

    Public ReadOnly Property NomGrandPereMaternel As String
        Get
            Return _nomGrandPereMat
        End Get
    End Property

End Class
End Namespace
