Imports System.Runtime.Serialization
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Security

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Entité chargée depuis une ligne de données. Elle suit son état par rapport à la base
    ''' (<see cref="DataState"/>) : Added tant qu'elle n'a pas été lue ni enregistrée, Unchanged
    ''' après chargement, Modified dès qu'une propriété notifie un changement.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class DataEntity
        Inherits BaseEntity

#Region " Champs "
        ' Pas d'initialiseurs : ils s'exécuteraient après la désérialisation faite par la base.
        Private _DataState As DataState
        Private _DatabasePrimaryKeyValue As Object
        Private _RowPosition As Integer
        Private _IsAllowedAffichage As Boolean
        Private _IsDataLoading As Boolean
        Private _IsDataReloading As Boolean
#End Region

#Region " Constructeurs "
        ''' <summary>
        ''' Nouvelle entité, à l'état Added.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            _DataState = DataState.Added
            _RowPosition = -1
            _IsAllowedAffichage = True
        End Sub

        ''' <summary>
        ''' Entité lue depuis la base : remplie par FillEntityFromDataRow, puis à l'état Unchanged.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            Me.New(dRow, rowPosition, False)
        End Sub

        ''' <summary>
        ''' Entité remplie à partir d'une ligne sans référence gardée sur celle-ci. Avec
        ''' <paramref name="bNoDatastateChangeToPersistant"/> à True, elle reste à l'état Added :
        ''' c'est une nouvelle entité initialisée depuis d'autres données.
        ''' </summary>
        Protected Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer, ByVal bNoDatastateChangeToPersistant As Boolean)
            MyBase.New()
            If dRow Is Nothing Then Throw New ArgumentNullException("dRow")
            _DataState = DataState.Added
            _IsAllowedAffichage = True
            LoadFromDataRow(dRow, rowPosition)
            If Not bNoDatastateChangeToPersistant Then _DataState = DataState.Unchanged
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Sérialisation "
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
            writer.WriteOptimized(CInt(_DataState))
            writer.WriteObject(_DatabasePrimaryKeyValue)
            writer.WriteOptimized(_RowPosition)
            writer.Write(_IsAllowedAffichage)
        End Sub

        Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
            If reader Is Nothing Then Throw New ArgumentNullException("reader")
            MyBase.InternalDeserializeOwnedData(reader, context)
            _DataState = CType(reader.ReadOptimizedInt32(), DataState)
            _DatabasePrimaryKeyValue = reader.ReadObject()
            _RowPosition = reader.ReadOptimizedInt32()
            _IsAllowedAffichage = reader.ReadBoolean()
        End Sub
#End Region

#Region " Etat "
        Public Overridable ReadOnly Property DataState As DataState
            Get
                Return _DataState
            End Get
        End Property

        ''' <summary>
        ''' Vrai quand l'entité existe en base (lue ou déjà enregistrée), faux tant qu'elle est nouvelle.
        ''' </summary>
        Public ReadOnly Property EstPersistant As Boolean
            Get
                Return _DataState <> DataState.Added
            End Get
        End Property

        ''' <summary>
        ''' Vrai quand l'entité a des changements à enregistrer.
        ''' </summary>
        Public Overridable ReadOnly Property IsDirty As Boolean
            Get
                Return _DataState <> DataState.Unchanged
            End Get
        End Property

        ''' <summary>
        ''' Vrai pendant le remplissage depuis une ligne de données.
        ''' </summary>
        Public ReadOnly Property IsDataLoading As Boolean
            Get
                Return _IsDataLoading
            End Get
        End Property

        ''' <summary>
        ''' Vrai pendant le remplissage fait par <see cref="Reload"/> (l'entité était déjà chargée).
        ''' </summary>
        Public ReadOnly Property IsDataReloading As Boolean
            Get
                Return _IsDataReloading
            End Get
        End Property

        ''' <summary>
        ''' Position de la ligne d'origine dans sa table (-1 pour une entité créée en mémoire).
        ''' </summary>
        Public ReadOnly Property RowPosition As Integer
            Get
                Return _RowPosition
            End Get
        End Property

        ''' <summary>
        ''' Marque l'entité comme représentant des données existantes en base (état Unchanged),
        ''' par exemple une entité construite depuis sa clé avant d'être rechargée.
        ''' </summary>
        Protected Sub SetPersistentDataLoaded()
            SetDataState(DataState.Unchanged)
        End Sub

        ''' <summary>
        ''' Change l'état et le notifie sans marquer les parents modifiés.
        ''' </summary>
        ' Etat gardé par LockDateStateValue jusqu'à UnlockDataStateValue (non sérialisé).
        <NonSerialized()>
        Private _DataStateLock As Guid
        <NonSerialized()>
        Private _DataStateBeforeLock As DataState

        ''' <summary>
        ''' Retient l'état courant ; <see cref="UnlockDataStateValue"/> avec le jeton rendu le
        ''' rétablit, quels que soient les changements notifiés entre-temps. Un verrou déjà posé rend
        ''' Guid.Empty : seul le premier jeton rétablit l'état.
        ''' </summary>
        Public Function LockDateStateValue() As Guid
            If _DataStateLock <> Guid.Empty Then Return Guid.Empty
            _DataStateLock = Guid.NewGuid()
            _DataStateBeforeLock = _DataState
            Return _DataStateLock
        End Function

        Public Sub UnlockDataStateValue(ByVal lockId As Guid)
            If lockId = Guid.Empty OrElse lockId <> _DataStateLock Then Return
            _DataStateLock = Guid.Empty
            SetDataState(_DataStateBeforeLock)
        End Sub

        Protected Friend Sub SetDataState(ByVal state As DataState)
            If _DataState = state Then Return
            Dim previous As DataState = _DataState
            _DataState = state
            RaisePropertyChangedSilently("DataState", "IsDirty")
            OnDataStateChanged(New DataStateChangedEventArgs(previous, state))
        End Sub

        ''' <summary>
        ''' Appelé après chaque changement d'état (les entités modifiables lèvent DataStateChanged).
        ''' </summary>
        Protected Overridable Sub OnDataStateChanged(ByVal e As DataStateChangedEventArgs)
        End Sub
#End Region

#Region " Clé primaire "
        ''' <summary>
        ''' Valeur de la clé en base (Nothing avant le premier enregistrement d'une clé générée).
        ''' </summary>
        Protected Friend ReadOnly Property DatabasePrimaryKeyValue As Object
            Get
                Return _DatabasePrimaryKeyValue
            End Get
        End Property

        Protected Sub SetObjectDatabasePrimaryKeyValue(ByVal value As Object)
            _DatabasePrimaryKeyValue = value
        End Sub

        ''' <summary>
        ''' Change la clé ; avec <paramref name="keepDataState"/> à False, une entité inchangée passe
        ''' à l'état Modified (la clé est à enregistrer).
        ''' </summary>
        Protected Sub SetObjectDatabasePrimaryKeyValue(ByVal value As Object, ByVal keepDataState As Boolean)
            _DatabasePrimaryKeyValue = value
            If Not keepDataState AndAlso _DataState = DataState.Unchanged Then SetDataState(DataState.Modified)
        End Sub
#End Region

#Region " Chargement "
        ''' <summary>
        ''' Remplit les champs de l'entité à partir d'une ligne de données.
        ''' </summary>
        Protected MustOverride Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)

        ''' <summary>
        ''' Relit la ligne de l'entité dans la source de données (Nothing si elle n'existe plus).
        ''' </summary>
        Protected MustOverride ReadOnly Property ReloadDataRow As DataRow

        ''' <summary>
        ''' Recharge l'entité depuis la source : ses changements non enregistrés sont perdus.
        ''' Renvoie False si la ligne n'existe plus.
        ''' </summary>
        Public Overridable Function Reload() As Boolean
            Dim dRow As DataRow = ReloadDataRow
            If dRow Is Nothing Then Return False
            _IsDataReloading = True
            Try
                LoadFromDataRow(dRow, _RowPosition)
            Finally
                _IsDataReloading = False
            End Try
            SetDataState(DataState.Unchanged)
            RaisePropertyChangedSilently(String.Empty)
            Return True
        End Function

        Private Sub LoadFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
            _IsDataLoading = True
            Try
                _RowPosition = rowPosition
                FillEntityFromDataRow(dRow, rowPosition)
            Finally
                _IsDataLoading = False
            End Try
        End Sub

        Protected Sub ThrowNoDataLoadSupportException()
            Throw New NotSupportedException(String.Format(Globalization.CultureInfo.CurrentCulture,
                                                          "Le chargement depuis la base de données n'est pas géré pour l'entité <{0}>.", TypeEntiteMetier))
        End Sub

        Protected Sub ThrowNoReloadSupportException()
            Throw New NotSupportedException(String.Format(Globalization.CultureInfo.CurrentCulture,
                                                          "Le rechargement depuis la base de données n'est pas géré pour l'entité <{0}>.", TypeEntiteMetier))
        End Sub
#End Region

#Region " Notifications "
        ''' <summary>
        ''' Notifie un changement saisi : une entité Unchanged passe à Modified (sauf pendant un
        ''' chargement).
        ''' </summary>
        Protected Overrides Sub OnPropertyChanged(ByVal ParamArray propertyNames() As String)
            If Not _IsDataLoading AndAlso _DataState = DataState.Unchanged Then
                _DataState = DataState.Modified
                MyBase.OnPropertyChanged(propertyNames)
                RaisePropertyChangedSilently("DataState", "IsDirty")
                OnDataStateChanged(New DataStateChangedEventArgs(DataState.Unchanged, DataState.Modified))
            Else
                MyBase.OnPropertyChanged(propertyNames)
            End If
        End Sub

        ''' <summary>
        ''' Notifie un changement qui ne modifie pas l'état (données liées chargées, mise à jour de
        ''' synchronisation).
        ''' </summary>
        Protected Sub OnPropertyChangedWithKeepDatastate(ByVal ParamArray propertyNames() As String)
            RaisePropertyChangedSilently(propertyNames)
        End Sub

        ''' <summary>
        ''' Annonce un changement qui ne modifiera pas l'état (pendant de
        ''' <see cref="OnPropertyChangedWithKeepDatastate"/>).
        ''' </summary>
        Protected Sub OnPropertyChangingWithoutDatastateCheck(ByVal ParamArray propertyNames() As String)
            MyBase.OnPropertyChanging(propertyNames)
        End Sub
#End Region

#Region " Droits "
        ''' <summary>
        ''' Utilisateur de l'application (principal du thread courant), Nothing si ce n'est pas un
        ''' <see cref="WinUser"/>.
        ''' </summary>
        Protected ReadOnly Property CurrentUser As WinUser
            Get
                Return TryCast(Threading.Thread.CurrentPrincipal, WinUser)
            End Get
        End Property

        Public ReadOnly Property IsAllowedAffichage As Boolean
            Get
                Return _IsAllowedAffichage
            End Get
        End Property

        Protected Sub SetIsAllowedAffichage(ByVal value As Boolean)
            If _IsAllowedAffichage = value Then Return
            _IsAllowedAffichage = value
            RaisePropertyChangedSilently("IsAllowedAffichage")
        End Sub
#End Region

#Region " Titres des messages "
        Protected ReadOnly Property WarnTitleSaisieIncomplete As String
            Get
                Return String.Format(Globalization.CultureInfo.CurrentCulture, "{0} : saisie incomplète", TypeEntiteMetier)
            End Get
        End Property

        Protected ReadOnly Property WarnTitleSaisieNonValide As String
            Get
                Return String.Format(Globalization.CultureInfo.CurrentCulture, "{0} : saisie non valide", TypeEntiteMetier)
            End Get
        End Property

        Protected ReadOnly Property WarnTitleSaisieIncoherente As String
            Get
                Return String.Format(Globalization.CultureInfo.CurrentCulture, "{0} : saisie incohérente", TypeEntiteMetier)
            End Get
        End Property

        Protected ReadOnly Property WarnTitleUidExists As String
            Get
                Return String.Format(Globalization.CultureInfo.CurrentCulture, "{0} : identifiant déjà utilisé", TypeEntiteMetier)
            End Get
        End Property

        Protected ReadOnly Property WarnTitleSuppressionImpossible As String
            Get
                Return String.Format(Globalization.CultureInfo.CurrentCulture, "{0} : suppression impossible", TypeEntiteMetier)
            End Get
        End Property
#End Region

    End Class

End Namespace
