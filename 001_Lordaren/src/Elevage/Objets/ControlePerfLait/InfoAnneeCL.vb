' Holds one row of yearly information of a given type: one string per month plus a yearly value,
' stored by NomMois key in a private dictionary. The constructor fixes the type and year and
' starts with an empty dictionary. LoadJoursOuvres fills it with working-day counts. Binary
' serialization writes the type, the year and the dictionary in that order and reads them back in
' the same order. The month properties return an empty string for any missing entry instead of
' throwing.
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.Extensions

Namespace Elevage.Objets.ControlePerfLait

    ''' <summary>
    ''' Stockage des informations de type ANNEE
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class InfoAnneeCL
        Inherits BaseEntity
        Implements ICopyable(Of InfoAnneeCL)

#Region " Fields "

        ''' <summary>
        ''' Together with _Annee's year number, this forms the business identity returned by
        ''' IdentiteEntiteMetier.
        ''' </summary>
        Private _TypeInfo As String
        Private _Annee As Annee
        ''' <summary>
        ''' Uses a private nested dictionary type, so entries can be added only from inside this
        ''' class, through InternalDetailMois.
        ''' </summary>
        Private _DetailMois As InfoMensuelleCLDictionary

#End Region

#Region " Constructeurs "

        ''' <summary>
        ''' Both arguments are required and Nothing throws. Until the dictionary is filled, every
        ''' month property and InfoAnnee return String.Empty.
        ''' </summary>
        Public Sub New(ByVal typeInfo As String, ByVal an As Annee)
            MyBase.New()
            If (typeInfo Is Nothing) Then
                Throw New ArgumentNullException("typeInfo")
            End If
            If (an Is Nothing) Then
                Throw New ArgumentNullException("an")
            End If
            _TypeInfo = typeInfo
            _Annee = an
            _DetailMois = New InfoMensuelleCLDictionary
        End Sub

        ''' <summary>
        ''' Deserialization constructor; it forwards to BaseEntity.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " Méthodes & Fonctions "

#Region "Base Entity"

#Region " Sérialisation binaire "

        <Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' The write order must match InternalDeserializeOwnedData exactly: type string, then year,
        ''' then dictionary. Changing one method without the other breaks reading.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(_TypeInfo)
            writer.WriteObject(_Annee)
            writer.WriteObject(_DetailMois)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then
                Throw New ArgumentNullException("reader")
            End If
            MyBase.InternalDeserializeOwnedData(reader, context)
            With reader
                ' Reads the fields back in the same order they were written.
                _TypeInfo = .ReadOptimizedString()
                _Annee = CType(.ReadObject(), Annee)
                _DetailMois = CType(.ReadObject(), InfoMensuelleCLDictionary)
            End With
        End Sub

#End Region

#End Region

        Public Function Copy() As InfoAnneeCL Implements ICopyable(Of InfoAnneeCL).Copy
            Return CType(MyBase.CopyCore(), InfoAnneeCL)
        End Function

#End Region

#Region " Propriétés "

#Region "Base Entity"

        ''' <summary>
        ''' Joins the type and the year number with a hyphen. For example, type "T" with AnneeNumber
        ''' 2024 gives "T-2024".
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier As String
            Get
                Return "{0}-{1}".ToFormatInvariant(_TypeInfo, _Annee.AnneeNumber)
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier As String
            Get
                Return "Info Annee CL"
            End Get
        End Property

#End Region

        Public ReadOnly Property TypeInformation As String
            Get
                Return _TypeInfo
            End Get
        End Property

        Public ReadOnly Property Annee As Annee
            Get
                Return _Annee
            End Get
        End Property
        ''' <summary>
        ''' Private accessor through which LoadJoursOuvres adds entries; nothing outside the class
        ''' can change the dictionary.
        ''' </summary>
        Private ReadOnly Property InternalDetailMois As InfoMensuelleCLDictionary
            Get
                Return _DetailMois
            End Get
        End Property

        ''' <summary>
        ''' Each month property checks ContainsKey first, so a missing month gives String.Empty
        ''' rather than a KeyNotFoundException.
        ''' </summary>
        Public ReadOnly Property Janvier As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Janvier) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Janvier)
            End Get
        End Property

        Public ReadOnly Property Fevrier As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Fevrier) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Fevrier)
            End Get
        End Property

        Public ReadOnly Property Mars As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Mars) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Mars)
            End Get
        End Property

        Public ReadOnly Property Avril As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Avril) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Avril)
            End Get
        End Property

        Public ReadOnly Property Mai As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Mai) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Mai)
            End Get
        End Property

        Public ReadOnly Property Juin As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Juin) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Juin)
            End Get
        End Property

        Public ReadOnly Property Juillet As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Juillet) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Juillet)
            End Get
        End Property

        Public ReadOnly Property Aout As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Aout) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Aout)
            End Get
        End Property

        Public ReadOnly Property Septembre As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Septembre) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Septembre)
            End Get
        End Property

        Public ReadOnly Property Octobre As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Octobre) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Octobre)
            End Get
        End Property

        Public ReadOnly Property Novembre As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Novembre) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Novembre)
            End Get
        End Property

        Public ReadOnly Property Decembre As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Decembre) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Decembre)
            End Get
        End Property

        ''' <summary>
        ''' Reads the NomMois.Annee entry, which holds the yearly aggregate; for LoadJoursOuvres
        ''' that is the total of working days.
        ''' </summary>
        Public ReadOnly Property InfoAnnee As String
            Get
                If (_DetailMois.ContainsKey(NomMois.Annee) = False) Then
                    Return String.Empty
                End If
                Return _DetailMois(NomMois.Annee)
            End Get
        End Property

#End Region

#Region " Chargements "

        ''' <summary>
        ''' Fills one entry per month, 1 to 12, with that month's working days formatted
        ''' invariantly. It then adds the yearly total under NomMois.Annee. The dictionary is
        ''' new, so Add never meets a duplicate key.
        ''' </summary>
        Public Shared Function LoadJoursOuvres(ByVal typeInfo As String, ByVal an As Annee) As InfoAnneeCL
            Dim info As InfoAnneeCL = New InfoAnneeCL(typeInfo, an)
            Dim totalAnnee As Integer = 0
            For i As Integer = 1 To 12
                Dim mois As Mois = New Mois(an.AnneeNumber, i)
                ' The loop counter becomes a Mois whose NumeroMois is the key. For example, a
                ' month with 21 working days stores "21" and adds 21 to totalAnnee.
                info.InternalDetailMois.Add(mois.NumeroMois, mois.NombreJoursOuvres.ToNumberInvariantString())
                totalAnnee += mois.NombreJoursOuvres
            Next
            ' The sum of the twelve monthly counts is stored as one more entry, read back by
            ' InfoAnnee.
            info.InternalDetailMois.Add(NomMois.Annee, totalAnnee.ToNumberInvariantString())
            Return info
        End Function

#End Region

#Region " Collection "

        ''' <summary>
        ''' Marked Serializable because it is held by a serializable entity and written through
        ''' WriteObject.
        ''' </summary>
        <Serializable()>
        Private NotInheritable Class InfoMensuelleCLDictionary
            Inherits Dictionary(Of NomMois, String)

            Public Sub New()
                MyBase.New()
            End Sub

        End Class

#End Region

    End Class

End Namespace
