Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports Microsoft.Data.SqlClient

Namespace Objets.ManifElevage

    ''' <summary>Groupe de race à présenter sur une manifestation</summary>
    <Serializable()> _
    Public NotInheritable Class Groupe
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of Groupe)

        ''' <summary>
        ''' Sentinel key of the in-memory pseudo group. IsAllGroup compares IdGroupe to this value,
        ''' so any stored group with the same key would also count as the pseudo group.
        ''' </summary>
        Private Const _IDGROUPE_ALL As Integer = -99

#Region " Champs privés "
        ''' <summary>Référence vers la manifestation concernée</summary>
        Private _CdEvenement As Integer
        ''' <summary>Race présentée (seule les races reconnues à ce jour peuvent être présentées)</summary>
        Private _Race As Race
        ''' <summary>Ordre permettant de fixer l'ordonnancement des groupes de races dans la manifestation</summary>
        Private _Ordre As Integer
        ''' <summary>Titre à utiliser pour la présentation de ce groupe de races</summary>
        Private _TitreGroupe As String
        ''' <summary>Date d'envoi du catalogue pour ce groupe</summary>
        Private _DtEnvoiCatalogue As Date
#End Region '"Champs privés"

#Region " Constructeurs "
        ''' <summary>Constructeur usuel d'une instance vierge</summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>Constructeur pour instancier un objet depuis une DataRow</summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub
#End Region '"Constructeurs"

#Region " Serialization "
        ''' <summary>Constructeur normalement non accessible utilisé pour la déserialisation binaire</summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context) ' Mandatory
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context) ' Mandatory
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context) ' Mandatory base call
            ' The write order is the contract. InternalDeserializeOwnedData reads the same five
            ' fields in the same order with matching types, so any field added or moved must
            ' change in both places together.
            writer.WriteOptimized(_CdEvenement)
            writer.WriteObject(_Race)
            writer.WriteOptimized(_Ordre)
            writer.WriteOptimized(_TitreGroupe)
            writer.WriteOptimized(_DtEnvoiCatalogue)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context) ' Mandatory base call
            With reader 'Ordre de lecture impérativement identique à l'écriture !
                _CdEvenement = .ReadOptimizedInt32()
                ' A Nothing race round-trips as Nothing; an object of any other type throws
                ' InvalidCastException.
                _Race = DirectCast(.ReadObject(), Race)
                _Ordre = .ReadOptimizedInt32()
                _TitreGroupe = .ReadOptimizedString()
                ' Date.MinValue is serialized like any other date and still means "catalogue not
                ' sent" after reading.
                _DtEnvoiCatalogue = .ReadOptimizedDateTime()
            End With
        End Sub

#End Region '"Serialization"

#Region " Copie Exacte "
        ''' <summary>Copie cet objet sans toucher à la propriété 'DatabasePrimaryKeyValue'</summary>
        ''' <remarks>L'objet ainsi créée est identique à l'objet d'origine,
        ''' notamment du point de vue de la méthode Equals</remarks>
        Public Shadows Function Copy() As Groupe Implements ICopyable(Of Groupe).Copy
            Return DirectCast(CopyCore(), Groupe)
        End Function
#End Region '"Copie Exacte"

#Region " Implémentation de BaseEntity "
        ''' <summary>Recharge l'objet cible depuis la base de données</summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                Return ReadData(IdGroupe)
            End Get
        End Property

        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As System.Data.DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            ' IdGroupe, CdEvenement and Ordre go through CInt, which throws on DBNull; only
            ' DtEnvoiCatalogue may be null in the row.
            SetObjectDatabasePrimaryKeyValue(CInt(dRow.Item("IdGroupe")))
            _CdEvenement = CInt(dRow.Item("CdEvenement"))
            ' "xx" is not looked up. It gets a local Race labelled "[Toutes races]", while the
            ' shared dictionary labels the same code "[Races multiples]".
            If dRow.Item("Race").ToString = "xx" Then
                _Race = New Race("xx", "[Toutes races]")
            Else
                _Race = Race.GetRace(dRow.Item("Race").ToString)
            End If
            _Ordre = CInt(dRow.Item("Ordre"))
            _TitreGroupe = dRow.Item("TitreGroupe").ToString
            ' A null date is stored as Date.MinValue, which CatalogueEnvoye reads as not sent.
            If Not dRow.IsNull("DtEnvoiCatalogue") Then
                _DtEnvoiCatalogue = CDate(dRow.Item("DtEnvoiCatalogue"))
            Else
                _DtEnvoiCatalogue = Date.MinValue
            End If
        End Sub

        ''' <summary>Enregistrement par ede.Action_MANELV_GROUPE ; une insertion relit l'IdGroupe créé.</summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            Dim pIdGroupe As New SqlParameter("@IdGroupe", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(IdGroupe))}
            Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "ede.Action_MANELV_GROUPE",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdGroupe,
                New SqlParameter("@CdEvenement", SqlDbType.Int) With {.Value = FillParameter(_CdEvenement)},
                New SqlParameter("@Race", SqlDbType.Char, 2) With {.Value = FillParameter(CodeRace)},
                New SqlParameter("@Ordre", SqlDbType.Int) With {.Value = FillParameter(_Ordre)},
                New SqlParameter("@TitreGroupe", SqlDbType.VarChar, 30) With {.Value = FillParameter(_TitreGroupe)},
                New SqlParameter("@DtEnvoiCatalogue", SqlDbType.DateTime) With {.Value = FillParameter(_DtEnvoiCatalogue)}))
            If ok AndAlso mode = ModeInsert Then SetObjectDatabasePrimaryKeyValue(CInt(pIdGroupe.Value))
            Return ok
        End Function

        ''' <summary>
        ''' The checks stop at the first missing field, so only one warning is shown per validation.
        ''' An Ordre of 0 counts as missing.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            MyBase.OnValidating(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' A group from AllGroup has no race and Ordre 0, so it never passes this validation.
            If _CdEvenement = 0 Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code de la manifestation est obligatoire !")
                e.Validated = False
            ElseIf _Race Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le code race est obligatoire !")
                e.Validated = False
            ElseIf _Ordre = 0 Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "L'ordre de tri est obligatoire !")
                e.Validated = False
            ElseIf String.IsNullOrEmpty(_TitreGroupe) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, "Le titre est obligatoire !")
                e.Validated = False
            End If
        End Sub

        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' Requires _Race to be set; groups from New() or AllGroup have none until CodeRace
                ' is assigned.
                Return _Race.IdentiteEntiteMetier
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Groupe de race présenté lors d'une manifestation"
            End Get
        End Property

#End Region '"Implémentation de BaseEntity"

#Region " Propriétés "
        ''' <summary>True s'il s'agit du pseudo groupe 'tous groupes/toutes races'</summary>
        Public ReadOnly Property IsAllGroup() As Boolean
            Get
                Return (IdGroupe = _IDGROUPE_ALL)
            End Get
        End Property

        ''' <summary>Identifiant référençant un groupe de races pour la présentation pour une manifestation</summary>
        Public ReadOnly Property IdGroupe() As Integer
            Get
                Return CInt(DatabasePrimaryKeyValue)
            End Get
        End Property

        ''' <summary>Référence vers la manifestation concernée</summary>
        Public Property CodeEvenement() As Integer
            Get
                Return _CdEvenement
            End Get
            Set(ByVal value As Integer)
                If Not Object.Equals(_CdEvenement, value) Then
                    ' Manifestation is named alongside CodeEvenement because it is derived from
                    ' the same field.
                    OnPropertyChanging("CodeEvenement", "Manifestation")
                    _CdEvenement = value
                    OnPropertyChanged("CodeEvenement", "Manifestation")
                End If
            End Set
        End Property

        ''' <summary>Manifestation associée à ce groupe de races</summary>
        Public ReadOnly Property Manifestation() As Evenement
            Get
                ' Each read calls Evenement.Load again and nothing is kept here, so callers inside
                ' a loop should hold the result.
                Return Evenement.Load(_CdEvenement)
            End Get
        End Property

        ''' <summary>Code race autorisée pour faire partie de la manifestation référencée</summary>
        Public Property CodeRace() As String
            Get
                If _Race Is Nothing Then
                    Return String.Empty
                Else
                    Return _Race.CodeRace
                End If
            End Get
            Set(ByVal value As String)
                ' Compares against the current code, which is empty when no race is set, so events
                ' fire only on a real change.
                If Not Object.Equals(If(_Race Is Nothing, String.Empty, _Race.CodeRace), value) Then
                    ' "xx" is handled before the race lookup and always gets a local Race.
                    If value = "xx" Then
                        OnPropertyChanging("CodeRace")
                        _Race = New Race("xx", "[Toutes races]")
                        OnPropertyChanged("CodeRace")
                    ElseIf Race.RaceExists(value) Then
                        OnPropertyChanging("CodeRace")
                        _Race = Race.GetRace(value)
                        OnPropertyChanged("CodeRace")
                    End If
                End If
            End Set
        End Property

        ''' <summary>Libellé de la race mis à jour par les méthodes d'accès</summary>
        Public ReadOnly Property RaceLibelle() As String
            Get
                If _Race Is Nothing Then
                    Return String.Empty
                Else
                    Return _Race.Libelle
                End If
            End Get
        End Property

        ''' <summary>Libellé détaillé de la race mis à jour par les méthodes d'accès</summary>
        Public ReadOnly Property RaceLibelleDetaille() As String
            Get
                If _Race Is Nothing Then
                    Return String.Empty
                Else
                    Return _Race.LibelleDetaille
                End If
            End Get
        End Property

        ''' <summary>Ordre à afficher</summary>
        Public Property Ordre() As Integer
            Get
                Return _Ordre
            End Get
            Set(ByVal value As Integer)
                If Not Object.Equals(_Ordre, value) Then
                    OnPropertyChanging("Ordre")
                    _Ordre = value
                    OnPropertyChanged("Ordre")
                End If
            End Set
        End Property

        ''' <summary>Titre à utiliser dans le document</summary>
        Public Property Titre() As String
            Get
                Return _TitreGroupe
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_TitreGroupe, value) Then
                    OnPropertyChanging("Titre")
                    _TitreGroupe = value
                    OnPropertyChanged("Titre")
                End If
            End Set
        End Property

        ''' <summary>Date d'envoi du catalogue pour ce groupe</summary>
        Public ReadOnly Property DateEnvoiCatalogue() As Date
            Get
                Return _DtEnvoiCatalogue
            End Get
        End Property

        ''' <summary>True si le catalogue de ce groupe de races a été envoyé</summary>
        Public ReadOnly Property CatalogueEnvoye() As Boolean
            Get
                ' Date.MinValue is the "not sent" marker; any other date, however old, counts as
                ' sent.
                Return CBool(_DtEnvoiCatalogue <> Date.MinValue)
            End Get
        End Property

        ''' <summary>True si ce groupe de races est utilisé</summary>
        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Runs a database query on every read.
                Return IsUsed(Me)
            End Get
        End Property

        ''' <summary>Nombre de bovins présentés dans ce groupe de races</summary>
        Public ReadOnly Property NombreBovins() As Integer
            Get
                ' Counts through BovinPresente on every read; no value is cached.
                Return BovinPresente.GetCount(Me)
            End Get
        End Property
#End Region '"Propriétés"

#Region " Méthodes "
        ''' <summary>Indique qu'il s'agit d'un pseudo groupe (groupe permettant de rassembler les bovins présentés
        ''' pour tous les groupes de la manifestation</summary>
        Private Sub SetAsGroupAll()
            ' Sets the sentinel key so that IsAllGroup becomes True.
            SetObjectDatabasePrimaryKeyValue(_IDGROUPE_ALL, True)
        End Sub

        ''' <summary>Positionnement de la date d'envoi du catalogue</summary>
        ''' <param name="dt">Date d'envoi du catalogue</param>
        Private Sub SetDtEnvoiCatalogue(ByVal dt As Date)
            If Not Object.Equals(_DtEnvoiCatalogue, dt) Then
                ' Both names are raised because CatalogueEnvoye is derived from the date.
                OnPropertyChanging("DateEnvoiCatalogue", "CatalogueEnvoye")
                _DtEnvoiCatalogue = dt
                OnPropertyChanged("DateEnvoiCatalogue", "CatalogueEnvoye")
            End If
        End Sub

        ''' <summary>Indique que le catalogue sur ce groupe a été envoyé</summary>
        Public Sub EnvoyerCatalogue()
            If Not CatalogueEnvoye Then
                ' Only the date part of the local clock is kept. An existing date is never
                ' overwritten, so the first send date stays.
                SetDtEnvoiCatalogue(Date.Now.Date)
            End If
        End Sub

        ''' <summary>Supprime l'indication d'envoi du catalogue sur ce groupe</summary>
        Public Sub AnnulerEnvoiCatalogue()
            If CatalogueEnvoye Then
                ' Resetting to Date.MinValue turns CatalogueEnvoye back to False.
                SetDtEnvoiCatalogue(Date.MinValue)
            End If
        End Sub
#End Region '"Méthodes"

#Region " Méthodes partagées "
#Region " Lecture "
        ''' <summary>Lit les données d'un groupe de races à partir de son ID dans la base de données</summary>
        Private Shared Function ReadData(ByVal idGroupe As Integer) As DataRow
            Dim objDataWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Return objDataWorker.GetDataRow(CommandType.StoredProcedure, _
                                            "ede.sp_get_MANELV_GROUPE_Id", _
                                            New SqlParameter("@IdGroupe", idGroupe))
        End Function

        ''' <summary>Retourne une instance renseignée de l'objet correspondant à l'ID spécifé</summary>
        ''' <param name="idGroupe">ID de l'objet à retourner</param>
        ''' <returns>Instance renseignée de l'objet</returns>
        ''' <remarks>Nothing si aucun objet ne correspond à l'ID</remarks>
        Public Shared Function Load(ByVal idGroupe As Integer) As Groupe
            ' ReadData yields Nothing when no group has this ID, and that Nothing is passed on to
            ' the caller.
            Dim dRow As DataRow = ReadData(idGroupe)
            If dRow Is Nothing Then
                Return Nothing
            Else
                ' rowPosition is 1 because the row comes from a single-row read.
                Return New Groupe(dRow, 1)
            End If
        End Function

        ''' <summary>Indique si un groupe de races est utilisé</summary>
        ''' <param name="grp">Groupe à tester</param>
        Public Shared Function IsUsed(ByVal grp As Groupe) As Boolean
            If grp Is Nothing Then Throw New ArgumentNullException("grp")
            Dim objDataWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            ' CInt turns Nothing into 0 but throws on DBNull.
            Dim count As Integer = _
                CInt(objDataWorker.ExecuteScalar(CommandType.StoredProcedure, _
                                                 "ede.sp_getused_MANELV_GROUPE", _
                                                 New SqlParameter("@IdGroupe", grp.IdGroupe)))
            ' Any positive count from the procedure marks the group as used.
            Return (count > 0)
        End Function
#End Region '"Lecture"

#Region " Races autorisées "
        ''' <summary>
        ''' A shared cache for the whole process. It is loaded on first access and never reloaded,
        ''' so races added later are not seen until the process restarts.
        ''' </summary>
        Private Shared _DicRefRaceEvenement As RacePresenteDictionary

        Private Shared ReadOnly Property Dictionary() As RacePresenteDictionary
            Get
                If _DicRefRaceEvenement Is Nothing Then _DicRefRaceEvenement = RacePresenteDictionary.Load()
                Return _DicRefRaceEvenement
            End Get
        End Property

        ''' <summary>Retourne la race présentée qui correspond au code spécifié</summary>
        Public Shared Function GetRacePresente(ByVal code As String) As Race
            ' A Nothing code throws ArgumentNullException from Dictionary.ContainsKey.
            If Not Dictionary.ContainsKey(code) Then
                Return Nothing
            Else
                Return DirectCast(Dictionary.Item(code), Race)
            End If
        End Function

        ''' <summary>Vrai s'il existe une race présentée pour ce code</summary>
        Public Shared Function RacePresenteExists(ByVal code As String) As Boolean
            Return Dictionary.ContainsKey(code)
        End Function
#End Region '"Races autorisées"

#Region " Aide à la gestion d'un nouveau Groupe de races "
        ''' <summary>Crée un groupe 'tous groupes/toutes races'</summary>
        Public Shared Function AllGroup(ByVal evt As Evenement) As Groupe
            ' Unlike the loads, a missing event yields Nothing rather than an exception.
            If evt Is Nothing Then
                Return Nothing
            Else
                ' No race is set, so CodeRace is empty for this group.
                Dim grp As New Groupe() With { _
                    .CodeEvenement = evt.IdEvenement, _
                    .Titre = "[Tous les groupes et races]", _
                    .Ordre = 0}
                grp.SetAsGroupAll()
                Return grp
            End If
        End Function
#End Region '"Aide à la gestion d'un nouveau Groupe de races "

        ''' <summary>Dictionnaire des races pouvant être présentées</summary>
        <Serializable()> _
        Private NotInheritable Class RacePresenteDictionary
            Inherits Dictionary(Of String, Race)

#Region " Constructeurs "
            ''' <summary>Constructeur usuel d'une instance vierge</summary>
            ''' <remarks>Utilisé pour la déserialisation (binaire, ...)</remarks>
            Private Sub New()
                MyBase.New()
            End Sub

            ''' <summary>Constructeur usuel à partir d'un résultat de requête LINQ</summary>
            Public Sub New(ByVal queryResult As IEnumerable(Of Race))
                MyBase.New()
                For Each item As Race In queryResult
                    ' Dictionary.Add throws ArgumentException on a duplicate CodeRace, so each
                    ' code must appear only once in the source.
                    MyBase.Add(item.CodeRace, item)
                Next
            End Sub
#End Region '"Constructeurs"

#Region " Serialization "
            ''' <summary>Constructeur normalement non accessible utilisé pour la déserialisation binaire</summary>
            Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                MyBase.New(info, context) ' Mandatory
            End Sub

            <Security.SecurityCritical()> _
            Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context) ' Mandatory
            End Sub
#End Region '"Serialization"

#Region " Nouvelles instances "
            ''' <summary>Crée une nouvelle instance renseignée avec les races connues</summary>
            Public Shared Function Load() As RacePresenteDictionary
                Dim col As RaceCollection = RaceCollection.Load()
                ' "xx" is added here, so RaceCollection.Load must not already return a race with
                ' that code, or the constructor throws.
                col.Add(New Race("xx", "[Races multiples]"))
                Return New RacePresenteDictionary(col)
            End Function
#End Region '"Nouvelles instances"

        End Class
#End Region '"Méthodes partagées"

    End Class

    ''' <summary>Collection des groupes de race à présenter à une manifestation</summary>
    <Serializable()> _
    Public NotInheritable Class GroupeCollection
        Inherits BaseEdeUpdatableDataEntityCollection(Of Groupe)

#Region " Constructeurs "
        ''' <summary>Constructeur usuel d'une instance vierge</summary>
        ''' <remarks>Utilisé pour la déserialisation (binaire, ...)</remarks>
        Private Sub New()
            MyBase.New()
        End Sub
#End Region '"Constructeurs"

#Region " Serialization "
        ''' <summary>Constructeur normalement non accessible utilisé pour la déserialisation binaire</summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context) ' Mandatory
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context) ' Mandatory
        End Sub
#End Region '"Serialization"

#Region " Méthodes "

        Public Overrides Sub MoveItem(ByVal item As Groupe, ByVal direction As GallaTor.Objets.Core.CollectionItemMovingDirection)
            MyBase.MoveItem(item, direction)
            ' Every move rewrites Ordre for the whole collection and saves it.
            Renumeroter()
        End Sub

        Public Sub Renumeroter()
            Dim updatedGrps As New GroupeCollection

            ' Ordre becomes the 1-based position. With three groups, moving the last one up gives
            ' Ordre 1, 2 and 3 in the new order.
            For i As Integer = 0 To Me.Items.Count - 1
                Me.Items(i).Ordre = i + 1
                updatedGrps.Add(Me.Items(i))
            Next

            ' The save covers every item, including those whose Ordre did not change.
            updatedGrps.SaveToDatabase()
        End Sub


#End Region 'Méthodes

#Region " Nouvelles instances "
        ''' <summary>Crée une nouvelle instance de liste des groupes vierge</summary>
        Public Shared Shadows Function NewInstance() As GroupeCollection
            Return New GroupeCollection()
        End Function

        ''' <summary>Crée une nouvelle instance de GroupeCollection à partir d'un résultat de requête LINQ</summary>
        Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of Groupe)) As GroupeCollection
            Dim col As GroupeCollection = NewInstance()
            col.InitializeCollection(queryResult)
            Return col
        End Function
#End Region '"Nouvelles instances"

#Region " Chargements "
#Region " Méthodes avec passage d'une instance déjà existante de l'évènement "
        ''' <summary>Charge tous les groupes de races d'une manifestation</summary>
        ''' <param name="evt">Evènement</param>
        ''' <returns>Liste des groupes de races de l'évènement donné</returns>
        Public Shared Shadows Function Load(ByVal evt As Evenement) As GroupeCollection
            Return InternalLoad(evt, False, Nothing)
        End Function

        ''' <summary>Charge tous les groupes de races d'une manifestation</summary>
        ''' <param name="evt">Evènement</param>
        ''' <param name="handler">Gestionnaire pour la gestion des évènements de (dé)sérialisation</param>
        ''' <returns>Liste des groupes de races de l'évènement donné</returns>
        Public Shared Shadows Function Load( _
            ByVal evt As Evenement, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As GroupeCollection

            Return InternalLoad(evt, False, handler)
        End Function

        ''' <summary>Charge tous les groupes de races d'une manifestation</summary>
        ''' <param name="evt">Evènement</param>
        ''' <param name="withAllGroup">True s'il faut aussi 'inventer' un groupe 'Tous groupes/toutes races'</param>
        ''' <returns>Liste des groupes de races de l'évènement donné</returns>
        Public Shared Shadows Function Load(ByVal evt As Evenement, ByVal withAllGroup As Boolean) As GroupeCollection
            Return InternalLoad(evt, withAllGroup, Nothing)
        End Function

        ''' <summary>Charge tous les groupes de races d'une manifestation</summary>
        ''' <param name="evt">Evènement</param>
        ''' <param name="withAllGroup">True s'il faut aussi 'inventer' un groupe 'Tous groupes/toutes races'</param>
        ''' <param name="handler">Gestionnaire pour la gestion des évènements de (dé)sérialisation</param>
        ''' <returns>Liste des groupes de races de l'évènement donné</returns>
        Public Shared Shadows Function Load( _
            ByVal evt As Evenement, _
            ByVal withAllGroup As Boolean, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As GroupeCollection

            Return InternalLoad(evt, withAllGroup, handler)
        End Function
#End Region '"Méthodes avec passage d'une instance déjà existante de l'évènement"

#Region "Implémentation + Retour"
        Private Shared Function InternalLoad( _
            ByVal evt As Evenement, _
            ByVal withAllGroup As Boolean, _
            ByVal handler As EventHandler(Of GallaTor.Data.DataProcessingEventArgs)) _
            As GroupeCollection

            If evt Is Nothing Then Throw New ArgumentNullException("evt")

            Dim objDataWorker As EdeDataWorker = EdeDataWorker.NewInstance()
            Dim col As GroupeCollection = NewInstance()
            ConnectDataProcessingEvents(col, objDataWorker, handler)
            Dim dt As DataTable = objDataWorker.GetDataTable(handler, _
                                                             CommandType.StoredProcedure, _
                                                             "ede.sp_getcol_MANELV_GROUPE_Event", _
                                                             New SqlParameter("@CdEvenement", evt.IdEvenement))
            ' With no table, Nothing is returned even when withAllGroup is True.
            If dt Is Nothing Then
                col = Nothing
            Else
                ' The pseudo group exists only in memory. It is added before the database rows,
                ' and only when the table was read.
                If withAllGroup Then
                    Dim grp As Groupe = Groupe.AllGroup(evt)
                    col.Add(grp)
                End If
                col.Fill(False, dt) ' On tient compte du tri à la lecture
            End If
            DisconnectDataProcessingEvents(col, objDataWorker, handler)
            Return col
        End Function
#End Region '"Implémentation + Retour"
#End Region '"Chargements"

    End Class

End Namespace
