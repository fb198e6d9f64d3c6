' Loads a bovine's genealogy row through a stored procedure and maps it onto the base genealogy
' setters. There are two variants. Genealogie takes every value, names included, from a single row
' and also keeps six raw strings of its own for the carrying mother, the sire's breed and the
' transplant flag. GenealogieVosgienne takes only identifiers and breeds from its row, then fills
' in names by loading the related animals. In both classes the shared Load overloads go from
' BaseBovin to IdentifiantBovin to ReadData and then to the private row constructor, and
' ReloadDataRow reruns ReadData with the current Numero. The two collection classes only add
' NewInstance factories over the base collection.
Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Objets.Intrants
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Intrants.Bovins
Imports Lordaren.Elevage.Objets.Belterex
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer

Namespace Belterex

  ''' <summary>
  ''' Représente la généalogie récupérée dans Arsoé pour un bovin.
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class Genealogie
    Inherits BaseGenealogie
    Implements ICopyable(Of Genealogie)

#Region " Champs privés "

    ''' <summary>
    ''' Raw codes and labels from the row, each stored as an empty string when its column is DBNull.
    ''' After deserialization they are restored from the stream instead.
    ''' </summary>
    Private _CPMerePort, _NumMerePort, _NomMerePort, _RaceMerePort, _RacePere As String

    ''' <summary>
    ''' Transplant flag as read. Only the exact value "O" makes Transplantation return True.
    ''' </summary>
    Private _CTranspl As String

#End Region 'Champs privés

#Region " Membres d'instances "

#Region " Constructeurs "

    ''' <summary>
    ''' Private, so rows become Genealogie instances only through the shared Load method, which
    ''' always passes row position 1.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

      MyBase.New(dRow, rowPosition)

    End Sub

#End Region 'Constructeurs

#Region " Sérialisation "

    ''' <summary>
    ''' Deserialization constructor paired with GetObjectData. It must keep this exact signature for
    ''' ISerializable to rebuild the object.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

      MyBase.New(info, context)

    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)

      MyBase.GetObjectData(info, context)

    End Sub

    ''' <summary>
    ''' Writes the base data first, then the six private strings. The order and the types must match
    ''' InternalDeserializeOwnedData exactly, or the fields read back shifted.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      MyBase.InternalSerializeOwnedData(writer, context)

      'Ajoute les données dont dépendent cet objet (c.-à-d. les données privées)

      writer.WriteOptimized(Me._CPMerePort)
      writer.WriteOptimized(Me._NumMerePort)
      writer.WriteOptimized(Me._NomMerePort)
      writer.WriteOptimized(Me._RaceMerePort)
      writer.WriteOptimized(Me._RacePere)
      writer.WriteOptimized(Me._CTranspl)

    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

      If reader Is Nothing Then
        Throw New ArgumentNullException("reader")
      End If

      MyBase.InternalDeserializeOwnedData(reader, context)

      'Lit les données dont dépendent cet objet (c.-à-d. les données privées)

      With reader
        ' Reads back in the same order the writer used: carrier country, carrier number, carrier
        ' name, carrier breed, sire breed, transplant flag.
        Me._CPMerePort = .ReadOptimizedString()
        Me._NumMerePort = .ReadOptimizedString()
        Me._NomMerePort = .ReadOptimizedString()
        Me._RaceMerePort = .ReadOptimizedString()
        Me._RacePere = .ReadOptimizedString()
        Me._CTranspl = .ReadOptimizedString()
      End With 'reader

    End Sub


#End Region 'Sérialisation

    ''' <summary>
    ''' Shadows the base Copy to return the concrete type. DirectCast throws if CopyCore produces an
    ''' object of another type.
    ''' </summary>
    Public Shadows Function Copy() As Genealogie Implements ICopyable(Of Genealogie).Copy

      Return DirectCast(Me.CopyCore(), Genealogie)

    End Function

#End Region 'Membres d'instances

#Region " Surcharges "

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Généalogie d'un bovin"
      End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

      If dRow Is Nothing Then
        Throw New ArgumentNullException("dRow")
      End If

      ' These three columns are read without a null check. A DBNull value becomes an empty string
      ' through ToString.
      Me.SetNumAnimal(dRow("CpBovin").ToString(), dRow("Bovin").ToString())
      Me.SetRaceSujet(dRow("Race").ToString())

      ' A parent identifier is set only when both the country code and the number are present. For
      ' example, CPNumMere null with NumMere "1234" sets both parts to empty. `And` evaluates both
      ' IsNull calls, which does not change the result.
      If Not dRow.IsNull("CPNumMere") And Not dRow.IsNull("NumMere") Then
        Me.SetNumMereGen(dRow("CPNumMere").ToString(), dRow("NumMere").ToString())
      Else
        Me.SetNumMereGen(String.Empty, String.Empty)
      End If
      If Not dRow.IsNull("CPNumPere") And Not dRow.IsNull("NumPere") Then
        Me.SetNumPereGen(dRow("CPNumPere").ToString(), dRow("NumPere").ToString())
      Else
        Me.SetNumPereGen(String.Empty, String.Empty)
      End If

      If Not dRow.IsNull("CodRacInit1") Then
        Me.SetRaceInit1(dRow("CodRacInit1").ToString())
      Else
        Me.SetRaceInit1(String.Empty)
      End If
      If Not dRow.IsNull("CodRacInit2") Then
        Me.SetRaceInit2(dRow("CodRacInit2").ToString())
      Else
        Me.SetRaceInit2(String.Empty)
      End If

      If Not dRow.IsNull("NomMere") Then
        Me.SetNomMereGen(dRow("NomMere").ToString())
      Else
        Me.SetNomMereGen(String.Empty)
      End If
      If Not dRow.IsNull("NomPere") Then
        Me.SetNomPereGen(dRow("NomPere").ToString())
      Else
        Me.SetNomPereGen(String.Empty)
      End If
      ' Nom is trimmed, and so is NomGPM below, whereas NomMere and NomPere are stored as read.
      If Not dRow.IsNull("Nom") Then
        Me.SetNom(dRow("Nom").ToString().Trim())
      Else
        Me.SetNom(String.Empty)
      End If

      ' The maternal grandsire follows the same pair rule: both CPGPM and NumGPM must be non-null,
      ' otherwise both parts are empty.
      If Not dRow.IsNull("CPGPM") And Not dRow.IsNull("NumGPM") Then
        Me.SetNumGrandPereMat(dRow("CPGPM").ToString(), dRow("NumGPM").ToString())
      Else
        Me.SetNumGrandPereMat(String.Empty, String.Empty)
      End If
      If Not dRow.IsNull("NomGPM") Then
        Me.SetNomGrandPereMat(dRow("NomGPM").ToString().Trim())
      Else
        Me.SetNomGrandPereMat(String.Empty)
      End If

      ' The class's own fields default to an empty string on DBNull, so the properties below never
      ' see Nothing from a freshly filled row.
      Me._CPMerePort = If(Not dRow.IsNull("CPNumMerePor"), dRow("CPNumMerePor").ToString(), String.Empty)
      Me._NumMerePort = If(Not dRow.IsNull("NumMerePor"), dRow("NumMerePor").ToString(), String.Empty)
      Me._NomMerePort = If(Not dRow.IsNull("NomMerePor"), dRow("NomMerePor").ToString(), String.Empty)
      Me._RaceMerePort = If(Not dRow.IsNull("RacMerePor"), dRow("RacMerePor").ToString(), String.Empty)
      Me._RacePere = If(Not dRow.IsNull("RacPere"), dRow("RacPere").ToString(), String.Empty)
      Me._CTranspl = If(Not dRow.IsNull("CTranspl"), dRow("CTranspl").ToString(), String.Empty)


    End Sub

    ''' <summary>
    ''' Reload queries the database again with the identifier already held, through the same
    ''' procedure Load uses.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
      Get
        Return Genealogie.ReadData(Me.Numero)
      End Get
    End Property

#End Region 'Surcharges

#Region " Propriétés "

    Public ReadOnly Property PaysMerePorteuse() As String
      Get
        Return Me._CPMerePort
      End Get
    End Property

    Public ReadOnly Property NumMerePorteuse() As String
      Get
        Return Me._NumMerePort
      End Get
    End Property

    Public ReadOnly Property NomMerePorteuse() As String
      Get
        Return Me._NomMerePort
      End Get
    End Property

    ''' <summary>
    ''' Converts the stored code into a Race only when Race.RaceExists accepts it, and returns
    ''' Nothing otherwise, including for an empty code.
    ''' </summary>
    Public ReadOnly Property RaceMerePorteuse() As Race
      Get
        If Race.RaceExists(Me._RaceMerePort) Then
          Return Race.GetRace(Me._RaceMerePort)
        End If
        Return Nothing
      End Get
    End Property

    Public ReadOnly Property RacePere() As Race
      Get
        If Race.RaceExists(Me._RacePere) Then
          Return Race.GetRace(Me._RacePere)
        End If
        Return Nothing
      End Get
    End Property

    Public ReadOnly Property Transplantation() As Boolean
      Get
        ' Any value other than "O", including an empty string from a null column, yields False.
        Return (Me._CTranspl = "O")
      End Get
    End Property

    ''' <summary>
    ''' Without a transplant, the carrying mother's breed is returned as the mother's breed. With a
    ''' transplant the result is Nothing.
    ''' </summary>
    Public ReadOnly Property RaceMere() As Race
      Get
        If Not Me.Transplantation Then
          Return Me.RaceMerePorteuse
        Else
          Return Nothing
        End If
      End Get
    End Property

#End Region 'Propriétés

#Region " Membres partagés "

#Region " Méthodes "

    ''' <summary>
    ''' Creates a new data worker on each call and fetches a single row keyed by country code and
    ''' national number. A Nothing result means the animal has no genealogy row, and Load turns that
    ''' into Nothing.
    ''' </summary>
    Private Shared Function ReadData(ByVal bovin As IdentifiantBovin) As DataRow

      If bovin Is Nothing Then
        Throw New ArgumentNullException("bovin")
      End If

      Dim dWrk As SqlServerWorker = BelterexDataWorker.NewInstance()
      Return dWrk.GetDataRow(CommandType.StoredProcedure, _
                                                  "belterex.sp_get_GEN", _
                                            New SqlParameter("@CpBovin", bovin.CodePays), _
                                            New SqlParameter("@Bovin", bovin.NumeroNational))

    End Function 'ReadData

    Public Shared Function Load(ByVal bov As BaseBovin) As Genealogie

      If bov Is Nothing Then
        Throw New ArgumentNullException("bov")
      End If

      ' Delegates with bov.Numero. If that identifier is Nothing, the overload below throws
      ' ArgumentNullException for "bovin".
      Return Genealogie.Load(bov.Numero)

    End Function 'Load

    Public Shared Function Load(ByVal bovin As IdentifiantBovin) As Genealogie

      If bovin Is Nothing Then
        Throw New ArgumentNullException("bovin")
      End If

      Dim gRow As DataRow = Genealogie.ReadData(bovin)
      If gRow Is Nothing Then
        Return Nothing
      Else
        ' Row position 1 is passed because the procedure result is treated as a single row.
        Return New Genealogie(gRow, 1)
      End If

    End Function 'Load

#End Region 'Méthodes

#End Region 'Membres partagés


  End Class 'Genealogie

  ''' <summary>
  ''' Représente la collection des généalogies récupérées dans Arsoé
  ''' pour un ensemble d'animaux.
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class GenealogieCollection
    Inherits BaseDataEntityCollection(Of Genealogie)

#Region " Membres d'instances "

#Region " Constructeurs "

    ''' <summary>
    ''' Private, so collections are created only through NewInstance.
    ''' </summary>
    Private Sub New()

      MyBase.New()

    End Sub

#End Region 'Constructeurs

#Region " Sérialisation "

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

      MyBase.New(info, context)

    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
      ByVal context As System.Runtime.Serialization.StreamingContext)

      MyBase.GetObjectData(info, context)

    End Sub

#End Region 'Sérialisation

#End Region 'Membres d'instances

#Region " Membres partagés "

#Region " Méthodes "

    Public Shared Function NewInstance() As GenealogieCollection

      Return New GenealogieCollection()

    End Function 'NewInstance

    ''' <summary>
    ''' Creates an empty collection, then lets InitializeCollection take the items from the query
    ''' result.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of Genealogie)) As GenealogieCollection

      Dim col As GenealogieCollection = GenealogieCollection.NewInstance()
      col.InitializeCollection(queryResult)
      Return col

    End Function 'NewInstance

#End Region 'Méthodes

#End Region 'Membres partagés

  End Class 'GenealogieCollection

  ''' <summary>
  ''' Représente la généalogie récupérée dans Arsoé pour un bovin de race vosgienne.
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class GenealogieVosgienne
    Inherits BaseGenealogie
    Implements ICopyable(Of GenealogieVosgienne)

#Region " Membres d'instances "

#Region " Constructeurs "

    ''' <summary>
    ''' Private, so instances come only from GenealogieVosgienne.Load with row position 1.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

      MyBase.New(dRow, rowPosition)

    End Sub

#End Region 'Constructeurs

#Region " Sérialisation "

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

      MyBase.New(info, context)

    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
    ByVal context As System.Runtime.Serialization.StreamingContext)

      MyBase.GetObjectData(info, context)

    End Sub

    ''' <summary>
    ''' Has no fields of its own, so only the base data is written. Nothing is added after the base
    ''' call.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      MyBase.InternalSerializeOwnedData(writer, context)

    End Sub

#End Region 'Sérialisation

    ''' <summary>
    ''' Typed copy. DirectCast throws if CopyCore returns another type.
    ''' </summary>
    Public Shadows Function Copy() As GenealogieVosgienne Implements ICopyable(Of GenealogieVosgienne).Copy

      Return DirectCast(Me.CopyCore(), GenealogieVosgienne)

    End Function

#End Region 'Membres d'instances

#Region " Surcharges "

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Généalogie d'un bovin (Race vosgienne)"
      End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

      If dRow Is Nothing Then
        Throw New ArgumentNullException("dRow")
      End If

      ' Same mapping as Genealogie but with this procedure's column names. COPAIP and NUNATI are
      ' read without a null check, while a null RAGENE gives an empty breed.
      Me.SetNumAnimal(dRow("COPAIP").ToString(), dRow("NUNATI").ToString())
      If Not dRow.IsNull("RAGENE") Then
        Me.SetRaceSujet(dRow("RAGENE").ToString())
      Else
        Me.SetRaceSujet(String.Empty)
      End If

      ' Parent identifiers require both country code and number, otherwise both parts are empty.
      If Not dRow.IsNull("COPAME") And Not dRow.IsNull("NUMERE") Then
        Me.SetNumMereGen(dRow("COPAME").ToString(), dRow("NUMERE").ToString())
      Else
        Me.SetNumMereGen(String.Empty, String.Empty)
      End If
      If Not dRow.IsNull("COPAPE") And Not dRow.IsNull("NUPERE") Then
        Me.SetNumPereGen(dRow("COPAPE").ToString(), dRow("NUPERE").ToString())
      Else
        Me.SetNumPereGen(String.Empty, String.Empty)
      End If

      If Not dRow.IsNull("CORAI1") Then
        Me.SetRaceInit1(dRow("CORAI1").ToString())
      Else
        Me.SetRaceInit1(String.Empty)
      End If
      If Not dRow.IsNull("CORAI2") Then
        Me.SetRaceInit2(dRow("CORAI2").ToString())
      Else
        Me.SetRaceInit2(String.Empty)
      End If

      ' Names are absent from this row, so they are resolved by loading animals. This block runs
      ' after SetNumMereGen, and each lookup tries Bovin.Load first and falls back to
      ' BovinVosgienne.Load only when that returns Nothing. When neither load finds the animal,
      ' the name setter is simply not called. Each fill can trigger several loads: mother, her
      ' Genealogie, grandsire, sire and the animal itself.
      Dim mere As BaseBovin = Nothing
      If Me.MereGenetique IsNot Nothing Then
        Dim grandPere As BaseBovin = Nothing
        Dim mereTest As Bovin = Bovin.Load(Me.MereGenetique)
        If mereTest IsNot Nothing Then
          mere = mereTest
        Else
          mere = BovinVosgienne.Load(Me.MereGenetique)
        End If
        If mere IsNot Nothing Then Me.SetNomMereGen(mere.Nom)
        ' The grandsire's number comes from the mother's own Genealogie.PereGenetique, so it is
        ' set only when the mother loaded and has a genealogy with a sire.
        If mere IsNot Nothing AndAlso mere.Genealogie IsNot Nothing _
        AndAlso mere.Genealogie.PereGenetique IsNot Nothing Then
          Me.SetNumGrandPereMat(mere.Genealogie.PereGenetique.CodePays, mere.Genealogie.PereGenetique.NumeroNational)
          Dim gpTest As Bovin = Bovin.Load(mere.Genealogie.PereGenetique)
          If gpTest IsNot Nothing Then
            grandPere = gpTest
          Else
            grandPere = BovinVosgienne.Load(mere.Genealogie.PereGenetique)
          End If
          If grandPere IsNot Nothing Then Me.SetNomGrandPereMat(grandPere.Nom)
        End If
      End If

      ' The sire's name is resolved the same way, with the Bovin lookup first and the
      ' BovinVosgienne fallback.
      Dim pere As BaseBovin = Nothing
      If Me.PereGenetique IsNot Nothing Then
        Dim pereTest As Bovin = Bovin.Load(Me.PereGenetique)
        If pereTest IsNot Nothing Then
          pere = pereTest
        Else
          pere = BovinVosgienne.Load(Me.PereGenetique)
        End If
        If pere IsNot Nothing Then Me.SetNomPereGen(pere.Nom)
      End If

      ' The animal's own name is not in the row either, so the animal is loaded by the Numero set
      ' from COPAIP and NUNATI above.
      Dim bov As BaseBovin = Nothing
      If Me.Numero IsNot Nothing Then
        Dim bovTest As Bovin = Bovin.Load(Me.Numero)
        If bovTest IsNot Nothing Then
          bov = bovTest
        Else
          bov = BovinVosgienne.Load(Me.Numero)
        End If
        If bov IsNot Nothing Then Me.SetNom(bov.Nom)
      End If

    End Sub

    ''' <summary>
    ''' Reload reruns this class's ReadData, not the one used by Genealogie.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
      Get
        Return GenealogieVosgienne.ReadData(Me.Numero)
      End Get
    End Property

#End Region 'Surcharges

#Region " Membres partagés "

#Region " Méthodes "

    ''' <summary>
    ''' Same pattern as Genealogie.ReadData: a new worker and one row, but through a different
    ''' procedure and parameter names.
    ''' </summary>
    Private Shared Function ReadData(ByVal bovin As IdentifiantBovin) As DataRow

      If bovin Is Nothing Then
        Throw New ArgumentNullException("bovin")
      End If

      Dim dWrk As SqlServerWorker = BelterexDataWorker.NewInstance()
      Return dWrk.GetDataRow(CommandType.StoredProcedure, _
                                                  "belterex.sp_get_RVG_BOVIGE", _
                                            New SqlParameter("@COPAIP", bovin.CodePays), _
                                            New SqlParameter("@NUNATI", bovin.NumeroNational))

    End Function 'ReadData

    Public Shared Function Load(ByVal bov As BaseBovin) As GenealogieVosgienne

      If bov Is Nothing Then
        Throw New ArgumentNullException("bov")
      End If

      Return GenealogieVosgienne.Load(bov.Numero)

    End Function 'Load

    ''' <summary>
    ''' Returns Nothing when the procedure yields no row. Otherwise it builds the instance, which
    ''' triggers the animal loads inside FillEntityFromDataRow.
    ''' </summary>
    Public Shared Function Load(ByVal bovin As IdentifiantBovin) As GenealogieVosgienne

      If bovin Is Nothing Then
        Throw New ArgumentNullException("bovin")
      End If

      Dim gRow As DataRow = GenealogieVosgienne.ReadData(bovin)
      If gRow Is Nothing Then
        Return Nothing
      Else
        Return New GenealogieVosgienne(gRow, 1)
      End If

    End Function 'Load

#End Region 'Méthodes

#End Region 'Membres partagés

  End Class 'GenealogieVosgienne

  ''' <summary>
  ''' Représente la collection des généalogies récupérées dans Arsoé
  ''' pour un ensemble d'animaux de race Vosgienne.
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class GenealogieVosgienneCollection
    Inherits BaseDataEntityCollection(Of GenealogieVosgienne)

#Region " Membres d'instances "

#Region " Constructeurs "

    ''' <summary>
    ''' Private, so collections are created only through NewInstance.
    ''' </summary>
    Private Sub New()

      MyBase.New()

    End Sub

#End Region 'Constructeurs

#Region " Sérialisation "

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

      MyBase.New(info, context)

    End Sub

    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, _
      ByVal context As System.Runtime.Serialization.StreamingContext)

      MyBase.GetObjectData(info, context)

    End Sub

#End Region 'Sérialisation

#End Region 'Membres d'instances

#Region " Membres partagés "

#Region " Méthodes "

    Public Shared Function NewInstance() As GenealogieVosgienneCollection

      Return New GenealogieVosgienneCollection()

    End Function 'NewInstance

    ''' <summary>
    ''' Creates an empty collection and fills it from the query result through InitializeCollection.
    ''' </summary>
    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of GenealogieVosgienne)) As GenealogieVosgienneCollection

      Dim col As GenealogieVosgienneCollection = GenealogieVosgienneCollection.NewInstance()
      col.InitializeCollection(queryResult)
      Return col

    End Function 'NewInstance

#End Region 'Méthodes

#End Region 'Membres partagés

  End Class 'GenealogieVosgienneCollection

End Namespace
