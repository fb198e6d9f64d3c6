' Base entity shared by cows and calves. It holds identity, parentage, breed codes and dates, and
' lets subclasses fill them through protected setters while it supplies the read-only properties,
' serialization and lazy genealogy loading. Subclasses must provide LoadGenealogie and the last
' insemination and calving dates; the genealogy is fetched on first access to Genealogie and then
' kept. Breed codes are stored as raw strings and turned into Race objects only when read.
' FillEntityFromDataRow here only clears the lactation and milk-observation flags, leaving column
' parsing to subclasses.
Imports GallaTor.Objets.Core
Imports Lordaren.Elevage.Objets.Belterex
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer

Namespace Belterex

    ''' <summary>
    ''' Objet métier regroupant les fonctions communes à tous les veaux et bovins.
    ''' </summary>
    <Global.System.Serializable()> _
Public MustInherit Class BaseBovin
        Inherits DataEntity

        ''' <summary>
        ''' Protected, so only subclasses construct it; the row and position are forwarded unchanged
        ''' to DataEntity.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#Region " Serialization "

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

            ' Base data first, then the fields in a fixed order ending with two
            ' flag-and-collection pairs. InternalDeserializeOwnedData must consume them in the
            ' same order.
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteObject(Me._NumBovin)
            writer.WriteOptimized(Me._Nom)
            ' The enum is written as an Int32 and read back with ReadOptimizedInt32, then cast to
            ' Sexe.
            writer.WriteOptimized(CType(Me._Sexe, Int32))
            writer.WriteOptimized(Me._DtNaiss)
            writer.WriteObject(Me._NumeroChepNais)
            writer.WriteOptimized(Me._NumTravail)
            writer.WriteOptimized(Me._TypeRacialSujet)
            writer.WriteObject(Me._MereIPG)
            writer.WriteOptimized(Me._TypeRacialMere)
            writer.WriteObject(Me._PereIPG)
            writer.WriteOptimized(Me._TypeRacialPere)
            writer.WriteOptimized(Me._DtPremierVelage)
            writer.WriteObject(Me._Genealogie)
            ' Each loaded flag is written just before its collection, so the reader sees flag,
            ' then object, twice.
            writer.Write(Me._Loaded_Lactations)
            writer.WriteObject(Me._Lactations)
            writer.Write(Me._Loaded_ObservationsLaitieres)
            writer.WriteObject(Me._ObservationsLaitieres)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If (reader Is Nothing) Then Throw New ArgumentNullException("reader")

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                Me._NumBovin = CType(.ReadObject, IdentifiantBovin)
                Me._Nom = .ReadOptimizedString
                ' Casts the stored integer back to the Sexe enum, undoing the conversion made when
                ' writing.
                Me._Sexe = CType(.ReadOptimizedInt32, Sexe)
                Me._DtNaiss = .ReadOptimizedDateTime
                Me._NumeroChepNais = CType(.ReadObject, IdentifiantCheptel)
                Me._NumTravail = .ReadOptimizedString
                Me._TypeRacialSujet = .ReadOptimizedString
                Me._MereIPG = CType(.ReadObject, IdentifiantBovin)
                Me._TypeRacialMere = .ReadOptimizedString
                Me._PereIPG = CType(.ReadObject, IdentifiantBovin)
                Me._TypeRacialPere = .ReadOptimizedString
                Me._DtPremierVelage = .ReadOptimizedDateTime
                Me._Genealogie = CType(.ReadObject, BaseGenealogie)
                ' The flag is restored, but the next ReadObject result is discarded. Reading it
                ' still keeps the stream aligned for the following flag, and _Lactations, being
                ' ReadOnly, cannot be assigned outside a constructor.
                Me._Loaded_Lactations = .ReadBoolean()
                .ReadObject()
                ' Same pattern for milk observations: the flag is kept and the object slot is read
                ' only to advance the reader.
                Me._Loaded_ObservationsLaitieres = .ReadBoolean()
                .ReadObject()
            End With
        End Sub

#End Region

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Returns the identifier's text, or an empty string while no number has been set
                ' through SetNumAnimal.
                If (Me._NumBovin IsNot Nothing) Then Return Me._NumBovin.ToString()

                Return String.Empty
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Bovin"
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            ' Clears both loaded flags on each fill. Nothing is read from dRow here; subclasses
            ' set the fields through the setters below.
            Me._Loaded_Lactations = False
            Me._Loaded_ObservationsLaitieres = False
        End Sub

        Protected Sub SetNumAnimal(ByVal paysBovin As String, ByVal numBovin As String)
            ' Both parts must be non-empty, otherwise the identifier keeps its previous value. For
            ' example, ("FR", "") leaves a fresh object with Nothing.
            If ((Not String.IsNullOrEmpty(paysBovin)) And (Not String.IsNullOrEmpty(numBovin))) Then
                Me._NumBovin = New IdentifiantBovin(paysBovin, numBovin)
            End If
        End Sub

        Protected Sub SetSexe(ByVal sex As String)
            If (Not String.IsNullOrEmpty(sex)) Then
                ' Upper-casing lets lower-case letters match. For example, "f" becomes "F" and
                ' gives Femelle, "1" gives Mâle and "X" gives NonDefini, while Nothing or an empty
                ' string leaves _Sexe unchanged.
                Select Case sex.ToUpperInvariant()
                    Case "M", "1"
                        Me._Sexe = Objets.Belterex.Sexe.Mâle

                    Case "F", "2"
                        Me._Sexe = Objets.Belterex.Sexe.Femelle

                    Case Else
                        Me._Sexe = Objets.Belterex.Sexe.NonDefini
                End Select
            End If
        End Sub

        Protected Sub SetNom(ByVal sNom As String)
            ' Assigned without a guard, so Nothing or empty overwrite the name, unlike the
            ' identifier and breed setters.
            Me._Nom = sNom
        End Sub
        Protected Sub SetDateNaissance(ByVal dtNaiss As Date)
            Me._DtNaiss = dtNaiss
        End Sub

        Protected Sub SetChepNaiss(ByVal paysChepNaiss As String, ByVal numChepNaiss As String)
            ' Same rule as SetNumAnimal: the birth herd is created only when both country and
            ' number are non-empty.
            If ((Not String.IsNullOrEmpty(paysChepNaiss)) And (Not String.IsNullOrEmpty(numChepNaiss))) Then
                Me._NumeroChepNais = New IdentifiantCheptel(paysChepNaiss, numChepNaiss)
            End If
        End Sub

        Protected Sub SetNumTravail(ByVal numTrav As String)
            ' Unguarded like SetNom, so an empty work number replaces the previous one.
            Me._NumTravail = numTrav
        End Sub

        Protected Sub SetTypeRacialSujet(ByVal typRac As String)
            ' An empty or Nothing code keeps the previously stored breed code.
            If (Not String.IsNullOrEmpty(typRac)) Then
                Me._TypeRacialSujet = typRac
            End If
        End Sub

        Protected Sub SetNumMere(ByVal paysMere As String, ByVal numMere As String)
            ' The mother's identifier follows the same both-parts-required rule as SetNumAnimal.
            If ((Not String.IsNullOrEmpty(paysMere)) And (Not String.IsNullOrEmpty(numMere))) Then
                Me._MereIPG = New IdentifiantBovin(paysMere, numMere)
            End If
        End Sub

        Protected Sub SetTypeRacialMere(ByVal typRac As String)
            If (Not String.IsNullOrEmpty(typRac)) Then
                Me._TypeRacialMere = typRac
            End If
        End Sub

        Protected Sub SetNumPere(ByVal paysPere As String, ByVal numPere As String)
            ' The father's identifier follows the same both-parts-required rule.
            If ((Not String.IsNullOrEmpty(paysPere)) And (Not String.IsNullOrEmpty(numPere))) Then
                Me._PereIPG = New IdentifiantBovin(paysPere, numPere)
            End If
        End Sub

        Protected Sub SetTypeRacialPere(ByVal typRac As String)
            If (Not String.IsNullOrEmpty(typRac)) Then
                Me._TypeRacialPere = typRac
            End If
        End Sub

        Protected Sub SetDatePremierVelage(ByVal dt As Date)
            Me._DtPremierVelage = dt
        End Sub
        Protected Sub SetGenealogie(ByVal gen As BaseGenealogie)
            Me._Genealogie = gen
        End Sub

#Region " Infos de base "

        ''' <summary>
        ''' Numéro perso de l'individu.
        ''' </summary>
        Public ReadOnly Property Numero() As IdentifiantBovin
            Get
                Return Me._NumBovin
            End Get
        End Property

        Public ReadOnly Property Nom() As String
            Get
                Return Me._Nom
            End Get
        End Property

        Public ReadOnly Property Sexe() As Objets.Belterex.Sexe
            Get
                Return Me._Sexe
            End Get
        End Property

        Public ReadOnly Property DateNaissance() As Date
            Get
                Return Me._DtNaiss
            End Get
        End Property

        Public ReadOnly Property NumeroCheptelNaissance() As IdentifiantCheptel
            Get
                Return Me._NumeroChepNais
            End Get
        End Property

        Public ReadOnly Property NumTravail() As String
            Get
                Return Me._NumTravail
            End Get
        End Property

        ''' <summary>
        ''' Type racial du sujet.<br></br>
        ''' Vaches : ancien système (chiffre-code-pays)<br></br>
        ''' Veaux : Ancien ou nouveau système (lettre=code-pays).
        ''' </summary>
        Public ReadOnly Property TypeRacialSujet() As Race
            Get
                ' Converts the stored code on every read. A code that RaceExists rejects yields
                ' Nothing rather than an exception.
                If (Race.RaceExists(Me._TypeRacialSujet)) Then Return Race.GetRace(Me._TypeRacialSujet)

                Return Nothing
            End Get
        End Property

        Public ReadOnly Property MereIpg() As IdentifiantBovin
            Get
                Return Me._MereIPG
            End Get
        End Property

        Public ReadOnly Property TypeRacialMereIpg() As Race
            Get
                If (Race.RaceExists(Me._TypeRacialMere)) Then Return Race.GetRace(Me._TypeRacialMere)

                Return Nothing
            End Get
        End Property

        Public ReadOnly Property PereIpg() As IdentifiantBovin
            Get
                Return Me._PereIPG
            End Get
        End Property

        Public ReadOnly Property TypeRacialPereIpg() As Race
            Get
                If (Race.RaceExists(Me._TypeRacialPere)) Then Return Race.GetRace(Me._TypeRacialPere)

                Return Nothing
            End Get
        End Property

        Public ReadOnly Property DatePremierVelage() As Date
            Get
                Return Me._DtPremierVelage
            End Get
        End Property

        ''' <summary>
        ''' Numéro d'IPG de l'animal formaté selon le pays.
        ''' </summary>
        Public ReadOnly Property IdentifiantBovinFormatted() As String
            Get
                ' Delegates formatting to the identifier, and gives an empty string when there is
                ' none.
                If (Me._NumBovin IsNot Nothing) Then Return Me._NumBovin.IdentifiantBovinFormatted

                Return String.Empty
            End Get
        End Property

        ''' <summary>
        ''' Cheptel naisseur.
        ''' </summary>
        ''' <returns>Le cheptel naisseur de la vache.<br></br>
        ''' Null si aucun.</returns>
        Public ReadOnly Property CheptelNaisseur() As Cheptel
            Get
                ' Loads the birth herd on every access, with no caching here, so repeated reads
                ' repeat the lookup.
                Return Cheptel.Load(Me._NumeroChepNais)
            End Get
        End Property

        ''' <summary>
        ''' Subclasses supply how a genealogy is fetched for an animal; Genealogie calls it with
        ''' Numero.
        ''' </summary>
        Protected MustOverride Function LoadGenealogie(ByVal bov As IdentifiantBovin) As BaseGenealogie

        Public ReadOnly Property Genealogie() As BaseGenealogie
            Get
                ' Lazy: the genealogy loads on first read using Numero. If LoadGenealogie returns
                ' Nothing, the next read tries again; a value from SetGenealogie or
                ' deserialization skips the load.
                If (Me._Genealogie Is Nothing) Then Me._Genealogie = Me.LoadGenealogie(Me.Numero)

                Return Me._Genealogie
            End Get
        End Property

#End Region

#Region " Performances d'insémination et velage "

        ''' <summary>
        ''' Date à laquelle la bête a été inséminée la dernière fois.
        ''' </summary>
        Public MustOverride ReadOnly Property DateDerniereIA() As DateTime

        ''' <summary>
        ''' Date à laquelle a eu lieu le dernier vêlage.
        ''' </summary>
        Public MustOverride ReadOnly Property DateDernierVelage() As DateTime

#End Region

#Region " Lactations "

        ''' <summary>
        ''' Collection des lactations de la bête.
        ''' </summary>
        Private _Loaded_Lactations As Boolean
        ''' <summary>
        ''' Written after _Loaded_Lactations during serialization, and its slot is read and
        ''' discarded during deserialization.
        ''' </summary>
        Private ReadOnly _Lactations As LactationCollection

#End Region

#Region " Observations laitières "

        ''' <summary>
        ''' Collection des observations laitières de la bête.
        ''' </summary>
        Private _Loaded_ObservationsLaitieres As Boolean
        ''' <summary>
        ''' Serialized after _Loaded_ObservationsLaitieres; on deserialization its slot is read only
        ''' to advance the stream.
        ''' </summary>
        Private ReadOnly _ObservationsLaitieres As ObservationLaitiereCollection

#End Region

#Region " Champs "

        ''' <summary>
        ''' Set only by SetNumAnimal, and stays Nothing until both country and number have been
        ''' given.
        ''' </summary>
        Private _NumBovin As IdentifiantBovin
        Private _Nom As String
        ''' <summary>
        ''' Filled by SetSexe from a letter or digit code; serialized as an Int32.
        ''' </summary>
        Private _Sexe As Sexe
        Private _DtNaiss As Date
        Private _NumeroChepNais As IdentifiantCheptel
        Private _NumTravail As String
        ''' <summary>
        ''' The raw breed codes for the animal, its mother and its father are stored as text and
        ''' turned into Race only by the TypeRacial properties.
        ''' </summary>
        Private _TypeRacialSujet As String
        Private _MereIPG As IdentifiantBovin
        Private _TypeRacialMere As String
        Private _PereIPG As IdentifiantBovin
        Private _TypeRacialPere As String
        Private _DtPremierVelage As Date
        ''' <summary>
        ''' Cache behind the Genealogie property, filled by SetGenealogie, deserialization or the
        ''' first lazy load.
        ''' </summary>
        Private _Genealogie As BaseGenealogie

#End Region

    End Class

End Namespace
