' Holds one read-only business record built from a single database row, plus a typed collection of
' such records loaded by order number. The shared loaders call a stored procedure through
' InterServicesDataWorker and pass the resulting DataRow to a private constructor.
' FillEntityFromDataRow, overridden here, copies each column into a private field, and the
' properties then return those fields. The same fields are also carried by the FastSerializer
' overrides, which must write and read them in an identical sequence. The collection connects an
' optional progress handler to the worker, runs the query, fills itself from the returned table
' and disconnects the handler afterwards.
Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer

Imports Lordaren.InterServices
Imports Lordaren.InterServices.Data
Imports Lordaren.InterServices.Objets

Namespace Lordaren.Bellemex.Objets
<Serializable()> _
Public NotInheritable Class BafBellemex
    Inherits GallaTor.Objets.Core.DataEntity
    Implements IBellemexUpdateInfo

    ''' <summary>
    ''' The constructor is private, so instances come only from LoadId, LoadTechIdQualiac or the
    ''' collection's Fill. Both shared loaders pass rowPosition as 1.
    ''' </summary>
    Private Sub New(dRow As DataRow, rowPosition As Integer)
        MyBase.New(dRow, rowPosition)
    End Sub
    ''' <summary>
    ''' This is the ISerializable deserialization constructor and it only forwards to the base
    ''' class.
    ''' </summary>
    Private Sub New(info As SerializationInfo, context As StreamingContext)
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' It adds nothing of its own to the SerializationInfo. This class's private fields are written
    ''' only by InternalSerializeOwnedData below.
    ''' </summary>
    <Security.SecurityCritical()> _
    Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
    ''' <summary>
    ''' Base data is written first, then the 25 fields in a fixed order. The reader recovers values
    ''' purely by position and type, so this sequence must match InternalDeserializeOwnedData
    ''' exactly. A new field has to be appended at the same place in both methods, or every later
    ''' value is misread.
    ''' </summary>
    Protected Overrides Sub InternalSerializeOwnedData(writer as SerializationWriter, context as Object)
        If writer Is Nothing Then Throw New ArgumentNullException("writer")
        MyBase.InternalSerializeOwnedData(writer, context)

        writer.WriteOptimized(Me._BfCreId)
        writer.WriteOptimized(Me._BfModId)
        writer.WriteOptimized(Me._BfCrDt)
        writer.WriteOptimized(Me._BfUpd)
        writer.WriteOptimized(Me._BfCodeId)
        writer.WriteOptimized(Me._BfNumCde)
        writer.WriteOptimized(Me._BfDateCrBl)
        writer.WriteOptimized(Me._BfStatutId)
        writer.WriteOptimized(Me._StatutLibelle)
        writer.WriteOptimized(Me._BfMontantHT)
        writer.WriteOptimized(Me._BfMontantTTC)
        writer.WriteOptimized(Me._BfDateSaisie)
        writer.WriteOptimized(Me._BfDateMaj)
        writer.WriteOptimized(Me._BfMontantRecette)
        writer.WriteOptimized(Me._BfMontantEncaissement)
        writer.WriteOptimized(Me._BfEnCours)
        ' _BfNumBaf is the only Integer in the sequence, and it is paired with ReadOptimizedInt32
        ' on the reading side.
        writer.WriteOptimized(Me._BfNumBaf)
        writer.WriteOptimized(Me._BfEdeP)
        writer.WriteOptimized(Me._BfNumRef)
        writer.WriteOptimized(Me._BfModePmt)
        writer.WriteOptimized(Me._ModePmtLibelle)
        writer.WriteOptimized(Me._BfCodeTpEnt)
        writer.WriteOptimized(Me._BfCodeTpPer)
        writer.WriteOptimized(Me._BfTechIdQualiac)
        writer.WriteOptimized(Me._BfMontantAvoir)
    End Sub
    ''' <summary>
    ''' This reads the base data first and then every field in the same order and with the same
    ''' types that InternalSerializeOwnedData wrote them. String, Date, Decimal and Int32 readers
    ''' must line up one-to-one with the written values.
    ''' </summary>
    Protected Overrides Sub InternalDeserializeOwnedData(reader as SerializationReader, context as Object)
        If reader Is Nothing Then Throw New ArgumentNullException("reader")
        MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                Me._BfCreId = .ReadOptimizedString
                Me._BfModId = .ReadOptimizedString
                Me._BfCrDt = .ReadOptimizedDateTime
                Me._BfUpd = .ReadOptimizedDateTime
                Me._BfCodeId = .ReadOptimizedString
                Me._BfNumCde = .ReadOptimizedString
                Me._BfDateCrBl = .ReadOptimizedDateTime
                Me._BfStatutId = .ReadOptimizedString
                Me._StatutLibelle = .ReadOptimizedString
                Me._BfMontantHT = .ReadOptimizedDecimal
                Me._BfMontantTTC = .ReadOptimizedDecimal
                Me._BfDateSaisie = .ReadOptimizedDateTime
                Me._BfDateMaj = .ReadOptimizedDateTime
                Me._BfMontantRecette = .ReadOptimizedDecimal
                Me._BfMontantEncaissement = .ReadOptimizedDecimal
                Me._BfEnCours = .ReadOptimizedDecimal
                Me._BfNumBaf = .ReadOptimizedInt32
                Me._BfEdeP = .ReadOptimizedString
                Me._BfNumRef = .ReadOptimizedString
                Me._BfModePmt = .ReadOptimizedString
                Me._ModePmtLibelle = .ReadOptimizedString
                Me._BfCodeTpEnt = .ReadOptimizedString
                Me._BfCodeTpPer = .ReadOptimizedString
                Me._BfTechIdQualiac = .ReadOptimizedString
                Me._BfMontantAvoir = .ReadOptimizedDecimal
            End With
    End Sub

    ''' <summary>
    ''' This is a fixed label identifying the kind of business entity, independent of the row's
    ''' contents.
    ''' </summary>
    Public Overrides ReadOnly Property TypeEntiteMetier As String
        Get
        	Return "BAF BELLEMEX"
        End Get
    End Property
    ''' <summary>
    ''' The business identity is the primary key text, the same value that Id returns.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier As String
        Get
        	Return Me.Id
        End Get
    End Property

    ''' <summary>
    ''' These fields have no setters; they are assigned only by FillEntityFromDataRow or by
    ''' deserialization, so a loaded instance does not change afterwards.
    ''' </summary>
    Private _BfCreId As String
    Private _BfModId As String
    Private _BfCrDt As Date
    Private _BfUpd As Date
    Private _BfCodeId As String
    Private _BfNumCde As String
    Private _BfDateCrBl As Date
    Private _BfStatutId As String
    Private _StatutLibelle As String
    Private _BfMontantHT As Decimal
    Private _BfMontantTTC As Decimal
    Private _BfDateSaisie As Date
    Private _BfDateMaj As Date
    Private _BfMontantRecette As Decimal
    Private _BfMontantEncaissement As Decimal
    Private _BfEnCours As Decimal
    Private _BfNumBaf As Integer
    Private _BfEdeP As String
    Private _BfNumRef As String
    Private _BfModePmt As String
    Private _ModePmtLibelle As String
    Private _BfCodeTpEnt As String
    Private _BfCodeTpPer As String
    Private _BfTechIdQualiac As String
    Private _BfMontantAvoir As Decimal
    ''' <summary>
    ''' Columns fall into two groups. Columns read without an IsNull check are required: CDate, CDec
    ''' or CInt on a DBNull value throws InvalidCastException. String columns read without the check
    ''' just become String.Empty, because DBNull.ToString returns an empty string. Columns guarded
    ''' with IsNull fall back to String.Empty, Date.MinValue or zero. Strings are trimmed, so padded
    ''' values like "ABC  " become "ABC".
    ''' </summary>
    Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
        If dRow Is Nothing Then Throw New NullReferenceException("dRow")
        ' The trimmed BfId becomes the primary key value, and Id, ReloadDataRow and
        ' LienHttpBellemex all depend on it.
        Me.SetObjectDatabasePrimaryKeyValue(dRow("BfId").ToString.Trim())
        Me._BfCreId = dRow("BfCreId").ToString.Trim
        Me._BfModId = dRow("BfModId").ToString.Trim
        Me._BfCrDt = CDate(dRow("BfCrDt"))
        Me._BfUpd = CDate(dRow("BfUpd"))
        Me._BfCodeId = dRow("BfCodeId").ToString.Trim
        Me._BfNumCde = dRow("BfNumCde").ToString.Trim
        Me._BfDateCrBl = CDate(dRow("BfDateCrBl"))
        Me._BfStatutId = dRow("BfStatutId").ToString.Trim
        ' The label comes from a joined column that may be null. For example, a row with
        ' BfStatutId "2" and a null StatutLibelle gives Statut "2" and LibelleStatut "".
        Me._StatutLibelle = If(Not dRow.IsNull("StatutLibelle"), dRow("StatutLibelle").ToString.Trim, String.Empty)
        Me._BfMontantHT = CDec(dRow("BfMontantHT"))
        Me._BfMontantTTC = CDec(dRow("BfMontantTTC"))
        ' A missing entry or update date is stored as Date.MinValue, which in VB is the same as
        ' Nothing for a Date. Callers test for that value to detect an absent date.
        Me._BfDateSaisie = If(Not dRow.IsNull("BfDateSaisie"), CDate(dRow("BfDateSaisie")), Date.MinValue)
        Me._BfDateMaj = If(Not dRow.IsNull("BfDateMaj"), CDate(dRow("BfDateMaj")), Date.MinValue)
        ' Null amounts become zero, so a missing amount cannot be told apart from a genuine zero
        ' after loading.
        Me._BfMontantRecette = If(Not dRow.IsNull("BfMontantRecette"), CDec(dRow("BfMontantRecette")), Decimal.Zero)
        Me._BfMontantEncaissement = If(Not dRow.IsNull("BfMontantEncaissement"), CDec(dRow("BfMontantEncaissement")), Decimal.Zero)
        ' Unlike the neighbouring amounts, BfEnCours and BfNumBaf have no null guard, so a null in
        ' either column stops the whole load with an exception.
        Me._BfEnCours = CDec(dRow("BfEnCours"))
        Me._BfNumBaf = CInt(dRow("BfNumBaf"))
        Me._BfEdeP = If(Not dRow.IsNull("BfEdeP"), dRow("BfEdeP").ToString.Trim, String.Empty)
        Me._BfNumRef = dRow("BfNumRef").ToString.Trim
        Me._BfModePmt = If(Not dRow.IsNull("BfModePmt"), dRow("BfModePmt").ToString.Trim, String.Empty)
        Me._ModePmtLibelle = If(Not dRow.IsNull("ModePmtLibelle"), dRow("ModePmtLibelle").ToString.Trim, String.Empty)
        Me._BfCodeTpEnt = If(Not dRow.IsNull("BfCodeTpEnt"), dRow("BfCodeTpEnt").ToString.Trim, String.Empty)
        Me._BfCodeTpPer = If(Not dRow.IsNull("BfCodeTpPer"), dRow("BfCodeTpPer").ToString.Trim, String.Empty)
        Me._BfTechIdQualiac = If(Not dRow.IsNull("BfTechIdQualiac"), dRow("BfTechIdQualiac").ToString.Trim, String.Empty)
        Me._BfMontantAvoir = If(Not dRow.IsNull("BfMontantAvoir"), CDec(dRow("BfMontantAvoir")), Decimal.Zero)
    End Sub

    ''' <summary>
    ''' Rereading uses the same stored procedure as LoadId, keyed on the current Id.
    ''' </summary>
    Protected Overrides ReadOnly Property ReloadDataRow As DataRow
        Get
            Return BafBellemex.ReadData(Me.Id)
        End Get
    End Property
    Public ReadOnly Property DateCreation As Date Implements IBellemexUpdateInfo.DateCreation
        Get
            Return Me._BfCrDt
        End Get
    End Property
    Public ReadOnly Property CodeUserCreation As String Implements IBellemexUpdateInfo.CodeUserCreation
        Get
            Return Me._BfCreId
        End Get
    End Property
    ''' <summary>
    ''' Each access performs a fresh Acteur.GetActeur lookup on the stored creator code; nothing is
    ''' cached in this class.
    ''' </summary>
    Public ReadOnly Property ActeurCreation As Acteur Implements IBellemexUpdateInfo.ActeurCreation
        Get
            Return Acteur.GetActeur(Me._BfCreId)
        End Get
    End Property
    ''' <summary>
    ''' This returns the creator's NomPrenom, or String.Empty when GetActeur finds no actor for the
    ''' code.
    ''' </summary>
    Public ReadOnly Property UserCreation As String Implements IBellemexUpdateInfo.UserCreation
        Get
            Dim acteur As Acteur = Acteur.GetActeur(Me._BfCreId)
            If acteur IsNot Nothing Then
            	Return acteur.NomPrenom
            Else
            	Return String.Empty
            End If
        End Get
    End Property
    Public ReadOnly Property DateModification As Date Implements IBellemexUpdateInfo.DateModification
        Get
            Return Me._BfUpd
        End Get
    End Property
    Public ReadOnly Property CodeUserModification As String Implements IBellemexUpdateInfo.CodeUserModification
        Get
            Return Me._BfModId
        End Get
    End Property
    ''' <summary>
    ''' This works like ActeurCreation, but is keyed on the last modifier's code.
    ''' </summary>
    Public ReadOnly Property ActeurModification As Acteur Implements IBellemexUpdateInfo.ActeurModification
        Get
            Return Acteur.GetActeur(Me._BfModId)
        End Get
    End Property
    ''' <summary>
    ''' This returns the modifier's NomPrenom, or String.Empty when no actor matches _BfModId.
    ''' </summary>
    Public ReadOnly Property UserModification As String Implements IBellemexUpdateInfo.UserModification
        Get
            Dim acteur As Acteur = Acteur.GetActeur(Me._BfModId)
            If acteur IsNot Nothing Then
                Return acteur.NomPrenom
            Else
            	Return String.Empty
            End If
        End Get
    End Property

    ''' <summary>
    ''' The key is returned through ToString of the base's DatabasePrimaryKeyValue, which
    ''' FillEntityFromDataRow set from the trimmed BfId.
    ''' </summary>
    Public ReadOnly Property Id As String
        Get
        	Return Me.DatabasePrimaryKeyValue.ToString
        End Get
    End Property
    Public ReadOnly Property CodeId As String
        Get
        	Return Me._BfCodeId
        End Get
    End Property
    Public ReadOnly Property CodeCommande As String
        Get
        	Return Me._BfNumCde
        End Get
    End Property
    Public ReadOnly Property DateCreationBL As Date
        Get
        	Return Me._BfDateCrBl
        End Get
    End Property
    Public ReadOnly Property Statut As String
        Get
        	Return Me._BfStatutId
        End Get
    End Property
    Public ReadOnly Property LibelleStatut As String
        Get
        	Return Me._StatutLibelle
        End Get
    End Property
    Public ReadOnly Property MontantHT As Decimal
        Get
        	Return Me._BfMontantHT
        End Get
    End Property
    Public ReadOnly Property MontantTTC As Decimal
        Get
        	Return Me._BfMontantTTC
        End Get
    End Property
    Public ReadOnly Property DateSaisieFacture As Date
        Get
        	Return Me._BfDateSaisie
        End Get
    End Property
    Public ReadOnly Property DateMajFacture As Date
        Get
        	Return Me._BfDateMaj
        End Get
    End Property
    Public ReadOnly Property MontantDiminutionRecette As Decimal
        Get
        	Return Me._BfMontantRecette
        End Get
    End Property
    Public ReadOnly Property MontantEncaissement As Decimal
        Get
        	Return Me._BfMontantEncaissement
        End Get
    End Property
    Public ReadOnly Property MontantEnCours As Decimal
        Get
        	Return Me._BfEnCours
        End Get
    End Property
    Public ReadOnly Property NumeroBaf As Integer
        Get
        	Return Me._BfNumBaf
        End Get
    End Property
    Public ReadOnly Property NumEde As String
        Get
        	Return Me._BfEdeP
        End Get
    End Property
    ''' <summary>
    ''' This returns a value only when NumEde is exactly "FR" followed by eight digits; the prefix
    ''' check is case-sensitive. For example, "FR12345678" yields an IdentifiantTiers of "12345678"
    ''' with TypeTiersEnum.Cheptel. Values such as "fr12345678", "FR1234567", "FR1234567X" or an
    ''' empty string all return Nothing.
    ''' </summary>
    Public ReadOnly Property NumeroCheptel As IdentifiantTiers
        Get
            If String.IsNullOrEmpty(Me.NumEde) Then Return Nothing
            If Not Me.NumEde.StartsWith("FR") Then Return Nothing
            If Me.NumEde.Length <> 10 Then Return Nothing
            ' Indexes 2 through 9 are the eight characters after the prefix, and each of them must
            ' be a digit.
            For idx As Integer = 2 To 9
                If Not Char.IsDigit(Me.NumEde(idx)) Then Return Nothing
            Next
            Return New IdentifiantTiers(Me.NumEde.Substring(2, 8), TypeTiersEnum.Cheptel)
        End Get
    End Property
    Public ReadOnly Property NumeroReference As String
        Get
        	Return Me._BfNumRef
        End Get
    End Property
    Public ReadOnly Property ModePaiement As String
        Get
        	Return Me._BfModePmt
        End Get
    End Property
    Public ReadOnly Property LibelleModePaiement As String
        Get
        	Return Me._ModePmtLibelle
        End Get
    End Property
    Public ReadOnly Property CodeTiersPayeurEntreprise As String
        Get
        	Return Me._BfCodeTpEnt
        End Get
    End Property
    Public ReadOnly Property CodeTiersPayeurPersonne As String
        Get
        	Return Me._BfCodeTpPer
        End Get
    End Property
    Public ReadOnly Property IdentifiantTechQualiac As String
        Get
        	Return Me._BfTechIdQualiac
        End Get
    End Property
    Public ReadOnly Property MontantAvoir As Decimal
        Get
        	Return Me._BfMontantAvoir
        End Get
    End Property

    ''' <summary>
    ''' The link is rebuilt from Id on each access by BellemexUriBuilder.
    ''' </summary>
    Public ReadOnly Property LienHttpBellemex As Uri
        Get
        	Return BellemexUriBuilder.BuildBafUri(Me.Id)
        End Get
    End Property

	Private Shared Function ReadData(bafId As String) As DataRow
    	If String.IsNullOrEmpty(bafId) Then Return Nothing

    	Return InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "octave.sp_get_BAF_Id", New Microsoft.Data.SqlClient.SqlParameter("@BfId", bafId))
    End Function
    ''' <summary>
    ''' This returns Nothing for an empty id or when ReadData yields no row; otherwise it builds the
    ''' entity from that row.
    ''' </summary>
    Public Shared Function LoadId(bafId As String) As BafBellemex
    	Dim dRow As DataRow = BafBellemex.ReadData(bafId)
    	If dRow Is Nothing Then Return Nothing

    	Return New BafBellemex(dRow, 1)
	End Function
    ''' <summary>
    ''' The lookup uses the secondary technical identifier instead of the primary key. It returns
    ''' Nothing for an empty argument or when no row comes back.
    ''' </summary>
    Public Shared Function LoadTechIdQualiac(techIdQualiac As String) As BafBellemex
    	If String.IsNullOrEmpty(techIdQualiac) Then Return Nothing

    	Dim dRow As DataRow = InterServicesDataWorker.NewInstance().GetDataRow(CommandType.StoredProcedure, "octave.sp_get_BAF_TechIdQualiac", New Microsoft.Data.SqlClient.SqlParameter("@BfTechIdQualiac", techIdQualiac))
    	If dRow Is Nothing Then Return Nothing

    	Return New BafBellemex(dRow, 1)
	End Function
End Class

<Serializable()> _
Public NotInheritable Class BafBellemexCollection
	Inherits GallaTor.Objets.Core.BaseDataEntityCollection(Of BafBellemex)

	''' <summary>
	''' The constructor is private so that callers go through the NewInstance factories or
	''' LoadFromCommande.
	''' </summary>
	Private Sub New()
		MyBase.New()
	End Sub
	Private Sub New(info As SerializationInfo, context As StreamingContext)
		MyBase.New(info, context)
	End Sub

	<Security.SecurityCritical()> _
	Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
		MyBase.GetObjectData(info, context)
	End Sub
    ''' <summary>
    ''' Shadows hides the base NewInstance, so calls through this type return the typed collection.
    ''' </summary>
    Public Shared Shadows Function NewInstance() As BafBellemexCollection
    	Return New BafBellemexCollection()
    End Function
	''' <summary>
	''' The collection starts empty and is then populated from the query result by the base
	''' InitializeCollection.
	''' </summary>
	Public Shared Shadows Function NewInstance(queryResult As IEnumerable(Of BafBellemex)) As BafBellemexCollection
		Dim newCollection As BafBellemexCollection = BafBellemexCollection.NewInstance()
		newCollection.InitializeCollection(queryResult)
		Return newCollection
	End Function

    ''' <summary>
    ''' This overload has no progress handler and passes Nothing through to the shared loader.
    ''' </summary>
    Public Shared Function LoadFromCommande(octCdeId As String) As BafBellemexCollection
        Return InternalLoadFromCommande(octCdeId, Nothing)
    End Function
    ''' <summary>
    ''' The handler receives the worker's data-processing events while the stored procedure runs and
    ''' the collection fills.
    ''' </summary>
    Public Shared Function LoadFromCommande(octCdeId As String, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BafBellemexCollection
        Return InternalLoadFromCommande(octCdeId, handler)
    End Function
    ''' <summary>
    ''' An empty order id returns Nothing before any worker is created. Events are connected before
    ''' GetDataTable so that the handler sees the query and the Fill, and they are disconnected
    ''' before returning.
    ''' </summary>
    Private Shared Function InternalLoadFromCommande(octCdeId As String, handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) As BafBellemexCollection
        If String.IsNullOrEmpty(octCdeId) Then Return Nothing

        Dim worker As InterServicesDataWorker = InterServicesDataWorker.NewInstance()
        Dim collectionOfBaf As BafBellemexCollection = BafBellemexCollection.NewInstance()
        GallaTor.Objets.Core.BaseDataEntityCollection(Of BafBellemex).ConnectDataProcessingEvents(collectionOfBaf, worker, handler)
        Dim dTable As DataTable = worker.GetDataTable(handler, CommandType.StoredProcedure, "octave.sp_getcol_BAF_Commande", New Microsoft.Data.SqlClient.SqlParameter("@BfNumCde", octCdeId))
        ' A null table produces Nothing rather than an empty collection. Callers must therefore
        ' handle Nothing separately from a collection with zero items.
        If dTable Is Nothing Then
            collectionOfBaf = Nothing
        Else
            collectionOfBaf.Fill(True, dTable)
        End If
        ' When the table was null, collectionOfBaf is already Nothing at this point, so Nothing is
        ' what gets passed to DisconnectDataProcessingEvents.
        GallaTor.Objets.Core.BaseDataEntityCollection(Of BafBellemex).DisconnectDataProcessingEvents(collectionOfBaf, worker, handler)
        Return collectionOfBaf
    End Function
End Class
End Namespace
