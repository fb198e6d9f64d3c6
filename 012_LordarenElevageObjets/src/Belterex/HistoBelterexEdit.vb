' Represents one printed edition record for a herd. Instances are built only from rows of
' belterex.sp_getcol_EDI. Required columns are read directly, the document type label is looked up
' by code, and nullable counts and dates default to 0 and Date.MinValue. A single edition cannot
' be reloaded; the collection's four Load overloads all go through InternalLoad, which wraps the
' query in data-processing event wiring. GetLastEditionLivreBovin then picks the latest matching
' edition covering exactly one given year.
Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Intrants
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports System.Data
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.References

Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports GallaTor.Objets.Intrants.Bovins

Namespace Belterex

  ''' <summary>
  ''' Représente une edition Belterex imprimé
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class HistoBelterexEdit
    Inherits DataEntity
    Implements ICopyable(Of HistoBelterexEdit)

#Region " Champs privés "

    ''' <summary>
    ''' Identifier of the herd the edition belongs to. It is always built with country "FR" when
    ''' filled from a row.
    ''' </summary>
    Private _NumeroCheptel As IdentifiantCheptel
    Private _DtHeEdition As DateTime
    Private _NbPages As Short
    Private _TypeDocument, _LibTypeDocument As String
    Private _PremierFolio, _NbBovinsValide, _NbBovinsAValider As Short
    Private _DtDebPeriode, _DtFinPeriode As DateTime

#End Region 'Champs privés

#Region " Membres d'instances "

#Region " Constructeurs "

    ''' <summary>
    ''' Private, so instances are created only when the collection fills itself from a DataTable.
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

    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)

      If writer Is Nothing Then
        Throw New ArgumentNullException("writer")
      End If

      ' Base data first, then the ten fields. Reading must use the same order and matching types:
      ' an object for the herd, DateTime for dates, Int16 for the Short counts, and strings.
      MyBase.InternalSerializeOwnedData(writer, context)

      'Ajoute les données dont dépendent cet objet (c.-à-d. les données privées)

      writer.WriteObject(Me._NumeroCheptel)
      writer.WriteOptimized(Me._DtHeEdition)
      writer.WriteOptimized(Me._NbPages)
      writer.WriteOptimized(Me._TypeDocument)
      writer.WriteOptimized(Me._LibTypeDocument)
      writer.WriteOptimized(Me._PremierFolio)
      writer.WriteOptimized(Me._NbBovinsValide)
      writer.WriteOptimized(Me._NbBovinsAValider)
      writer.WriteOptimized(Me._DtDebPeriode)
      writer.WriteOptimized(Me._DtFinPeriode)

    End Sub

    Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)

      If reader Is Nothing Then
        Throw New ArgumentNullException("reader")
      End If

      MyBase.InternalDeserializeOwnedData(reader, context)

      'Lit les données dont dépendent cet objet (c.-à-d. les données privées)

      With reader
        ' Mirrors the writer's order. DirectCast throws if the stored object is not an
        ' IdentifiantCheptel.
        Me._NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
        Me._DtHeEdition = .ReadOptimizedDateTime()
        Me._NbPages = .ReadOptimizedInt16()
        Me._TypeDocument = .ReadOptimizedString()
        Me._LibTypeDocument = .ReadOptimizedString()
        Me._PremierFolio = .ReadOptimizedInt16()
        Me._NbBovinsValide = .ReadOptimizedInt16()
        Me._NbBovinsAValider = .ReadOptimizedInt16()
        Me._DtDebPeriode = .ReadOptimizedDateTime()
        Me._DtFinPeriode = .ReadOptimizedDateTime()
      End With 'reader

    End Sub

#End Region 'Sérialisation

    Public Shadows Function Copy() As HistoBelterexEdit Implements ICopyable(Of HistoBelterexEdit).Copy

      Return DirectCast(Me.CopyCore(), HistoBelterexEdit)

    End Function

#End Region 'Membres d'instances

#Region " Surcharges "

    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
      Get
        ' Concatenates herd number, type label and the edition date in the current culture's short
        ' format. For example, herd "88001234", label "L" and an edition on 3 March give
        ' "88001234-L (03/03/…)" under a day-first culture.
        Return Me._NumeroCheptel.Numero & "-" & Me._LibTypeDocument & " (" & Me._DtHeEdition.ToShortDateString() & ")"
      End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        Return "Editions BELTEREX d'un cheptel"
      End Get
    End Property

    Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

      If dRow Is Nothing Then
        Throw New ArgumentNullException("dRow")
      End If

      'champs Non NULL
      Me._NumeroCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString())
      ' These columns are read without null checks, so a DBNull in TDaEdit or NbPages makes CDate
      ' or CShort throw. The herd identifier is created just above with a fixed "FR" country.
      Me._DtHeEdition = CDate(dRow("TDaEdit"))
      Me._NbPages = CShort(dRow("NbPages"))
      Me._TypeDocument = dRow("TypDoc").ToString()
      Dim tpComp As DictionarySpecialized.TypeDocumentDictionary = DictionarySpecialized.TypeDocumentDictionary.NewInstance()
      ' NewInstance is called for every row filled. The label is the LibRef of the dictionary
      ' entry keyed by the TypDoc code.
      Me._LibTypeDocument = tpComp.Item(Me._TypeDocument).LibRef
      'champs NULL
      Me._PremierFolio = If(Not dRow.IsNull("PremFolio"), CShort(dRow("PremFolio")), CShort(0))
      ' Null counts become 0 and null period bounds become Date.MinValue. A null bound therefore
      ' reads the same as a stored MinValue.
      Me._NbBovinsValide = If(Not dRow.IsNull("NbBovValid"), CShort(dRow("NbBovValid")), CShort(0))
      Me._NbBovinsAValider = If(Not dRow.IsNull("NbBovAValid"), CShort(dRow("NbBovAValid")), CShort(0))
      Me._DtDebPeriode = If(Not dRow.IsNull("TDaDebPer"), CDate(dRow("TDaDebPer")), Date.MinValue)
      Me._DtFinPeriode = If(Not dRow.IsNull("TDaFinPer"), CDate(dRow("TDaFinPer")), Date.MinValue)

    End Sub

    Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
      Get
        ' An individual edition cannot be re-read. The getter calls ThrowNoReloadSupportException
        ' before the Return Nothing is reached.
        Me.ThrowNoReloadSupportException()
        Return Nothing
      End Get
    End Property

#End Region 'Surcharges

#Region " Propriétés "

    Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
      Get
        Return Me._NumeroCheptel
      End Get
    End Property

    Public ReadOnly Property DateHeureEdition() As DateTime
      Get
        Return Me._DtHeEdition
      End Get
    End Property

    Public ReadOnly Property NombrePages() As Short
      Get
        Return Me._NbPages
      End Get
    End Property

    Public ReadOnly Property TypeDocument() As String
      Get
        Return Me._TypeDocument
      End Get
    End Property

    Public ReadOnly Property LibelleTypeDocument() As String
      Get
        Return Me._LibTypeDocument
      End Get
    End Property

    Public ReadOnly Property PremierFolio() As Short
      Get
        Return Me._PremierFolio
      End Get
    End Property

    Public ReadOnly Property NombreBovinsValide() As Short
      Get
        Return Me._NbBovinsValide
      End Get
    End Property

    Public ReadOnly Property NombreBovinsAValider() As Short
      Get
        Return Me._NbBovinsAValider
      End Get
    End Property

    Public ReadOnly Property DateDebutPeriode() As DateTime
      Get
        Return Me._DtDebPeriode
      End Get
    End Property

    Public ReadOnly Property DateFinPeriode() As DateTime
      Get
        Return Me._DtFinPeriode
      End Get
    End Property

    ''' <summary>
    ''' Loads the herd on each access, with no caching in this class.
    ''' </summary>
    Public ReadOnly Property CheptelEdition() As Cheptel
      Get
        Return Cheptel.Load(_NumeroCheptel)
      End Get
    End Property


#End Region 'Propriétés

  End Class 'HistoBelterexEdit

  ''' <summary>
  ''' Représente l'historique des éditions Arsoé imprimées d'une exploitation
  ''' </summary>
  <Serializable()> _
  Public NotInheritable Class HistoBelterexEditCollection
    Inherits BaseDataEntityCollection(Of HistoBelterexEdit)

#Region " Membres d'instances "

#Region " Constructeurs "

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

    ''' <summary>
    ''' Keeps only editions whose period starts and ends exactly on the year's first and last day.
    ''' DateTime equality includes the time part. The results are sorted newest first and the first
    ''' is taken, or Nothing when none match. Example: "B" editions at 10:00 and 15:00 return the
    ''' 15:00 one. When onlyEditMasse is False, an "O" edition at 16:00 would win instead.
    ''' </summary>
    Public Function GetLastEditionLivreBovin(ByVal annee As Annee, ByVal onlyEditMasse As Boolean) As HistoBelterexEdit

      If annee Is Nothing Then
        Throw New ArgumentNullException("annee")
      End If

      Dim retour As HistoBelterexEdit
      If onlyEditMasse Then
        retour = (From ed In Me.Items _
        Where ed.TypeDocument = "B" _
        And ed.DateDebutPeriode = annee.PremierJour _
        And ed.DateFinPeriode = annee.DernierJour _
        Order By ed.DateHeureEdition Descending).FirstOrDefault()

      Else
        retour = (From ed In Me.Items _
        Where (ed.TypeDocument = "B" Or ed.TypeDocument = "O") _
        And ed.DateDebutPeriode = annee.PremierJour _
        And ed.DateFinPeriode = annee.DernierJour _
        Order By ed.DateHeureEdition Descending).FirstOrDefault()

      End If
      Return retour

    End Function 'GetLastEditionLivreBovin

#End Region 'Membres d'instances

#Region " Membres partagés "

#Region " Méthodes "

    Public Shared Function NewInstance() As HistoBelterexEditCollection

      Return New HistoBelterexEditCollection()

    End Function 'NewInstance

    Public Shared Function NewInstance(ByVal queryResult As IEnumerable(Of HistoBelterexEdit)) As HistoBelterexEditCollection

      Dim col As HistoBelterexEditCollection = HistoBelterexEditCollection.NewInstance()
      col.InitializeCollection(queryResult)
      Return col

    End Function 'NewInstance

    ''' <summary>
    ''' All four Load overloads validate their argument and then call InternalLoad. The overloads
    ''' that take a Cheptel pass its NumeroCheptel, and the ones without a handler pass Nothing.
    ''' </summary>
    Public Shared Function Load(ByVal chept As Cheptel) As HistoBelterexEditCollection

      If chept Is Nothing Then
        Throw New ArgumentNullException("chept")
      End If

      Return HistoBelterexEditCollection.InternalLoad(chept.NumeroCheptel, Nothing)

    End Function 'Load

    Public Shared Function Load(ByVal chept As Cheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As HistoBelterexEditCollection

      If chept Is Nothing Then
        Throw New ArgumentNullException("chept")
      End If

      Return HistoBelterexEditCollection.InternalLoad(chept.NumeroCheptel, handler)

    End Function 'Load

    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As HistoBelterexEditCollection

      If numeroCheptel Is Nothing Then
        Throw New ArgumentNullException("numeroCheptel")
      End If

      Return HistoBelterexEditCollection.InternalLoad(numeroCheptel, Nothing)

    End Function 'Load

    Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As HistoBelterexEditCollection

      If numeroCheptel Is Nothing Then
        Throw New ArgumentNullException("numeroCheptel")
      End If

      Return HistoBelterexEditCollection.InternalLoad(numeroCheptel, handler)

    End Function 'Load

    ''' <summary>
    ''' Connects the collection to the worker's processing events before the query and disconnects
    ''' them after. The procedure is keyed on the herd number alone, without the country code. A
    ''' Nothing table makes the method return Nothing rather than an empty collection.
    ''' </summary>
    Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, ByVal handler As EventHandler(Of DataProcessingEventArgs)) As HistoBelterexEditCollection

      Dim dWrk As BelterexDataWorker = BelterexDataWorker.NewInstance()
      Dim col As HistoBelterexEditCollection = HistoBelterexEditCollection.NewInstance()
      BaseDataEntityCollection(Of HistoBelterexEdit).ConnectDataProcessingEvents(col, dWrk, handler)
      Dim dTable As DataTable = dWrk.GetDataTable(handler, CommandType.StoredProcedure, _
                                                  "belterex.sp_getcol_EDI", _
                                                  New SqlParameter("@Cheptel", numeroCheptel.Numero))
      If dTable Is Nothing Then
        col = Nothing
      Else
        ' Each row of the table becomes one HistoBelterexEdit through FillEntityFromDataRow.
        col.Fill(True, dTable)
      End If
      BaseDataEntityCollection(Of HistoBelterexEdit).DisconnectDataProcessingEvents(col, dWrk, handler)
      Return col

    End Function 'InternalLoad

#End Region 'Méthodes

#End Region 'Membres partagés

  End Class 'HistoBelterexEditCollection

End Namespace
