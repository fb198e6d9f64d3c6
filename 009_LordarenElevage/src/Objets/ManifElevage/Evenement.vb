' Holds one breeding event (year, title, date) keyed by an integer database id. It is filled from
' a DataRow read by stored procedure, from the fast serializer, or through property setters that
' raise change notifications. Saving goes through a single action procedure whose mode selects
' insert or update, and an insert reads back the generated id. Participation criteria are loaded
' lazily on first access to Criteres. They are saved after the event on insert so they can receive
' its new id, saved before it on modify, and deleted before the event itself is deleted.
#Region "Imports"
Imports Lordaren.Elevage.Data
Imports GallaTor.UI.Core
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Data.SqlServer
Imports Microsoft.Data.SqlClient
Imports System.Runtime.Serialization
Imports System.Security
#End Region

Namespace Objets.ManifElevage

    ''' <summary>
    ''' Evènement d'élevage
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class Evenement
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of Evenement)

        ''' <summary>
        ''' Constructeur d'un objet vide
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Constructeur d'un objet à partir d'un objet DataRow
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            ' Passes the row and its position to the base constructor; Load always passes position
            ' 1.
            MyBase.New(dRow, rowPosition)

        End Sub

        ''' <summary>
        ''' Constructeur utilisé lors de la désérialisation. Utilise
        ''' le constructeur de la classe de base
        ''' </summary>
        ''' <param name="info">Information de sérialisation</param>
        ''' <param name="context">Contexte de sérialisation</param>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.New(info, context)

        End Sub

#Region "Serialisation"
        ''' <summary>
        ''' Sérialisation des champs
        ''' </summary>
        ''' <param name="info">Serialization Info</param>
        ''' <param name="context">Streaming context</param>
        <SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            MyBase.GetObjectData(info, context)

        End Sub

        ''' <summary>
        ''' Sérialisation des données spécifiques
        ''' </summary>
        ''' <param name="writer">Sérialisation writer</param>
        ''' <param name="context">Contexte de sérialisation</param>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)

            If writer Is Nothing Then
                Throw New ArgumentNullException("writer")
            End If

            MyBase.InternalSerializeOwnedData(writer, context)

            ' The write order (year as an object, then title, then date) must match the read order
            ' in InternalDeserializeOwnedData, or the stream is read back into the wrong fields.
            writer.WriteObject(_Annee)
            writer.WriteOptimized(_Titre)
            writer.WriteOptimized(_DateEvt)

        End Sub

        ''' <summary>
        ''' Désérialisation des données spécifiques
        ''' </summary>
        ''' <param name="reader">Serialization reader</param>
        ''' <param name="context">Contexte de sérialisation</param>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)

            If reader Is Nothing Then
                Throw New ArgumentNullException("reader")
            End If

            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader
                ' Reads follow the write order exactly; the year comes back as an object and is
                ' cast to Annee. The criteria flag and list are not part of the stream, so a
                ' deserialized instance queries its criteria on first access.
                _Annee = CType(.ReadObject(), Annee)
                _Titre = .ReadOptimizedString
                _DateEvt = .ReadOptimizedDateTime
            End With

        End Sub
#End Region

#Region "Implémentation ICopyable"

        Public Shadows Function Copy() As Evenement Implements ICopyable(Of Evenement).Copy
            ' Shadows the base Copy so callers get a typed Evenement; the copy itself comes from
            ' the base CopyCore.
            Return CType(Me.CopyCore, Evenement)
        End Function

#End Region

#Region "Propriétés d'objet DataRow, de clé primaire et de position dans la DataTable"
        ''' <summary>
        ''' Récupère le DatRow associé à la clé primaire dans la base
        ''' </summary>
        Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
            Get
                ' Reloading re-reads the row for the current IdEvenement through the same
                ' procedure that Load uses.
                Return Evenement.ReadData(Me.IdEvenement)
            End Get
        End Property

        ''' <summary>
        ''' Remplit l'entité à partir du DataRow passé
        ''' </summary>
        ''' <param name="dRow">Row à partir duquel remplir l'entité</param>
        ''' <param name="rowPosition">Position du rowdans la table</param>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

            If dRow Is Nothing Then
                Throw New ArgumentNullException("dRow")
            End If

            ' The IdEvenement column becomes the primary key; CInt throws if the column holds
            ' DBNull.
            Me.SetObjectDatabasePrimaryKeyValue(CInt(dRow("IdEvenement")))
            ' The raw CdAnnee value is converted to a string and parsed by the Annee constructor.
            _Annee = New Annee(dRow("CdAnnee").ToString)
            _Titre = dRow("Titre").ToString
            ' CDate keeps the time part from the database; only the DateManifestation getter
            ' strips it.
            _DateEvt = CDate(dRow("DateEvt"))

            ' Clearing the flag makes the next read of Criteres query again, so a refilled or
            ' reloaded entity does not keep criteria from its previous state.
            _Loaded_Criteres = False

        End Sub
#End Region

#Region "Gestion des mises à jour en base"
        ''' <summary>
        ''' Enregistrement par ede.Action_MANELV_EVENTS ; une insertion relit l'IdEvenement créé
        ''' </summary>
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' @IdEvenement is InputOutput: on insert it is sent as DBNull so the procedure can
            ' return the generated id; in any other mode it carries the current id.
            Dim pIdEvenement As New SqlParameter("@IdEvenement", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdEvenement))}
            ' The year is sent in its two-digit notation and the title as varchar(60). The
            ' procedure's result is handed to ProcessEntityWithUpdateResults, which decides
            ' whether the save counts as successful.
            Dim ok As Boolean = ProcessEntityWithUpdateResults(ExecuteNonQuery(CommandType.StoredProcedure, "ede.Action_MANELV_EVENTS",
                New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
                pIdEvenement,
                New SqlParameter("@CdAnnee", SqlDbType.Char, 2) With {.Value = FillParameter(_Annee.Notation2Chiffres)},
                New SqlParameter("@Titre", SqlDbType.VarChar, 60) With {.Value = FillParameter(_Titre)},
                New SqlParameter("@DateEvt", SqlDbType.DateTime) With {.Value = FillParameter(_DateEvt)}))
            ' The returned id is stored only after a successful insert. For example, if the
            ' procedure sets @IdEvenement to 42, IdEvenement then returns 42, and
            ' DependanceUpdateAfterAdding stamps 42 onto each criterion.
            If ok AndAlso mode = ModeInsert Then Me.SetObjectDatabasePrimaryKeyValue(CInt(pIdEvenement.Value))
            Return ok
        End Function

        ''' <summary>
        ''' Mise à jour de l'objet lui-même s'il est nouveau
        ''' </summary>
        ''' <returns>True si tout se passe bien</returns>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean

            ' Each criterion not marked deleted gets the event's id and is saved on its own. The
            ' first failure returns False at once, leaving the remaining criteria unsaved and
            ' skipping the base step.
            For Each crit As CritereParticipation In Me.Criteres
                If crit.DataState <> DataState.Deleted Then
                    crit.CodeEvenement = Me.IdEvenement
                    If Not crit.SaveToDatabase() Then
                        Return False
                    End If
                End If
            Next

            Return MyBase.DependanceUpdateAfterAdding()

        End Function

        ''' <summary>
        ''' Mise à jour des objets dépendants de l'objet lui-même avant qu'il soit mis à jour
        ''' </summary>
        ''' <returns>True si tout se passe bien</returns>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
            ' Testing the loaded flag first means unloaded criteria, which cannot have pending
            ' changes, are not fetched from the database just to be checked.
            If Me._Loaded_Criteres _
            AndAlso Not Me.Criteres Is Nothing _
            AndAlso Me.Criteres.IsDirty _
            AndAlso Not Me.Criteres.SaveToDatabase() Then
                Return False
            End If

            Return MyBase.DependanceUpdateBeforeModifying()
        End Function

        ''' <summary>
        ''' Mise à jour des objets dépendants de l'objet lui-même avant qu'il soit supprimé
        ''' </summary>
        ''' <returns>True si tout se passe bien</returns>
        Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean

            ' This check does not test the loaded flag, so reading Criteres here loads the
            ' criteria from the database if they were not loaded yet.
            If Not Me.Criteres Is Nothing _
            AndAlso Me.Criteres.IsDirty _
            AndAlso Not Me.Criteres.SaveToDatabase() Then
                Return False
            End If

            Return MyBase.DependanceUpdateBeforeDeleting()

        End Function
#End Region

#Region "Validation"
        Protected Overrides Sub OnValidating(ByVal e As GallaTor.Objets.Core.ValidatingEventArgs)

            ' The base validation runs first; the checks below stop at the first missing field, so
            ' the user sees one warning at a time, in the order title, date, year.
            MyBase.OnValidating(e)

            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If

            If String.IsNullOrEmpty(_Titre) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                            "Le titre de la manifestation est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            ' Date.MinValue is the default of an unset Date field, so it is treated as "no date
            ' entered".
            If _DateEvt = Date.MinValue Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                            "La date de la manifestation est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

            If _Annee Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                                            "L'année de la manifestation est obligatoire !")
                e.Validated = False
                Exit Sub
            End If

        End Sub
#End Region

#Region "Suppression de l'objet"
        Public Overrides Function Delete() As Boolean

            ' Suppression des critères
            For Each crit As CritereParticipation In Me.Criteres
                ' Each criterion is deleted before the event. The first failure returns False
                ' without calling the base Delete, so the event itself is not deleted.
                If Not crit.Delete() Then
                    Return False
                End If
            Next

            Return MyBase.Delete()

        End Function
#End Region

#Region "Propriétés"
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                ' The business identity is the numeric id formatted as an invariant-culture
                ' string.
                Return Me.IdEvenement.ToNumberInvariantString()
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Manifestation d'élevage"
            End Get
        End Property

        Public ReadOnly Property IdEvenement() As Integer
            Get
                Return CInt(MyBase.DatabasePrimaryKeyValue)
            End Get
        End Property

        Private _Annee As Annee
        Public Property Annee() As Annee
            Get
                Return _Annee
            End Get
            Set(ByVal Value As Annee)
                ' Notifications are raised only when the value actually changes; Object.Equals
                ' also handles Nothing on either side.
                If Not Object.Equals(_Annee, Value) Then
                    MyBase.OnPropertyChanging("Annee")
                    _Annee = Value
                    MyBase.OnPropertyChanged("Annee")
                End If
            End Set
        End Property

        Private _Titre As String
        Public Property Titre() As String
            Get
                Return _Titre
            End Get
            Set(ByVal Value As String)
                If Not Object.Equals(_Titre, Value) Then
                    MyBase.OnPropertyChanging("Titre")
                    _Titre = Value
                    MyBase.OnPropertyChanged("Titre")
                End If
            End Set
        End Property

        Private _DateEvt As Date
        Public Property DateManifestation() As Date
            Get
                ' The getter exposes only the date part. A value read from the database with a
                ' time of 14:30 is still held in full but is returned as midnight of the same day.
                Return _DateEvt.Date
            End Get
            Set(ByVal Value As Date)
                ' The comparison uses date parts only, so changing just the time raises no
                ' notification and stores nothing. An accepted value is truncated to midnight
                ' before it is stored.
                If Not Object.Equals(_DateEvt.Date, Value.Date) Then
                    MyBase.OnPropertyChanging("DateManifestation")
                    _DateEvt = Value.Date
                    MyBase.OnPropertyChanged("DateManifestation")
                End If
            End Set
        End Property

        Private _Loaded_Criteres As Boolean
        Private _Criteres As CritereParticipationCollection
        Public ReadOnly Property Criteres() As CritereParticipationCollection
            Get
                ' Every read goes through LoadCriteres, which queries only while the loaded flag
                ' is False.
                LoadCriteres()
                Return _Criteres
            End Get
        End Property

        Public ReadOnly Property NombreCriteres() As Integer
            Get
                ' A collection that loaded as Nothing is reported as zero criteria.
                If Me.Criteres Is Nothing Then
                    Return 0
                Else
                    Return Me.Criteres.Count
                End If
            End Get
        End Property

        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' The result is not cached; each read runs a query.
                Return IsUsed(Me)
            End Get
        End Property
#End Region

#Region "Chargement des objets liés"
        Private Sub LoadCriteres()

            ' The flag is set even when Load returns Nothing, so an empty result is not retried
            ' until FillEntityFromDataRow clears the flag.
            If _Loaded_Criteres Then Return

            _Criteres = CritereParticipationCollection.Load(Me)
            _Loaded_Criteres = True

        End Sub
#End Region

#Region "Lecture des données dans le DataWorker"
        Private Shared Function ReadData(ByVal idEvenement As Integer) As DataRow

            ' Each call creates a new data worker. Load treats a Nothing row as "no event with
            ' this id".
            Return EdeDataWorker.NewInstance _
                        .GetDataRow(CommandType.StoredProcedure, _
                                    "ede.sp_get_MANELV_EVENTS_Id", _
                                    New SqlParameter("@IdEvenement", idEvenement))

        End Function
#End Region

#Region "Shared Factories"
        Public Shared Function Load(ByVal idEvenement As Integer) As Evenement

            Dim dRow As DataRow = Evenement.ReadData(idEvenement)

            ' A missing event yields Nothing rather than an exception.
            If dRow Is Nothing Then Return Nothing

            Return New Evenement(dRow, 1)

        End Function
#End Region

#Region "Shared Validators"
        ''' <summary>
        ''' Teste si l'événement passé est déjà utilisé ou pas
        ''' </summary>
        ''' <returns>True si utilisé, False sinon</returns>
        Public Shared Function IsUsed(ByVal even As Evenement) As Boolean

            If even Is Nothing Then
                Throw New ArgumentNullException("even")
            End If

            ' The procedure's scalar is converted with CInt; any count above zero means the event
            ' is referenced elsewhere.
            Return CInt(EdeDataWorker.NewInstance _
                        .ExecuteScalar(CommandType.StoredProcedure, _
                                        "ede.sp_getused_MANELV_EVENTS", _
                                        New SqlParameter("@IdEvenement", even.IdEvenement))) > 0

        End Function
#End Region

    End Class

End Namespace
