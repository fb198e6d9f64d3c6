' Represents one EquarissageEtablissement reference record and keeps it in step with the database.
' A row is mapped into fields by FillEntityFromDataRow. OnValidating checks the fields before
' InternalSaveEntityToDatabase sends them all to one stored procedure. The attached documents and
' communes are loaded lazily and saved around the parent's own save. A shared dictionary of every
' establishment, keyed by identifier, answers lookups; it is rebuilt on first use after each
' successful save clears it.
Option Explicit On
Option Infer Off
Option Strict On


Imports GallaTor
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.InterServices.Objets

Imports System.Data
Imports System.Data.Common
Imports Microsoft.Data.SqlClient

Namespace Elevage.Objets.References
#Region "Class EquarissageEtablissement"

    ''' <summary>
    ''' Serializable entity whose identity is the database primary key value, set either by the
    ''' public constructor or from the IdEtabEquarissage column; change tracking and the save
    ''' workflow come from EdeUpdatableDataEntity.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class EquarissageEtablissement
        Inherits EdeUpdatableDataEntity
        Implements ICopyable(Of EquarissageEtablissement)

        '--------------------------------------------------------------------------------------------------
        ' Champs privés concernant la classe
        '--------------------------------------------------------------------------------------------------
        Private _NumCheptel As IdentifiantCheptel
        ''' <summary>
        ''' Date.MinValue means the start date was never set, and OnValidating rejects that value.
        ''' </summary>
        Private _DtDebutActivite As Date
        ''' <summary>
        ''' Date.MinValue stands for an open-ended activity, which is what a null DtFinActivite
        ''' column becomes when loaded.
        ''' </summary>
        Private _DtFinActivite As Date
        ''' <summary>
        ''' These string fields come back as String.Empty when their column is null; on a new entity
        ''' they stay Nothing until set.
        ''' </summary>
        Private _NumServeurVocal As String
        Private _NumAssistance As String
        Private _SiteWeb As String
        Private _NomResponsable As String
        Private _TelResponsable As String
        Private _MailResponsable As String
        Private _Notes As String
        Private _NomEtablissement As String

        ' Documents rattachés
        Private _Loaded_Documents As Boolean
        ''' <summary>
        ''' Only meaningful once _Loaded_Documents is True; until then the Documents property fills
        ''' it on first read.
        ''' </summary>
        Private _Documents As EquarissageDocumentCollection

        ' Communes rattachées
        Private _Loaded_Communes As Boolean
        ''' <summary>
        ''' Filled on first read of Communes, guarded by _Loaded_Communes in the same way as the
        ''' documents.
        ''' </summary>
        Private _Communes As EquarissageCommuneCollection

        ''' <summary>
        ''' Shared by every instance. It stays Nothing until the Dictionary property first builds
        ''' it, and it goes back to Nothing after any successful save.
        ''' </summary>
        Private Shared _DicEtablissementEquarissage As EquarissageEtablissementDictionary


        '--------------------------------------------------------------------------------------------------
        ' Implémentation des constructeurs
        '--------------------------------------------------------------------------------------------------
        Public Sub New(ByVal idEtabEquarissage As String)

            ' Both Nothing and "" are rejected, so a new entity always carries a non-empty key;
            ' every other field keeps its default until set.
            If String.IsNullOrEmpty(idEtabEquarissage) Then Throw New ArgumentException("L'identifiant de l'établissement d'équarissage ne peut être vide.")
            ' The key is the only state set here, so dates stay at Date.MinValue and NumeroCheptel
            ' stays Nothing, which OnValidating will refuse until they are filled.
            SetObjectDatabasePrimaryKeyValue(idEtabEquarissage)

        End Sub

        ''' <summary>
        ''' Row-based construction is left entirely to the base class, which receives the row and
        ''' its position.
        ''' </summary>
        Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
        End Sub

#Region "Implémentation de la sérialisation"
        ''' <summary>
        ''' Standard ISerializable constructor; all owned state is handled by the base and the
        ''' FastSerializer overrides below.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        ''' <summary>
        ''' Adds nothing of its own; kept so the override chain reaches the base implementation.
        ''' </summary>
        <Security.SecurityCritical>
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Write order here is a contract with InternalDeserializeOwnedData: any field added,
        ''' removed or moved must change both methods identically, or every later value is read into
        ''' the wrong field.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)

            ' Information de l'établissement'
            writer.WriteObject(_NumCheptel)
            ' Dates are written even when they are Date.MinValue, so the unset and open-ended
            ' markers survive a round trip.
            writer.WriteOptimized(_DtDebutActivite)
            writer.WriteOptimized(_DtFinActivite)
            writer.WriteOptimized(_NumServeurVocal)
            writer.WriteOptimized(_NumAssistance)
            writer.WriteOptimized(_SiteWeb)
            writer.WriteOptimized(_NomResponsable)
            writer.WriteOptimized(_TelResponsable)
            writer.WriteOptimized(_MailResponsable)
            writer.WriteOptimized(_Notes)
            writer.WriteOptimized(_NomEtablissement)

            ' Documents
            writer.Write(_Loaded_Documents)
            ' The collection is written whether or not it was loaded, and the flag written just
            ' before it tells the reader whether the value is meaningful.
            writer.WriteObject(_Documents)

            ' Communes
            writer.Write(_Loaded_Communes)
            writer.WriteObject(_Communes)

        End Sub

        ''' <summary>
        ''' Reads the fields back in exactly the order InternalSerializeOwnedData wrote them, after
        ''' the base class has consumed its own part.
        ''' </summary>
        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As FastSerializer.SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)

            With reader

                ' Information de l'établissement'
                _NumCheptel = CType(.ReadObject(), IdentifiantCheptel)
                ' Both dates are read as optimized DateTimes to match the WriteOptimized calls for
                ' the Date fields.
                _DtDebutActivite = .ReadOptimizedDateTime
                _DtFinActivite = .ReadOptimizedDateTime
                _NumServeurVocal = .ReadOptimizedString()
                _NumAssistance = .ReadOptimizedString()
                _SiteWeb = .ReadOptimizedString()
                _NomResponsable = .ReadOptimizedString()
                _TelResponsable = .ReadOptimizedString()
                _MailResponsable = .ReadOptimizedString()
                _Notes = .ReadOptimizedString()
                _NomEtablissement = .ReadOptimizedString()

                ' Documents
                _Loaded_Documents = .ReadBoolean
                ' When the flag just read is False, this value is ignored in practice, because the
                ' first read of Documents reloads from the database.
                _Documents = CType(.ReadObject(), EquarissageDocumentCollection)

                ' Communes
                _Loaded_Communes = .ReadBoolean
                _Communes = CType(.ReadObject(), EquarissageCommuneCollection)

            End With

        End Sub
#End Region

#Region "Implémentation de l'interface ICopyable"
        ''' <summary>
        ''' Typed wrapper over CopyCore; the cast succeeds only as long as CopyCore returns an
        ''' instance of this same class.
        ''' </summary>
        Public Shadows Function Copy() As EquarissageEtablissement Implements ICopyable(Of EquarissageEtablissement).Copy
            Return CType(MyBase.CopyCore(), EquarissageEtablissement)
        End Function
#End Region

        '--------------------------------------------------------------------------------------------------
        ' Implémentation des propriétés
        '--------------------------------------------------------------------------------------------------

        Protected Overrides ReadOnly Property ReloadDataRow() As DataRow
            Get
                ' Re-reads the current row by identifier through the same stored procedure that
                ' ReadData uses.
                Return ReadData(IdEtablissementEquarissage)
            End Get
        End Property

        '--------------------------------------------------------------------------------------------------
        ' Implémentation des méthodes
        '--------------------------------------------------------------------------------------------------
        Protected Overrides Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ' The one-character mode comes from the base save workflow and selects the action the
            ' stored procedure performs.
            Dim prm_mode As New SqlParameter("@MODE", SqlDbType.Char, 1)
            Dim result As QueryResult

            ' Autres champs'
            Dim prm_codeEtab As New SqlParameter("@IdEtabEquarissage", SqlDbType.VarChar, 10)
            Dim prm_cheptel As New SqlParameter("@CpCheptel", SqlDbType.Char, 2)
            Dim prm_code As New SqlParameter("@Cheptel", SqlDbType.Char, 8)
            Dim prm_dtdebut As New SqlParameter("@DtDebutActivite", SqlDbType.DateTime)
            Dim prm_dtfin As New SqlParameter("@DtFinActivite", SqlDbType.DateTime)
            Dim prm_svocal As New SqlParameter("@NumServeurVocal", SqlDbType.VarChar, 20)
            Dim prm_assist As New SqlParameter("@NumAssistance", SqlDbType.VarChar, 20)
            Dim prm_site As New SqlParameter("@SiteWeb", SqlDbType.VarChar, 100)
            Dim prm_resp As New SqlParameter("@NomResponsable", SqlDbType.VarChar, 100)
            Dim prm_telephone As New SqlParameter("@TelResponsable", SqlDbType.VarChar, 20)
            Dim prm_mail As New SqlParameter("@MailResponsable", SqlDbType.VarChar, 50)
            Dim prm_notes As New SqlParameter("@Notes", SqlDbType.VarChar, 1000)
            Dim prm_nomEtab As New SqlParameter("@NomEtablissement", SqlDbType.VarChar, 30)

            ' Remplissage des paramètres
            prm_mode.Value = FillParameter(mode)
            prm_codeEtab.Value = FillParameter(IdEtablissementEquarissage)
            ' NumeroCheptel is dereferenced without a check, which relies on OnValidating having
            ' already refused a Nothing value.
            prm_cheptel.Value = FillParameter(NumeroCheptel.CodePays)
            prm_code.Value = FillParameter(NumeroCheptel.Numero)
            prm_dtdebut.Value = FillParameter(DateDebutActivite)
            ' An open-ended establishment sends Date.MinValue here, so the FillParameter
            ' conversion decides how the missing end date reaches the database.
            prm_dtfin.Value = FillParameter(DateFinActivite)
            prm_svocal.Value = FillParameter(NumeroServeurVocal)
            prm_assist.Value = FillParameter(NumeroAssistance)
            prm_site.Value = FillParameter(SiteWeb)
            prm_resp.Value = FillParameter(NomResponsable)
            prm_telephone.Value = FillParameter(TelephoneResponsable)
            prm_mail.Value = FillParameter(MailResponsable)
            prm_notes.Value = FillParameter(Notes)
            prm_nomEtab.Value = FillParameter(NomEtablissement)

            ' Every field is sent on every save whatever the mode, so the procedure always
            ' receives the complete record.
            result = ExecuteNonQuery(CommandType.StoredProcedure, _
                                     "ref.Action_EQUA_ETABLISSEMENT", _
                                     prm_mode, _
                                     prm_codeEtab, _
                                     prm_cheptel, _
                                     prm_code, _
                                     prm_dtdebut, _
                                     prm_dtfin, _
                                     prm_svocal, _
                                     prm_assist, _
                                     prm_site, _
                                     prm_resp, _
                                     prm_telephone, _
                                     prm_mail, _
                                     prm_notes, _
                                     prm_nomEtab _
                                     )

            ' The cache is dropped only on success, so the next GetEtablissementEquarissage or
            ' EtablissementEquarissageExists call rebuilds it with the saved data. A failed save
            ' keeps the old cache.
            If result.Success Then
                ResetDictionary()
            End If
            ' The base class turns the query result into the Boolean outcome and the resulting
            ' data state.
            Return ProcessEntityWithUpdateResults(result)
        End Function

        ''' <summary>
        ''' Columns read without an IsNull check (IdEtabEquarissage, CpCheptel, Cheptel,
        ''' DtDebutActivite, NomEtablissement) are treated as mandatory. A DBNull in DtDebutActivite
        ''' would make CDate throw.
        ''' </summary>
        Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

            SetObjectDatabasePrimaryKeyValue(dRow.Item("IdEtabEquarissage").ToString)
            ' The herd identifier is rebuilt from two columns, a country code and a number, which
            ' InternalSaveEntityToDatabase splits back into @CpCheptel and @Cheptel.
            _NumCheptel = New IdentifiantCheptel(dRow.Item("CpCheptel").ToString, dRow.Item("Cheptel").ToString)
            _DtDebutActivite = CDate(dRow("DtDebutActivite"))
            ' A null end date becomes Date.MinValue, the same marker that OnValidating and the
            ' save path treat as no end date.
            _DtFinActivite = If(dRow.IsNull("DtFinActivite"), Date.MinValue, CDate(dRow("DtFinActivite")))
            _NumServeurVocal = If(dRow.IsNull("NumServeurVocal"), String.Empty, dRow.Item("NumServeurVocal").ToString)
            _NumAssistance = If(dRow.IsNull("NumAssistance"), String.Empty, dRow.Item("NumAssistance").ToString)
            _SiteWeb = If(dRow.IsNull("SiteWeb"), String.Empty, dRow.Item("SiteWeb").ToString)
            _NomResponsable = If(dRow.IsNull("NomResponsable"), String.Empty, dRow.Item("NomResponsable").ToString)
            _TelResponsable = If(dRow.IsNull("TelResponsable"), String.Empty, dRow.Item("TelResponsable").ToString)
            _MailResponsable = If(dRow.IsNull("MailResponsable"), String.Empty, dRow.Item("MailResponsable").ToString)
            _Notes = If(dRow.IsNull("Notes"), String.Empty, dRow.Item("Notes").ToString)
            _NomEtablissement = dRow("NomEtablissement").ToString

            ' Données non issues de la table
            _Loaded_Documents = False
            ' Resetting both flags after a (re)load makes the next read of Documents or Communes
            ' fetch the children again for the current data.
            _Loaded_Communes = False

        End Sub

        ''' <summary>
        ''' The checks form one ElseIf chain, so only the first failing rule shows a warning. The
        ''' database check EstIncoherent runs last and only when all local checks pass.
        ''' </summary>
        Protected Overrides Sub OnValidating(ByVal e As ValidatingEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnValidating(e)

            ' IdEtablissementEquarissage returns "N/A" when the key is Nothing, so this branch
            ' fires only for a key whose text is empty.
            If String.IsNullOrEmpty(IdEtablissementEquarissage) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                   "L'identifiant de l'établissement d'équarissage est obligatoire !")
                e.Validated = False
            ElseIf NumeroCheptel Is Nothing Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "Le numéro de cheptel de l'établissement d'équarissage est obligatoire !")
                e.Validated = False
            ElseIf DateDebutActivite = Date.MinValue Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "La date de début d'activité de l'établissement d'équarissage est obligatoire !")
                e.Validated = False
            ElseIf String.IsNullOrEmpty(NomEtablissement) Then
                UserMessage.MessageWarning(WarnTitleSaisieIncomplete, _
                    "L'identifiant de l'établissement d'équarissage est obligatoire !")
                e.Validated = False
            ElseIf DateFinActivite <> Date.MinValue AndAlso DateFinActivite < DateDebutActivite Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, _
                    "La date de fin d'activité ne peut être inférieure à la date de début d'activité")
                e.Validated = False
            ElseIf EstIncoherent(Me) Then
                UserMessage.MessageWarning(WarnTitleSaisieNonValide, _
                    "La période de validité de cet établissement d'équarissage est incompatible avec les communes ou les documents" & _
                    " qui lui sont rattachés !")
                e.Validated = False
            End If

        End Sub

        ''' <summary>
        ''' Runs after the insert. The loops read Documents and Communes, which triggers their lazy
        ''' load, and only children that are not Unchanged are saved.
        ''' </summary>
        Protected Overrides Function DependanceUpdateAfterAdding() As Boolean

            'Sauvegarde des documents
            For Each doc As EquarissageDocument In Documents
                If doc.DataState <> DataState.Unchanged Then
                    ' Each child is stamped with the parent identifier before saving, so children
                    ' created before the parent existed get attached to it.
                    doc.CodeEtablissementEquarissage = IdEtablissementEquarissage
                    ' The first failing child stops the whole step with False, and the remaining
                    ' children, including all communes, are left unsaved.
                    If Not doc.SaveToDatabase Then Return False
                End If
            Next

            'Sauvegarde des communes'
            For Each comm As EquarissageCommune In Communes
                If comm.DataState <> DataState.Unchanged Then
                    comm.CodeEtablissementEquarissage = IdEtablissementEquarissage
                    If Not comm.SaveToDatabase Then Return False
                End If
            Next

            ' Documents et communes OK
            Return MyBase.DependanceUpdateAfterAdding()

        End Function

        ''' <summary>
        ''' The flags are tested first, so collections never read are not fetched from the database
        ''' just to be saved. A collection that was loaded but is unchanged is skipped.
        ''' </summary>
        Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean

            ' Sauvegarde des documents
            If _Loaded_Documents AndAlso Documents IsNot Nothing AndAlso Documents.IsDirty AndAlso Not Documents.SaveToDatabase Then
                Return False

                ' Sauvegarde des communes
            ElseIf _Loaded_Communes AndAlso Communes IsNot Nothing AndAlso Communes.IsDirty AndAlso Not Communes.SaveToDatabase Then
                Return False

            End If
            Return MyBase.DependanceUpdateBeforeModifying()

        End Function

        ''' <summary>
        ''' Deletion is refused while the database reports any use of the establishment, before the
        ''' base delete runs.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            '----------------------------------------------------------------------------------
            ' On interdit la suppression d'un établissement s'il comporte des documents ou
            ' s'il est rattaché à des communes
            '----------------------------------------------------------------------------------
            If EstUtilise Then
                UserMessage.MessageCritical(WarnTitleSuppressionImpossible, _
                    "L'établissement d'équarissage '{0}' ne peut être supprimé car il comporte des documents ou il est rattaché à des communes !", IdEtablissementEquarissage)
                Return False
            End If

            Return MyBase.Delete()
        End Function

        '--------------------------------------------------------------------------------------------------
        ' Implémentation des propriétés
        '--------------------------------------------------------------------------------------------------
        Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
            Get
                Return IdEtablissementEquarissage
            End Get
        End Property

        Public Overrides ReadOnly Property TypeEntiteMetier() As String
            Get
                Return "Etablissement d'équarissage"
            End Get
        End Property

        Public ReadOnly Property IdEtablissementEquarissage() As String
            Get
                ' Never returns Nothing: an entity without a key reports "N/A", and the Contains
                ' checks below depend on this.
                Return If(DatabasePrimaryKeyValue IsNot Nothing, DatabasePrimaryKeyValue.ToString, "N/A")
            End Get
        End Property

        Public Property NumeroCheptel() As IdentifiantCheptel
            Get
                Return _NumCheptel
            End Get
            Set(ByVal value As IdentifiantCheptel)
                ' The notifications also name Cheptel and LibelleNumeroCheptel, because both are
                ' computed from _NumCheptel.
                If Not Object.Equals(_NumCheptel, value) Then
                    OnPropertyChanging("NumeroCheptel", "Cheptel", "LibelleNumeroCheptel")
                    _NumCheptel = value
                    OnPropertyChanged("NumeroCheptel", "Cheptel", "LibelleNumeroCheptel")
                End If
            End Set
        End Property

        Public ReadOnly Property LibelleNumeroCheptel() As String
            Get
                Return If(_NumCheptel IsNot Nothing, _NumCheptel.IdentifiantTiersFormatted, String.Empty)
            End Get
        End Property

        Public ReadOnly Property Cheptel() As Cheptel
            Get
                ' Cheptel.Load is called on every read, because the result is not cached by this
                ' class.
                Return If(_NumCheptel Is Nothing, Nothing, Cheptel.Load(_NumCheptel))
            End Get
        End Property

        Public Property DateDebutActivite() As Date
            Get
                Return _DtDebutActivite
            End Get
            Set(ByVal value As Date)
                ' Object.Equals compares the boxed dates by value, so assigning the same date
                ' raises no change notifications.
                If Not Object.Equals(_DtDebutActivite, value) Then
                    OnPropertyChanging("DateDebutActivite")
                    _DtDebutActivite = value
                    OnPropertyChanged("DateDebutActivite")
                End If
            End Set
        End Property

        Public Property DateFinActivite() As Date
            Get
                Return _DtFinActivite
            End Get
            Set(ByVal value As Date)
                If Not Object.Equals(_DtFinActivite, value) Then
                    OnPropertyChanging("DateFinActivite")
                    _DtFinActivite = value
                    OnPropertyChanged("DateFinActivite")
                End If
            End Set
        End Property

        Public Property NumeroServeurVocal() As String
            Get
                Return _NumServeurVocal
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_NumServeurVocal, value) Then
                    OnPropertyChanging("NumeroServeurVocal")
                    _NumServeurVocal = value
                    OnPropertyChanged("NumeroServeurVocal")
                End If
            End Set
        End Property

        Public Property NumeroAssistance() As String
            Get
                Return _NumAssistance
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_NumAssistance, value) Then
                    OnPropertyChanging("NumeroAssistance")
                    _NumAssistance = value
                    OnPropertyChanged("NumeroAssistance")
                End If
            End Set
        End Property

        Public Property SiteWeb() As String
            Get
                Return _SiteWeb
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_SiteWeb, value) Then
                    ' LienHttpSiteWeb is notified too, since it is derived from the same field.
                    OnPropertyChanging("SiteWeb", "LienHttpSiteWeb")
                    _SiteWeb = value
                    OnPropertyChanged("SiteWeb", "LienHttpSiteWeb")
                End If
            End Set
        End Property

        Public ReadOnly Property LienHttpSiteWeb() As Uri
            Get
                If String.IsNullOrEmpty(_SiteWeb) Then Return Nothing
                Dim lien As Uri = Nothing
                If Uri.TryCreate(_SiteWeb, UriKind.Absolute, lien) Then Return lien
                Uri.TryCreate("http://" & _SiteWeb, UriKind.Absolute, lien)
                ' If the prefixed attempt also fails, TryCreate leaves lien as Nothing, so
                ' unparseable text yields Nothing rather than an exception.
                Return lien
            End Get
        End Property

        Public Property NomResponsable() As String
            Get
                Return _NomResponsable
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_NomResponsable, value) Then
                    OnPropertyChanging("NomResponsable")
                    _NomResponsable = value
                    OnPropertyChanged("NomResponsable")
                End If
            End Set
        End Property

        Public Property TelephoneResponsable() As String
            Get
                Return _TelResponsable
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_TelResponsable, value) Then
                    OnPropertyChanging("TelephoneResponsable")
                    _TelResponsable = value
                    OnPropertyChanged("TelephoneResponsable")
                End If
            End Set
        End Property

        Public Property MailResponsable() As String
            Get
                Return _MailResponsable
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_MailResponsable, value) Then
                    ' LienMailResponsable is listed as well, because it is built from this
                    ' address.
                    OnPropertyChanging("MailResponsable", "LienMailResponsable")
                    _MailResponsable = value
                    OnPropertyChanged("MailResponsable", "LienMailResponsable")
                End If
            End Set
        End Property

        Public ReadOnly Property LienMailResponsable() As Uri
            Get
                ' Empty or Nothing gives Nothing; otherwise the address is prefixed with "mailto:"
                ' and passed to the Uri constructor.
                Return If(String.IsNullOrEmpty(_MailResponsable), Nothing, New Uri("mailto:" & _MailResponsable))
            End Get
        End Property

        Public Property Notes() As String
            Get
                Return _Notes
            End Get
            Set(ByVal value As String)
                If Not Object.Equals(_Notes, value) Then
                    OnPropertyChanging("Notes")
                    _Notes = value
                    OnPropertyChanged("Notes")
                End If
            End Set
        End Property

        Public Property NomEtablissement() As String
            Get
                Return _NomEtablissement
            End Get
            Set(value As String)
                If Not Object.Equals(_NomEtablissement, value) Then
                    OnPropertyChanging("NomEtablissement")
                    _NomEtablissement = value
                    OnPropertyChanged("NomEtablissement")
                End If
            End Set
        End Property

        Public ReadOnly Property Documents() As EquarissageDocumentCollection
            Get
                ' The first read loads the collection, and later reads return the same instance
                ' until FillEntityFromDataRow or deserialization clears the flag.
                LoadDocuments()
                Return _Documents
            End Get
        End Property

        Public ReadOnly Property Communes() As EquarissageCommuneCollection
            Get
                LoadCommunes()
                Return _Communes
            End Get
        End Property

        Public ReadOnly Property EstUtilise() As Boolean
            Get
                ' Queries the database on every read, because the result is not cached.
                Return IsUsed(Me)
            End Get
        End Property

        Public ReadOnly Property EstAtemax As Boolean
            Get
                ' String.Contains is case-sensitive and ordinal, so only the exact uppercase text
                ' matches.
                Return IdEtablissementEquarissage.Contains("ATEMAX")
            End Get
        End Property

        Public ReadOnly Property EstSifdda As Boolean
            Get
                Return IdEtablissementEquarissage.Contains("SIFDDA")
            End Get
        End Property
        '--------------------------------------------------------------------------------------------------
        ' Implémentation des méthodes
        '--------------------------------------------------------------------------------------------------

#Region "Procedures partagées privées"

        ''' <summary>
        ''' Loads at most once per flag reset. A later change in the database is not seen until the
        ''' entity is reloaded.
        ''' </summary>
        Private Sub LoadDocuments()
            If Not _Loaded_Documents Then
                _Documents = EquarissageDocumentCollection.Load(Me)
                _Loaded_Documents = True
            End If
        End Sub

        Private Sub LoadCommunes()
            If Not _Loaded_Communes Then
                _Communes = EquarissageCommuneCollection.Load(Me)
                _Loaded_Communes = True
            End If
        End Sub


        ''' <summary>
        ''' Returns the single row for one identifier; it is used by ReloadDataRow to refresh the
        ''' entity.
        ''' </summary>
        Private Shared Function ReadData(ByVal idEtab As String) As DataRow

            Return EdeDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
                                                        "ref.sp_get_EQUA_ETABLISSEMENT_Id", _
                                                        New SqlParameter("@IdEtabEquarissage", idEtab))
        End Function
#End Region

#Region "Accesseurs à la base de données"
        Public Shared Function IsUsed(ByVal etab As EquarissageEtablissement) As Boolean
            If etab Is Nothing Then Throw New ArgumentNullException("etab")

            ' The procedure's scalar is read as a count of uses, and any value above zero counts
            ' as used.
            Return CInt(EdeDataWorker.NewInstance.ExecuteScalar(CommandType.StoredProcedure, _
                                                                          "ref.sp_getUsed_EQUA_ETABLISSEMENT", _
                                                                          New SqlParameter("@CdEtabEquarissage", etab.IdEtablissementEquarissage))) > 0
        End Function

        ''' <summary>
        ''' The procedure's scalar is read as a count of conflicts between the given period and the
        ''' attached communes or documents, and any value above zero counts as incoherent.
        ''' </summary>
        Public Shared Function EstIncoherent(ByVal etab As EquarissageEtablissement) As Boolean
            If etab Is Nothing Then Throw New ArgumentNullException("etab")


            Dim prmCode As New SqlParameter("@IdEtabEquarissage", SqlDbType.VarChar, 10)
            Dim prmDtDebutActivite As New SqlParameter("@DtDebutActivite", SqlDbType.DateTime)
            Dim prmDtFinActivite As New SqlParameter("@DtFin", SqlDbType.DateTime)
            Dim edw As EdeDataWorker = EdeDataWorker.NewInstance

            ' Remplissage des paramètres
            prmCode.Value = SqlServerWorker.FillParameter(etab.IdEtablissementEquarissage)
            prmDtDebutActivite.Value = SqlServerWorker.FillParameter(etab.DateDebutActivite)
            ' The entity's own dates are sent rather than stored ones, so the check covers edits
            ' that have not been saved.
            prmDtFinActivite.Value = SqlServerWorker.FillParameter(etab.DateFinActivite)


            Return CInt(edw.ExecuteScalar(CommandType.StoredProcedure, _
                                          "dbo.sp_getIncoherent_EQUA_ETABLISSEMENT", _
                                                prmCode, prmDtDebutActivite, prmDtFinActivite)) > 0
        End Function
#End Region

#Region "Fonctions Shared Retournant une site en fonction de son numéro"

        ''' <summary>
        ''' Built lazily from the full establishment collection on first use, then reused until
        ''' ResetDictionary clears it.
        ''' </summary>
        Private Shared ReadOnly Property Dictionary() As EquarissageEtablissementDictionary
            Get
                If _DicEtablissementEquarissage Is Nothing Then
                    _DicEtablissementEquarissage = EquarissageEtablissementDictionary.Load()
                End If
                Return _DicEtablissementEquarissage
            End Get
        End Property

        Public Shared Function GetEtablissementEquarissage(ByVal idEtabEquarissage As String) As EquarissageEtablissement
            ' Returns Nothing for an unknown identifier. Passing Nothing as the key makes the
            ' underlying Dictionary throw ArgumentNullException.
            Return If(Dictionary.ContainsKey(idEtabEquarissage), Dictionary(idEtabEquarissage), Nothing)
        End Function


        Public Shared Function EtablissementEquarissageExists(ByVal idEtabEquarissage As String) As Boolean
            Return Dictionary.ContainsKey(idEtabEquarissage)
        End Function


        ''' <summary>
        ''' Setting the field to Nothing is enough, since the Dictionary property rebuilds the cache
        ''' on its next read.
        ''' </summary>
        Private Shared Sub ResetDictionary()
            _DicEtablissementEquarissage = Nothing
        End Sub

        ''' <summary>
        ''' Maps each identifier to its loaded entity and is filled once from a collection query.
        ''' </summary>
        <Serializable()> _
        Private NotInheritable Class EquarissageEtablissementDictionary
            Inherits Dictionary(Of String, EquarissageEtablissement)


            Private Sub New()
                MyBase.New()
            End Sub

            ''' <summary>
            ''' Uses Add, so two entities with the same identifier in the source make the
            ''' constructor throw ArgumentException.
            ''' </summary>
            Public Sub New(ByVal queryResult As IEnumerable(Of EquarissageEtablissement))
                MyBase.New()

                For Each chptEquarissage As EquarissageEtablissement In queryResult
                    Me.Add(chptEquarissage.IdEtablissementEquarissage, chptEquarissage)
                Next
            End Sub

            Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
                MyBase.New(info, context)
            End Sub

            <Security.SecurityCritical()> _
            Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
                MyBase.GetObjectData(info, context)
            End Sub


            Public Shared Function Load() As EquarissageEtablissementDictionary
                ' Each rebuild loads the whole collection from the database in one call.
                Return New EquarissageEtablissementDictionary(EquarissageEtablissementCollection.Load())
            End Function


        End Class
#End Region


    End Class

#End Region

End Namespace
