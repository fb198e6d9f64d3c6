' Models a cattle breed from the reference data: its code, its label, its gestation length in
' days, and two production classifications. A breed is filled from a data row, restored by the
' fast serializer in the same field order it is written, or built directly from a code and a label
' for the pseudo-breed returned by ToutesRaces. Lookups by code go through a shared
' RaceDictionary. The private Dictionary property loads it from RaceCollection.Load on first use
' and then reuses it; nothing in this class clears it. ReloadDataRow re-reads a single breed by
' its code through ReadData.
#Region " Imports "

Imports Lordaren.Belterex.Data
Imports Microsoft.Data.SqlClient
Imports GallaTor.FastSerializer
Imports System.Runtime.Serialization
Imports GallaTor.Objets.Core

#End Region

Namespace Belterex
''' <summary>
''' Représente une race d'animal.
''' </summary>
<Serializable()> _
Public NotInheritable Class Race
    Inherits DataEntity
    Implements ICopyable(Of Race)

#Region "Déclaration des variables privées"

    ''' <summary>
    ''' Code que l'on spécifie lorsque l'on ajoute les options "toutes les races" dans les listes déroulantes.
    ''' </summary>
    Private Const _CODE_TOUTES_RACES As String = "XX"

    ''' <summary>
    ''' Code de la race.
    ''' </summary>
    Private _CodeRace As String

    ''' <summary>
    ''' Libelle de la race.
    ''' </summary>
    Private _LibRace As String

    ''' <summary>
    ''' Durée de gestation exprimée en jours.
    ''' </summary>
    Private _DureeGestation As Int16

    ''' <summary>
    ''' Type de production propre au SIG.
    ''' </summary>
    Private _TypeProdSIG As TypeProduction

    ''' <summary>
    ''' Type de production propre à la DDEA67.
    ''' </summary>
    Private _TypeProd67 As TypeProduction

    ''' <summary>
    ''' Tableau des races de bovins.
    ''' </summary>
    Private Shared _DicRace As RaceDictionary

#End Region

#Region "Constructeurs"

    ''' <summary>
    ''' Passes the row and its position to the DataEntity base; breed fields are set in
    ''' FillEntityFromDataRow.
    ''' </summary>
    Private Sub New(ByVal dRow As DataRow, _
                    ByVal rowPosition As Integer)

        MyBase.New(dRow, _
                    rowPosition)

    End Sub

    ''' <summary>
    ''' Sets only the code and the label: gestation stays 0 and both production types keep their
    ''' default enum value. ToutesRaces builds its instance through this constructor.
    ''' </summary>
    Public Sub New(ByVal codeRace As String, _
                    ByVal libelle As String)

        Me._CodeRace = codeRace
        Me._LibRace = libelle

    End Sub

    ''' <summary>
    ''' Deserialization constructor; fields are restored through the base class and
    ''' InternalDeserializeOwnedData.
    ''' </summary>
    Private Sub New(ByVal info As SerializationInfo, _
                    ByVal context As StreamingContext)

        MyBase.New(info, _
                    context)

    End Sub

#End Region

#Region "Fonctions de sérialisation"

    ''' <summary>
    ''' Only forwards to DataEntity; the breed's own fields travel through
    ''' InternalSerializeOwnedData.
    ''' </summary>
    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
                                       ByVal context As StreamingContext)

        MyBase.GetObjectData(info, _
                             context)

    End Sub

    ''' <summary>
    ''' Sérialise les données spécifiques à cette classe.
    ''' </summary>
    ''' <param name="writer">Objet SerializationWriter utilisé pour la sérialisation.</param>
    ''' <param name="context">Objet, éventuellement Nothing, pouvant servir à stocker des informations relatives au contexte.</param>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, _
                                                       ByVal context As Object)

        If (writer Is Nothing) Then
            Throw New ArgumentNullException("writer")
        End If

        MyBase.InternalSerializeOwnedData(writer, _
                                           context)

        ' The field order here must match InternalDeserializeOwnedData exactly. Both enums are
        ' written as Integer and read back as Int32, so reordering or retyping either side makes
        ' previously serialized data unreadable.
        With writer

            .WriteOptimized(Me._CodeRace)
            .WriteOptimized(Me._LibRace)
            .WriteOptimized(Me._DureeGestation)
            .WriteOptimized(CType(Me._TypeProdSIG, Integer))
            .WriteOptimized(CType(Me._TypeProd67, Integer))

        End With

    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, _
                                                         ByVal context As Object)

        If (reader Is Nothing) Then
            Throw New ArgumentNullException("reader")
        End If

        MyBase.InternalDeserializeOwnedData(reader, _
                                             context)

        ' Reads the fields back in their written order: code, label, gestation, then the SIG and
        ' 67 production types.
        With reader

            Me._CodeRace = .ReadOptimizedString
            Me._LibRace = .ReadOptimizedString
            Me._DureeGestation = .ReadOptimizedInt16
            Me._TypeProdSIG = CType(.ReadOptimizedInt32, TypeProduction)
            Me._TypeProd67 = CType(.ReadOptimizedInt32, TypeProduction)

        End With

    End Sub

#End Region

#Region "ICopyable"

    Public Shadows Function Copy() As Race Implements ICopyable(Of Race).Copy

        ' The cast to Race holds because Race is sealed and CopyCore is called on a Race.
        Return DirectCast(Me.CopyCore, Race)

    End Function

#End Region

#Region "Propriétés"

    '''<summary>Propriété get-only surchargée.</summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String

        Get
            ' For example, code "12" with label "Abc" gives "12 (Abc)".
            Return (Me._CodeRace & " (" & Me._LibRace & ")")
        End Get

    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier As String

        Get
            Return ("Race bovine")
        End Get

    End Property
#End Region

#Region "Méthodes"

    ''' <summary>
    ''' Maps the reference columns onto the fields. CORABO and LIBELO become the code and the label,
    ''' and DUGEST becomes the gestation length. TYRACE and TypeProduction give the two production
    ''' classifications.
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, _
                                                  ByVal rowPosition As Integer)

        If (dRow Is Nothing) Then
            Throw New ArgumentNullException("dRow")
        End If

        Me._CodeRace = dRow.Item("CORABO").ToString
        Me._LibRace = dRow.Item("LIBELO").ToString
        ' A NULL DUGEST becomes 0 days instead of failing the conversion.
        Me._DureeGestation = If((Not dRow.IsNull("DUGEST")), CType(dRow.Item("DUGEST"), Int16), 0S)

        ' Mapping for TYRACE: NULL gives NonDefini, "V" gives Viande and "M" gives Mixte. Any
        ' other non-null value, such as "L" or an empty string, falls through to Laitier.
        If Not (dRow.IsNull("TYRACE")) Then
            Select Case dRow.Item("TYRACE").ToString
                Case "V"
                    Me._TypeProdSIG = TypeProduction.Viande
                Case "M"
                    Me._TypeProdSIG = TypeProduction.Mixte
                Case Else
                    Me._TypeProdSIG = TypeProduction.Laitier
            End Select
        Else
            Me._TypeProdSIG = TypeProduction.NonDefini
        End If

        ' The TypeProduction column is read as an integer and cast straight to the enum, with no
        ' NULL test, unlike the columns above.
        Me._TypeProd67 = CType(CInt(dRow.Item("TypeProduction")), TypeProduction)

    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow As DataRow

        Get
            ' Re-reads the single row for this breed's code; only the code is needed to locate it.
            Return Race.ReadData(Me._CodeRace)
        End Get

    End Property

#End Region

#Region "Propriétés"

    ''' <summary>
    ''' Code de la race.
    ''' </summary>
    Public ReadOnly Property CodeRace As String

        Get
            Return (Me._CodeRace)
        End Get

    End Property

    ''' <summary>
    ''' Libelle de la race.
    ''' </summary>
    Public ReadOnly Property Libelle As String

        Get
            Return (Me._LibRace)
        End Get

    End Property

    ''' <summary>
    ''' Renvoie la Libelle de la race, suivi de son code.
    ''' </summary>
    Public ReadOnly Property LibelleDetaille As String

        Get
            ' For example, code "12" with label "Abc" gives "12 - Abc", the reverse layout of
            ' IdentiteEntiteMetier.
            Return (Me._CodeRace & " - " & Me._LibRace)
        End Get

    End Property

    Public ReadOnly Property TypeProductionSig As TypeProduction

        Get
            Return (Me._TypeProdSIG)
        End Get

    End Property

    Public ReadOnly Property TypeProductionEde67 As TypeProduction

        Get
            Return (Me._TypeProd67)
        End Get

    End Property

    Public ReadOnly Property DureeGestation As Int16

        Get
            Return (Me._DureeGestation)
        End Get

    End Property

    Public ReadOnly Property EstRacePure As Boolean

        Get
            ' Codes "00" and "39" count as crossbred. Every other code, including "XX" and codes
            ' absent from the dictionary, counts as pure.
            Select Case Me._CodeRace
                Case "00", "39"
                    'Métis
                    Return (False)
                Case Else
                    Return (True)
            End Select

        End Get
    End Property

    Public ReadOnly Property EstToutesRaces As Boolean

        Get
            ' Tests the same literal as _CODE_TOUTES_RACES, so the instance returned by
            ' ToutesRaces reports True.
            Return (Me._CodeRace = ("XX"))
        End Get
    End Property

#End Region

#Region "Méthodes"

    Private Shared ReadOnly Property Dictionary As RaceDictionary

        Get
            ' The first access loads every breed into the shared dictionary; later accesses reuse
            ' that same dictionary.
            If (Race._DicRace Is Nothing) Then Race._DicRace = RaceDictionary.Load
            Return (Race._DicRace)
        End Get

    End Property

    ''' <summary>
    ''' Retourne une race à partir de son code.
    ''' </summary>
    ''' <param name="code">Code identifiant une race.</param>
    Public Shared Function GetRace(ByVal code As String) As Race

        ' Null or empty codes return Nothing at once and do not trigger the first dictionary load.
        If String.IsNullOrEmpty(code) Then
            Return Nothing
        Else
            ' Unknown codes also give Nothing. A known code returns the instance held in the
            ' shared dictionary, so every caller asking for that code gets the same object.
            Return (If(Dictionary.ContainsKey(code), Dictionary.Item(code), Nothing))
        End If

    End Function

    ''' <summary>
    ''' Indique si une race existe répertoriée par son code.
    ''' </summary>
    ''' <param name="code">Code identifiant une race.</param>
    Public Shared Function RaceExists(ByVal code As String) As Boolean

        ' Same short-circuit as GetRace: null or empty is False without loading the dictionary.
        If String.IsNullOrEmpty(code) Then
            Return False
        Else
            Return (Dictionary.ContainsKey(code))
        End If

    End Function

    Private Shared Function ReadData(ByVal code As String) As DataRow

        ' Fetches one row for the given code through ref.sp_get_V_RACE; within this class only
        ' ReloadDataRow calls it.
        Return (BelterexDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                       "ref.sp_get_V_RACE", _
                                                       New SqlParameter("@CORABO", code)))

    End Function

#End Region

#Region "Shared properties"

    ''' <summary>
    ''' Instance représentative de "toutes les races".
    ''' </summary>
    Public Shared ReadOnly Property ToutesRaces As Race

        Get
            ' Returns a new instance on every read, so compare with EstToutesRaces rather than by
            ' reference.
            Return (New Race(_CODE_TOUTES_RACES, "[Toutes races]"))
        End Get

    End Property

#End Region

    ''' <summary>
    ''' Représente un dictionnaire de races développables.
    ''' </summary>
    <Serializable()> _
    Private NotInheritable Class RaceDictionary
        Inherits Dictionary(Of String, Race)

        Private Sub New()

            MyBase.New()

        End Sub

        ''' <summary>
        ''' Keys each breed by its CodeRace. Dictionary.Add throws ArgumentException if two breeds
        ''' share a code, and a Nothing queryResult fails in the For Each.
        ''' </summary>
        Public Sub New(ByVal queryResult As IEnumerable(Of Race))

            MyBase.New()

            For Each race As Race In queryResult
                Me.Add(race.CodeRace, race)
            Next

        End Sub

        ''' <summary>
        ''' Deserialization constructor required by the serializable Dictionary base.
        ''' </summary>
        Private Sub New(ByVal info As SerializationInfo, _
                        ByVal context As StreamingContext)

            MyBase.New(info, _
                       context)

        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, _
                                           ByVal context As StreamingContext)

            MyBase.GetObjectData(info, _
                                 context)

        End Sub

        ''' <summary>
        ''' The only path that fills the shared lookup: it wraps the result of
        ''' RaceCollection.Load(True) into a new dictionary.
        ''' </summary>
        Public Shared Function Load() As RaceDictionary

            Return (New RaceDictionary(RaceCollection.Load(True)))

        End Function

    End Class

End Class
End Namespace
