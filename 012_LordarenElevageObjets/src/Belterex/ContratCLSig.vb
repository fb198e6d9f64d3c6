' Turns one contract row from a stored procedure into a read-only entity with typed fields, and
' groups such entities in ContratCLSigCollection. A single contract comes from Load with a cheptel
' and a search date; a collection comes from InternalLoad, which wraps the query in the data
' worker's processing events. FillEntityFromDataRow converts the columns, mapping nulls to
' Date.MinValue or an empty string and department codes to the Departement enum. The custom
' serializer writes the same fields in a fixed order that the reader must follow. Reloading is
' refused, and the derived values Cheptel and TypeContratCL query other sources on each read.
#Region " Imports "

Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security

Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports Lordaren.Belterex.Data
Imports GallaTor.Objets.References

#End Region

Namespace Belterex

    <Serializable()> Public NotInheritable Class ContratCLSig

        Inherits DataEntity

        Implements ICopyable(Of ContratCLSig)

#Region " Champs "

#Region " Attributs BD de la DataView "

        Private _CpUL As String         ' fr0
        Private _NumUL As String
        Private _DtDebutCL As Date
        Private _NatureCL As String
        Private _ResponsableMesure As String
        Private _NbTraiteObserve As String
        Private _FreqPassage As String  'field rtrim
        Private _MaitreOeuvreCL As String
        ''' <summary>
        ''' Date.MinValue when DAFICL is null; ContratClos treats any other value as a closed
        ''' contract.
        ''' </summary>
        Private _DtFinCL As Date
        Private _PresenceRobot As Boolean
        Private _Secteur As String
        Private _CodeSituCourante As Boolean
        Private _NumeroCheptel As IdentifiantCheptel
        ''' <summary>
        ''' Set from the row's department code: "67" gives DalteRio, "68" gives HautRhin, and any
        ''' other code leaves the enum's default value.
        ''' </summary>
        Private _Departement As Departement

#End Region ' Attributs BD

#End Region ' Champs

#Region " Constructeurs "

        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region ' Constructeurs  

#Region " ISerializable "

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region ' ISerializable

#Region " SRL: Sérialisation / Désérialisation "

        ''' <summary>
        ''' Order and methods must match InternalDeserializeOwnedData field for field. Both dates
        ''' use the optimized date form, and _Departement is written as an Integer.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            writer.WriteOptimized(Me._CpUL)
            writer.WriteOptimized(Me._NumUL)
            writer.WriteOptimized(Me._DtDebutCL)
            writer.WriteOptimized(Me._NatureCL)
            writer.WriteOptimized(Me._ResponsableMesure)
            writer.WriteOptimized(Me._NbTraiteObserve)
            writer.WriteOptimized(Me._FreqPassage)
            writer.WriteOptimized(Me._MaitreOeuvreCL)
            writer.WriteOptimized(Me._DtFinCL)
            writer.Write(Me._PresenceRobot)
            writer.WriteOptimized(Me._Secteur)
            writer.Write(Me._CodeSituCourante)
            writer.WriteObject(Me._NumeroCheptel)
            writer.WriteOptimized(CType(Me._Departement, Integer))
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                Me._CpUL = .ReadOptimizedString()
                Me._NumUL = .ReadOptimizedString()
                Me._DtDebutCL = .ReadOptimizedDateTime()
                Me._NatureCL = .ReadOptimizedString()
                Me._ResponsableMesure = .ReadOptimizedString()
                Me._NbTraiteObserve = .ReadOptimizedString()
                Me._FreqPassage = .ReadOptimizedString()
                Me._MaitreOeuvreCL = .ReadOptimizedString()
                Me._DtFinCL = .ReadOptimizedDateTime()
                Me._PresenceRobot = .ReadBoolean()
                Me._Secteur = .ReadOptimizedString()
                Me._CodeSituCourante = .ReadBoolean()
                Me._NumeroCheptel = DirectCast(.ReadObject(), IdentifiantCheptel)
                ' The integer written by the serializer is cast back to the enum, so any stored
                ' value, including the default zero, round-trips unchanged.
                Me._Departement = CType(.ReadOptimizedInt32(), Departement)
            End With
        End Sub

#End Region ' SRL: Sérialisation / Désérialisation

#Region " Copy: Clonage profond "

        ''' <summary>
        ''' Returns the base deep copy typed as ContratCLSig; Shadows hides the base Copy so callers
        ''' get the specific return type.
        ''' </summary>
        Public Shadows Function Copy() As ContratCLSig Implements ICopyable(Of ContratCLSig).Copy
            Return DirectCast(MyBase.CopyCore(), ContratCLSig)
        End Function

#End Region

#Region " Propriétés "

        ''' <summary>
        ''' The contract is identified by its NumUL value alone.
        ''' </summary>
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return Me._NumUL
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Contrat C.L SIG (ULTYCO)"
            End Get
        End Property

        ''' <summary>
        ''' DACOCL, PRROTR and COSICO are cast without a null check, so the row must hold values
        ''' there. DAFICL and SECHCL instead fall back to Date.MinValue and an empty string.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            Me._CpUL = dRow("COPAUL").ToString
            Me._NumUL = dRow("NUMEUL").ToString

            Me._DtDebutCL = CType(dRow("DACOCL"), Date)
            Me._NatureCL = dRow("NACOCL").ToString
            Me._ResponsableMesure = dRow("REMESU").ToString
            Me._NbTraiteObserve = dRow("TROBCL").ToString
            Me._FreqPassage = dRow("FRPACL").ToString.Trim
            Me._MaitreOeuvreCL = dRow("NUMOCL").ToString
            Me._DtFinCL = If(dRow.IsNull("DAFICL"), Date.MinValue, CType(dRow("DAFICL"), Date))
            Me._PresenceRobot = CType(dRow("PRROTR"), Boolean)

            Me._Secteur = If(dRow.IsNull("SECHCL"), String.Empty, dRow("SECHCL").ToString)

            Me._CodeSituCourante = CType(dRow("COSICO"), Boolean)
            ' The cheptel identifier always gets the "FR" country, whatever the row contains.
            Me._NumeroCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString)

            ' For example, "67" maps to DalteRio and "68" to HautRhin. Any other text sets
            ' Nothing, which for an enum means its zero value.
            Select Case dRow("Departement").ToString
                Case "67"
                    Me._Departement = Departement.DalteRio
                Case "68"
                    Me._Departement = Departement.HautRhin
                Case Else
                    Me._Departement = Nothing
            End Select

        End Sub

        ''' <summary>
        ''' Reload is refused through ThrowNoReloadSupportException; the following Return Nothing
        ''' only gives the getter a value after that call.
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Il est inutile de recharger ces données
                ' car elles ont vocation à ne pas changer dans le temps

                ' charger une DataRow dans ce cas-ci
                ' serait équivalent au constructeur 
                ' DataEntity(ByVal dRow As DataRow, ByVal rowPosition As Integer)
                ' auquel il faut passer une datarow dééjà chargée

                ' donc à mettre en commentaire s'il n'y a aucune possibilité 
                ' de refresh même par utilisateur interposé.

                Me.ThrowNoReloadSupportException()
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property PaysUL() As String
            Get
                Return Me._CpUL
            End Get
        End Property


        Public ReadOnly Property NumeroUL() As String
            Get
                Return Me._NumUL
            End Get
        End Property

        Public ReadOnly Property DateDebutContrat() As Date
            Get
                Return Me._DtDebutCL
            End Get
        End Property

        Public ReadOnly Property NatureControle() As String
            Get
                Return Me._NatureCL
            End Get
        End Property

        Public ReadOnly Property ResponsableMesure() As String
            Get
                Return Me._ResponsableMesure
            End Get
        End Property


        Public ReadOnly Property CodeNombreTraiteObserve() As String
            Get
                Return Me._NbTraiteObserve
            End Get
        End Property

        Public ReadOnly Property FrequencePassage() As String
            Get
                ' Trimmed again on read, although FillEntityFromDataRow already stored the trimmed
                ' value.
                Return Me._FreqPassage.Trim
            End Get
        End Property

        Public ReadOnly Property MaitreOeuvreCL() As String
            Get
                Return Me._MaitreOeuvreCL
            End Get
        End Property

        Public ReadOnly Property DateFinContrat() As Date
            Get
                Return Me._DtFinCL
            End Get
        End Property

        Public ReadOnly Property PresenceRobot() As Boolean
            Get
                Return Me._PresenceRobot
            End Get
        End Property

        Public ReadOnly Property Secteur() As String
            Get
                Return Me._Secteur
            End Get
        End Property

        Public ReadOnly Property EstSituationCourante() As Boolean
            Get
                Return Me._CodeSituCourante
            End Get
        End Property

        Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return Me._NumeroCheptel
            End Get
        End Property

        Public ReadOnly Property Departement() As Departement
            Get
                Return Me._Departement
            End Get
        End Property

        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' Loads the cheptel on every read; nothing is cached.
                Return Cheptel.Load(_NumeroCheptel)
            End Get
        End Property

        Public ReadOnly Property TypeContratCL() As TypageProtocolePeseeCL
            Get
                Dim isProtocoleClef As Boolean
                Dim ul As UniteLaitiere = UniteLaitiere.Load(_NumeroCheptel)

                ' AndAlso skips CodeClef when no UniteLaitiere is found, so the key-protocol flag
                ' is then False.
                isProtocoleClef = ul IsNot Nothing AndAlso ul.CodeClef

                ' The contract type is derived from _ResponsableMesure, _NbTraiteObserve,
                ' _FreqPassage and the key-protocol flag through the dictionary's
                ' GetTypeContratCL.
                Return DictionarySpecialized.TypeProtocolePeseeCLDictionary.GetTypeContratCL(Me._ResponsableMesure, Me._NbTraiteObserve, Me._FreqPassage, isProtocoleClef)
            End Get
        End Property

        Public ReadOnly Property LibelleTypeContratCL() As String
            Get
                ' TypeContratCL is evaluated twice below, and each evaluation loads the
                ' UniteLaitiere again. A type missing from the dictionary yields the text "##
                ' ERROR ##" instead of an exception.
                Dim dictoTypageProtcolePeseeCL As New DictionarySpecialized.TypeProtocolePeseeCLDictionary

                If Not dictoTypageProtcolePeseeCL.ContainsKey(TypeContratCL) Then
                    Return "## ERROR ##"
                End If
                Return dictoTypageProtcolePeseeCL(TypeContratCL)
            End Get
        End Property

        Public ReadOnly Property ContratClos() As Boolean
            Get
                ' A contract counts as closed once it has an end date, since a null DAFICL was
                ' stored as Date.MinValue.
                Return Me._DtFinCL <> Date.MinValue
            End Get
        End Property

#End Region ' Propriétés

#Region " Accès aux données "

        ''' <summary>
        ''' Checks the cheptel and then delegates to the identifier overload with the same search
        ''' date.
        ''' </summary>
        Public Shared Function Load(ByVal chept As Cheptel, ByVal dtRech As Date) As ContratCLSig
            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            Return Load(chept.NumeroCheptel, dtRech)
        End Function

        ''' <summary>
        ''' Passes dtRech and the cheptel number to the stored procedure. A returned row becomes the
        ''' contract; no row gives Nothing.
        ''' </summary>
        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, ByVal dtRech As Date) As ContratCLSig
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Dim dRow As DataRow = BelterexDataWorker.NewInstance().GetDataRow( _
                CommandType.StoredProcedure, "belterex.sp_get_ULTYCO_CheptelDt", _
                New SqlParameter("@DtRech", dtRech), _
                New SqlParameter("@Cheptel", numeroCheptel.Numero))

            If dRow IsNot Nothing Then
                Return New ContratCLSig(dRow, 1)
            Else : Return Nothing
            End If
        End Function

#End Region ' Accès aux données
    End Class  'ContratCLSig

    ''' <summary>
    ''' Collection de ContratCLSig
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public NotInheritable Class ContratCLSigCollection

        Inherits BaseDataEntityCollection(Of ContratCLSig)

#Region " Constructeurs "

        ''' <summary>
        ''' The private constructors force callers to create collections through NewInstance.
        ''' </summary>
        Private Sub New()
        End Sub

        Private Sub New(ByVal info As SerializationInfo, _
            ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " ISerializable "

        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " Méthodes de création "

        Public Shared Shadows Function NewInstance() As ContratCLSigCollection
            Return New ContratCLSigCollection
        End Function

        ''' <summary>
        ''' Starts from an empty collection and fills it from the query result through the base
        ''' InitializeCollection.
        ''' </summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of ContratCLSig)) As ContratCLSigCollection
            Dim result As ContratCLSigCollection = ContratCLSigCollection.NewInstance
            result.InitializeCollection(queryResult)

            Return result
        End Function

#End Region ' Méthodes de création

#Region " Accès aux données "

        ''' <summary>
        ''' Each public Load overload checks its argument and forwards to InternalLoad; the
        ''' overloads without a handler pass Nothing.
        ''' </summary>
        Public Shared Function Load(ByVal chept As Cheptel) As ContratCLSigCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")

            Return InternalLoad(chept.NumeroCheptel, Nothing)
        End Function

        Public Shared Function Load(ByVal chept As Cheptel, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As ContratCLSigCollection
            If chept Is Nothing Then Throw New ArgumentNullException("chept")
            Return InternalLoad(chept.NumeroCheptel, handler)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As ContratCLSigCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Return InternalLoad(numeroCheptel, Nothing)
        End Function

        Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As ContratCLSigCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")
            Return InternalLoad(numeroCheptel, handler)
        End Function

        ''' <summary>
        ''' The worker's processing events are connected before the query and disconnected after the
        ''' fill, so they bracket exactly this load. The handler is also passed to GetDataTable.
        ''' </summary>
        Private Shared Function InternalLoad(ByVal numeroCheptel As IdentifiantCheptel, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As ContratCLSigCollection
            If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

            Dim belterexWorker As BelterexDataWorker = BelterexDataWorker.NewInstance()
            Dim result As ContratCLSigCollection = NewInstance()

            ' abonnement aux évènements de travail de belterexWorker
            ConnectDataProcessingEvents(result, belterexWorker, handler)

            ' chargement des données
            Dim dt As DataTable = belterexWorker.GetDataTable(handler, _
                CommandType.StoredProcedure, "belterex.sp_getcol_ULTYCO", _
                New SqlParameter("@Cheptel", numeroCheptel.Numero))

            ' A Nothing table makes the whole result Nothing rather than an empty collection.
            If dt Is Nothing Then
                result = Nothing
            Else : result.Fill(True, dt)
            End If

            ' désabonnement aux évènements de travail de belterexWorker
            DisconnectDataProcessingEvents(result, belterexWorker, handler)

            Return result
        End Function

#End Region ' Accès aux données

    End Class  'ContratCLSigCollection

End Namespace ' ContratCLSig
