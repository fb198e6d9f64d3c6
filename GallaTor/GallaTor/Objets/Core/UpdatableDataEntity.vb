Imports System.ComponentModel
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports GallaTor.Data
Imports GallaTor.FastSerializer
Imports GallaTor.UI.Core

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Entité que l'utilisateur peut créer, modifier et supprimer. <see cref="SaveToDatabase"/>
    ''' enregistre l'état courant : validation (<see cref="OnValidating"/>), mise à jour des
    ''' dépendances, puis <see cref="InternalSaveEntityToDatabase"/> avec le mode "I" (ajout),
    ''' "U" (modification) ou "D" (suppression).
    ''' </summary>
    <Serializable()>
    Public MustInherit Class UpdatableDataEntity
        Inherits DataEntity
        Implements IUpdatableDataEntity

        Public Const ModeInsert As String = "I"
        Public Const ModeUpdate As String = "U"
        Public Const ModeDelete As String = "D"

#Region " Champs "
        ' Pas d'initialiseurs : ils s'exécuteraient après la désérialisation faite par la base.
        Private _IsAllowedAjout As Boolean
        Private _IsAllowedModification As Boolean
        Private _IsAllowedSuppression As Boolean
        ' Vrai quand la suppression est faite (ou n'avait rien à supprimer en base).
        Private _IsDeletedFromDatabase As Boolean
#End Region

#Region " Evènements "
        ''' <summary>
        ''' Levé par <see cref="OnValidating"/> avant chaque enregistrement.
        ''' </summary>
        Public Event Validating As EventHandler(Of ValidatingEventArgs)

        ''' <summary>
        ''' Levé après chaque changement d'état (ajout, modification, enregistrement, suppression).
        ''' </summary>
        Public Event DataStateChanged As EventHandler(Of DataStateChangedEventArgs) Implements IUpdatableDataEntity.DataStateChanged
#End Region

#Region " Constructeurs "
        Protected Sub New()
            MyBase.New()
            InitRights()
        End Sub

        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            MyBase.New(dRow, rowPosition)
            InitRights()
        End Sub

        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New(dRow, rowPosition, bNoDatastateChangeToPersistant)
            InitRights()
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        Private Sub InitRights()
            _IsAllowedAjout = True
            _IsAllowedModification = True
            _IsAllowedSuppression = True
        End Sub
#End Region

#Region " Sérialisation "
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.Write(_IsAllowedAjout)
            writer.Write(_IsAllowedModification)
            writer.Write(_IsAllowedSuppression)
            writer.Write(_IsDeletedFromDatabase)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            _IsAllowedAjout = reader.ReadBoolean()
            _IsAllowedModification = reader.ReadBoolean()
            _IsAllowedSuppression = reader.ReadBoolean()
            _IsDeletedFromDatabase = reader.ReadBoolean()
        End Sub
#End Region

#Region " Etat "
        Private ReadOnly Property IUpdatableDataEntity_DataState As DataState Implements IUpdatableDataEntity.DataState
            Get
                Return DataState
            End Get
        End Property

        Protected Overrides Sub OnDataStateChanged(ByVal e As DataStateChangedEventArgs)
            MyBase.OnDataStateChanged(e)
            RaiseEvent DataStateChanged(Me, e)
        End Sub

        ''' <summary>
        ''' Une entité supprimée en base n'a plus rien à enregistrer.
        ''' </summary>
        Public Overrides ReadOnly Property IsDirty As Boolean Implements IEntitySaveSupport.IsDirty
            Get
                If DataState = DataState.Deleted Then Return Not _IsDeletedFromDatabase
                Return MyBase.IsDirty
            End Get
        End Property

        ''' <summary>
        ''' Vrai quand la suppression de l'entité est enregistrée.
        ''' </summary>
        Public ReadOnly Property IsDeletedFromDatabase As Boolean
            Get
                Return _IsDeletedFromDatabase
            End Get
        End Property

        ''' <summary>
        ''' Marque l'entité pour suppression sans l'enregistrer (utilisé par les collections). Une
        ''' entité jamais enregistrée n'a rien à supprimer en base.
        ''' </summary>
        Friend Sub MarkAsDeleted()
            If DataState = DataState.Deleted Then Return
            If DataState = DataState.Added Then _IsDeletedFromDatabase = True
            SetDataState(DataState.Deleted)
        End Sub

        ''' <summary>
        ''' Annule la suppression de l'entité marquée supprimée : elle sera de nouveau insérée si sa
        ''' ligne n'existe pas (ou plus) en base, mise à jour sinon.
        ''' </summary>
        Public Sub Undelete()
            If DataState <> DataState.Deleted Then Return
            SetDataState(If(_IsDeletedFromDatabase, DataState.Added, DataState.Modified))
            _IsDeletedFromDatabase = False
        End Sub

        ''' <summary>
        ''' Indique si un évènement de liste vient d'une mise à jour qui ne doit pas marquer le
        ''' parent modifié (chargement, enregistrement, notification WithKeepDatastate d'un élément).
        ''' </summary>
        Public Shared Function GetElementIsProcessingMajSync(ByVal e As EventArgs) As Boolean
            Dim syncArgs As MajSyncListChangedEventArgs = TryCast(e, MajSyncListChangedEventArgs)
            Return syncArgs IsNot Nothing AndAlso syncArgs.IsProcessingMajSync
        End Function
#End Region

#Region " Droits "
        Public ReadOnly Property IsAllowedAjout As Boolean
            Get
                Return _IsAllowedAjout
            End Get
        End Property

        Public ReadOnly Property IsAllowedModification As Boolean
            Get
                Return _IsAllowedModification
            End Get
        End Property

        Public ReadOnly Property IsAllowedSuppression As Boolean
            Get
                Return _IsAllowedSuppression
            End Get
        End Property

        ' Lecture seule demandée par le code appelant (non sérialisée).
        <NonSerialized()>
        Private _IsReadOnly As Boolean

        ''' <summary>
        ''' Vrai quand l'entité est à présenter en lecture seule (les écrans n'en permettent plus la
        ''' saisie), quels que soient les droits de l'utilisateur.
        ''' </summary>
        Public ReadOnly Property IsReadOnly As Boolean
            Get
                Return _IsReadOnly
            End Get
        End Property

        Protected Sub SetReadOnly(ByVal value As Boolean)
            If _IsReadOnly = value Then Return
            _IsReadOnly = value
            OnPropertyChangedWithKeepDatastate("IsReadOnly")
        End Sub

        Protected Sub SetIsAllowedAjout(ByVal value As Boolean)
            If _IsAllowedAjout = value Then Return
            _IsAllowedAjout = value
            OnPropertyChangedWithKeepDatastate("IsAllowedAjout")
        End Sub

        Protected Sub SetIsAllowedModification(ByVal value As Boolean)
            If _IsAllowedModification = value Then Return
            _IsAllowedModification = value
            OnPropertyChangedWithKeepDatastate("IsAllowedModification")
        End Sub

        Protected Sub SetIsAllowedSuppression(ByVal value As Boolean)
            If _IsAllowedSuppression = value Then Return
            _IsAllowedSuppression = value
            OnPropertyChangedWithKeepDatastate("IsAllowedSuppression")
        End Sub
#End Region

#Region " Validation "
        ''' <summary>
        ''' Contrôle l'entité avant enregistrement. Une surcharge appelle la base puis passe
        ''' e.Validated à False pour refuser.
        ''' </summary>
        Protected Overridable Sub OnValidating(ByVal e As ValidatingEventArgs)
            RaiseEvent Validating(Me, e)
            If e.Validated AndAlso _Validator IsNot Nothing AndAlso Not _Validator() Then e.Validated = False
        End Sub

        ' Contrôle ajouté par l'écran qui édite l'entité (non sérialisé).
        <NonSerialized()>
        Private _Validator As ExternalEntityValidationFunc

        ''' <summary>
        ''' Contrôle supplémentaire, fourni par l'appelant, fait à chaque validation après ceux de
        ''' l'entité ; Nothing n'en fait aucun.
        ''' </summary>
        Public Property Validator As ExternalEntityValidationFunc
            Get
                Return _Validator
            End Get
            Set(ByVal value As ExternalEntityValidationFunc)
                _Validator = value
            End Set
        End Property

        ''' <summary>
        ''' Exécute la validation et renvoie son résultat.
        ''' </summary>
        Public Function Validate() As Boolean
            Dim e As New ValidatingEventArgs()
            OnValidating(e)
            Return e.Validated
        End Function
#End Region

#Region " Enregistrement "
        ''' <summary>
        ''' Worker utilisé pour les mises à jour de l'entité.
        ''' </summary>
        Protected MustOverride ReadOnly Property UpdateDataWorker As DBWorker

        ''' <summary>
        ''' Enregistre l'entité selon son état. Renvoie True si rien n'était à faire ou si
        ''' l'enregistrement a réussi ; une entité refusée par un droit ou la validation garde son
        ''' état.
        ''' </summary>
        Public Overridable Function SaveToDatabase() As Boolean Implements IEntitySaveSupport.SaveToDatabase
            Dim wasSaving As Boolean = _IsDataSaving
            _IsDataSaving = True
            Try
                Return SaveEntityToDatabase()
            Finally
                _IsDataSaving = wasSaving
            End Try
        End Function

        ' Vrai pendant SaveToDatabase (non sérialisé).
        <NonSerialized()>
        Private _IsDataSaving As Boolean

        ''' <summary>Vrai pendant l'enregistrement de l'entité.</summary>
        Public ReadOnly Property IsDataSaving As Boolean
            Get
                Return _IsDataSaving
            End Get
        End Property

        ''' <summary>
        ''' Vérifie, pendant la validation, que l'utilisateur a le droit de faire l'enregistrement en
        ''' attente (ajout, modification ou suppression) ; sinon il est prévenu et False est rendu.
        ''' </summary>
        Protected Function CheckAutorisationWhileValidation() As Boolean
            Select Case DataState
                Case DataState.Added
                    Return CheckRight(_IsAllowedAjout, "l'ajout")
                Case DataState.Modified
                    Return CheckRight(_IsAllowedModification, "la modification")
                Case DataState.Deleted
                    Return CheckRight(_IsAllowedSuppression, "la suppression")
                Case Else
                    Return True
            End Select
        End Function

        Private Function SaveEntityToDatabase() As Boolean
            Select Case DataState
                Case DataState.Added
                    If Not CheckRight(_IsAllowedAjout, "l'ajout") Then Return False
                    If Not Validate() Then Return False
                    If Not InternalSaveEntityToDatabase(ModeInsert) Then Return False
                    ' L'entité existe en base dès ici : ses dépendances reçoivent la clé générée.
                    SetDataState(DataState.Unchanged)
                    Return DependanceUpdateAfterAdding()

                Case DataState.Modified
                    If Not CheckRight(_IsAllowedModification, "la modification") Then Return False
                    If Not Validate() Then Return False
                    If Not DependanceUpdateBeforeModifying() Then Return False
                    If Not InternalSaveEntityToDatabase(ModeUpdate) Then Return False
                    SetDataState(DataState.Unchanged)
                    Return True

                Case DataState.Deleted
                    If _IsDeletedFromDatabase Then Return True
                    If Not CheckRight(_IsAllowedSuppression, "la suppression") Then Return False
                    If Not Validate() Then Return False
                    If Not DependanceUpdateBeforeDeleting() Then Return False
                    If Not InternalSaveEntityToDatabase(ModeDelete) Then Return False
                    _IsDeletedFromDatabase = True
                    RaisePropertyChangedSilently("IsDeletedFromDatabase", "IsDirty")
                    Return True

                Case Else
                    Return True
            End Select
        End Function

        ''' <summary>
        ''' Supprime l'entité de la source de données tout de suite. Une entité jamais enregistrée
        ''' est seulement marquée supprimée. En cas d'échec, l'entité retrouve son état précédent.
        ''' </summary>
        Public Overridable Function Delete() As Boolean
            If DataState = DataState.Deleted Then Return SaveToDatabase()
            Dim previous As DataState = DataState
            MarkAsDeleted()
            If _IsDeletedFromDatabase Then Return True
            If SaveToDatabase() Then Return True
            SetDataState(previous)
            Return False
        End Function

        ''' <summary>
        ''' Ecrit l'entité en base selon <paramref name="mode"/> ("I", "U" ou "D"). Sans surcharge,
        ''' l'entité ne gère pas l'enregistrement.
        ''' </summary>
        Protected Overridable Function InternalSaveEntityToDatabase(ByVal mode As String) As Boolean
            ThrowNoSaveToDatabaseSupportException()
            Return False
        End Function

        ''' <summary>
        ''' Après l'insertion de l'entité : enregistre les entités qui dépendent de sa clé.
        ''' </summary>
        Protected Overridable Function DependanceUpdateAfterAdding() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Avant la modification de l'entité : enregistre les entités dépendantes.
        ''' </summary>
        Protected Overridable Function DependanceUpdateBeforeModifying() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Avant la suppression de l'entité : enregistre ou supprime les entités dépendantes.
        ''' </summary>
        Protected Overridable Function DependanceUpdateBeforeDeleting() As Boolean
            Return True
        End Function

        Protected Sub ThrowNoSaveToDatabaseSupportException()
            Throw New NotSupportedException(String.Format(Globalization.CultureInfo.CurrentCulture,
                                                          "L'enregistrement en base de données n'est pas géré pour l'entité <{0}>.", TypeEntiteMetier))
        End Sub

        Private Function CheckRight(ByVal allowed As Boolean, ByVal action As String) As Boolean
            If allowed Then Return True
            UserMessage.MessageWarning(String.Format(Globalization.CultureInfo.CurrentCulture, "{0} : action non autorisée", TypeEntiteMetier),
                                       "Vos droits ne permettent pas {0} de l'élément '{1}'.", action, IdentiteEntiteMetier)
            Return False
        End Function
#End Region

#Region " Accès aux données "
        ''' <summary>
        ''' Exécute une commande de mise à jour par <see cref="UpdateDataWorker"/>.
        ''' </summary>
        ' Transaction ouverte par BeginTransaction sur UpdateDataWorker (non sérialisée).
        <NonSerialized()>
        Private _TransactionId As Guid

        ''' <summary>
        ''' Ouvre une transaction sur <see cref="UpdateDataWorker"/> : les enregistrements faits par ce
        ''' worker jusqu'à <see cref="CommitTransaction"/> ou <see cref="RollbackTransaction"/> en font partie.
        ''' </summary>
        Protected Sub BeginTransaction()
            _TransactionId = UpdateDataWorker.BeginTransaction()
        End Sub

        Protected Sub CommitTransaction()
            UpdateDataWorker.CommitTransaction(_TransactionId)
            _TransactionId = Guid.Empty
        End Sub

        Protected Sub RollbackTransaction()
            UpdateDataWorker.RollbackTransaction(_TransactionId)
            _TransactionId = Guid.Empty
        End Sub

        Protected Function ExecuteNonQuery(ByVal commandType As CommandType, ByVal commandText As String, ByVal ParamArray parameters() As DbParameter) As QueryResult
            Return UpdateDataWorker.ExecuteNonQuery(commandType, commandText, parameters)
        End Function

        ''' <summary>
        ''' Traduit le résultat d'une mise à jour : True en cas de succès, sinon l'erreur est
        ''' signalée à l'utilisateur et False est renvoyé.
        ''' </summary>
        Protected Function ProcessEntityWithUpdateResults(ByVal result As QueryResult) As Boolean
            If result Is Nothing Then Return False
            If result.Success Then Return True
            Dim reason As String = If(result.Exception Is Nothing, String.Empty, result.Exception.Message)
            UserMessage.MessageCritical(String.Format(Globalization.CultureInfo.CurrentCulture, "{0} : enregistrement impossible", TypeEntiteMetier),
                                        "L'enregistrement de l'élément '{0}' a échoué. {1}", IdentiteEntiteMetier, reason)
            Return False
        End Function
#End Region

#Region " Paramètres "
        ''' <summary>
        ''' Valeur à donner à un paramètre de commande. Les surcharges par fournisseur convertissent
        ''' les valeurs vides en valeurs nulles.
        ''' </summary>
        Protected Overridable Function FillParameter(ByVal valeur As String) As Object
            Return valeur
        End Function

        Protected Overridable Function FillParameter(ByVal valeur As Boolean) As Object
            Return valeur
        End Function

        Protected Overridable Function FillParameter(ByVal valeur As Byte) As Object
            Return valeur
        End Function

        Protected Overridable Function FillParameter(ByVal valeur As Int16) As Object
            Return valeur
        End Function

        Protected Overridable Function FillParameter(ByVal valeur As Int32) As Object
            Return valeur
        End Function

        Protected Overridable Function FillParameter(ByVal valeur As Int64) As Object
            Return valeur
        End Function

        Protected Overridable Function FillParameter(ByVal valeur As Single) As Object
            Return valeur
        End Function

        Protected Overridable Function FillParameter(ByVal valeur As Double) As Object
            Return valeur
        End Function

        Protected Overridable Function FillParameter(ByVal valeur As Decimal) As Object
            Return valeur
        End Function

        Protected Overridable Function FillParameter(ByVal valeur As DateTime) As Object
            Return valeur
        End Function
#End Region

    End Class

    ''' <summary>
    ''' Evènement de liste levé pendant une mise à jour qui ne doit pas marquer les parents
    ''' modifiés (voir <see cref="UpdatableDataEntity.GetElementIsProcessingMajSync"/>).
    ''' </summary>
    Public Class MajSyncListChangedEventArgs
        Inherits ListChangedEventArgs

        Private ReadOnly _IsProcessingMajSync As Boolean

        Public Sub New(ByVal source As ListChangedEventArgs, ByVal isProcessingMajSync As Boolean)
            MyBase.New(source.ListChangedType, source.NewIndex, source.OldIndex)
            _IsProcessingMajSync = isProcessingMajSync
        End Sub

        Public ReadOnly Property IsProcessingMajSync As Boolean
            Get
                Return _IsProcessingMajSync
            End Get
        End Property

    End Class

End Namespace
