Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Security

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Liste liable (<see cref="BindingList(Of T)"/>) sérialisable. Pendant une mise à jour de
    ''' synchronisation (chargement, enregistrement) ou quand un élément notifie un changement
    ''' sans modification d'état, ListChanged reçoit un <see cref="MajSyncListChangedEventArgs"/> :
    ''' voir <see cref="UpdatableDataEntity.GetElementIsProcessingMajSync"/>.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class BaseGenericCollection(Of T)
        Inherits BindingList(Of T)
        Implements ISerializable, IDeserializationCallback, INotifyPropertyChanged, INotifyPropertyChanging

        ''' <summary>Changement d'une propriété de la collection (totaux, états calculés...).</summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Public Event PropertyChanging As PropertyChangingEventHandler Implements INotifyPropertyChanging.PropertyChanging

        Protected Overridable Sub OnPropertyChanging(ByVal ParamArray propertyNames() As String)
            If propertyNames Is Nothing Then Return
            For Each name As String In propertyNames
                RaiseEvent PropertyChanging(Me, New PropertyChangingEventArgs(name))
            Next
        End Sub

        Protected Overridable Sub OnPropertyChanged(ByVal ParamArray propertyNames() As String)
            If propertyNames Is Nothing Then Return
            For Each name As String In propertyNames
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(name))
            Next
        End Sub

        Private Const ItemsKey As String = "Items"
        Private Const OwnedDataKey As String = "OwnedData"

#Region " Champs "
        <NonSerialized()>
        Private _MajSyncLevel As Integer
        ' Eléments reçus par le constructeur de désérialisation, ajoutés en fin de désérialisation.
        <NonSerialized()>
        Private _PendingItems As Object()
        ' Données propres des classes dérivées, relues en fin de désérialisation.
        <NonSerialized()>
        Private _PendingOwnedData As Byte()
        <NonSerialized()>
        Private _PendingContext As Object
        ' Verrou des évènements ListChanged (voir LockListChangedEvent).
        <NonSerialized()>
        Private _ListChangedLock As Guid
        <NonSerialized()>
        Private _ListChangedRaiseBeforeLock As Boolean
#End Region

#Region " Constructeurs "
        Protected Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New()
            If info Is Nothing Then Throw New ArgumentNullException("info")
            _PendingItems = DirectCast(info.GetValue(ItemsKey, GetType(Object())), Object())
            For Each entry As SerializationEntry In info
                If entry.Name = OwnedDataKey Then _PendingOwnedData = DirectCast(entry.Value, Byte())
            Next
            _PendingContext = context.Context
        End Sub
#End Region

#Region " Sérialisation "
        <SecurityCritical()>
        Public Overridable Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            If info Is Nothing Then Throw New ArgumentNullException("info")
            Dim values(Count - 1) As Object
            For i As Integer = 0 To Count - 1
                values(i) = Items(i)
            Next
            info.AddValue(ItemsKey, values, GetType(Object()))
            Using writer As New GallaTor.FastSerializer.SerializationWriter()
                writer.Context = context.Context
                InternalSerializeOwnedData(writer, writer.Context)
                info.AddValue(OwnedDataKey, writer.ToArray())
            End Using
        End Sub

        ''' <summary>
        ''' Ecrit les champs propres à la collection dérivée (les éléments sont écrits à part). Une
        ''' surcharge appelle d'abord la base.
        ''' </summary>
        Protected Overridable Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        End Sub

        ''' <summary>
        ''' Relit les champs propres à la collection dérivée, dans l'ordre de leur écriture, une fois
        ''' les éléments rajoutés.
        ''' </summary>
        Protected Overridable Sub InternalDeserializeOwnedData(ByVal reader As GallaTor.FastSerializer.SerializationReader, ByVal context As Object)
        End Sub

        ''' <summary>
        ''' Ajoute les éléments désérialisés, une fois ceux-ci complètement restaurés.
        ''' </summary>
        Protected Overridable Sub OnDeserialization(ByVal sender As Object) Implements IDeserializationCallback.OnDeserialization
            If _PendingItems Is Nothing Then Return
            Dim values() As Object = _PendingItems
            _PendingItems = Nothing
            BeginMajSync()
            Try
                For Each value As Object In values
                    Dim callback As IDeserializationCallback = TryCast(value, IDeserializationCallback)
                    If callback IsNot Nothing Then callback.OnDeserialization(sender)
                    Add(DirectCast(value, T))
                Next
            Finally
                EndMajSync()
            End Try
            If _PendingOwnedData IsNot Nothing Then
                Dim data() As Byte = _PendingOwnedData
                _PendingOwnedData = Nothing
                Using reader As New GallaTor.FastSerializer.SerializationReader(data)
                    reader.Context = _PendingContext
                    _PendingContext = Nothing
                    InternalDeserializeOwnedData(reader, reader.Context)
                End Using
            End If
        End Sub
#End Region

#Region " Initialisation "
        ''' <summary>
        ''' Ajoute les éléments du résultat de requête, dans leur ordre, comme une mise à jour de
        ''' synchronisation.
        ''' </summary>
        Protected Sub InitializeCollection(ByVal queryResult As IEnumerable(Of T))
            If queryResult Is Nothing Then Throw New ArgumentNullException("queryResult")
            BeginMajSync()
            Try
                For Each item As T In queryResult
                    Add(item)
                Next
            Finally
                EndMajSync()
            End Try
        End Sub

        ''' <summary>
        ''' Appelée après chaque insertion d'élément (ajout direct ou chargement).
        ''' </summary>
        Protected Overridable Sub AfterInsertItem(ByVal index As Integer, ByVal item As T)
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As T)
            If LectureSeule Then Throw New NotSupportedException("La collection est en lecture seule.")
            MyBase.InsertItem(index, item)
            AfterInsertItem(index, item)
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            If LectureSeule Then Throw New NotSupportedException("La collection est en lecture seule.")
            MyBase.RemoveItem(index)
        End Sub

        ''' <summary>
        ''' Vrai pour refuser l'ajout et le retrait d'éléments (le propriétaire de la collection
        ''' le lève le temps de ses propres modifications). Non sérialisé.
        ''' </summary>
        Public Property LectureSeule As Boolean
#End Region

#Region " Synchronisation "
        ''' <summary>
        ''' Vrai pendant un chargement ou un enregistrement de la collection.
        ''' </summary>
        Public ReadOnly Property IsProcessingMajSync As Boolean
            Get
                Return _MajSyncLevel > 0
            End Get
        End Property

        Protected Sub BeginMajSync()
            _MajSyncLevel += 1
        End Sub

        Protected Sub EndMajSync()
            If _MajSyncLevel > 0 Then _MajSyncLevel -= 1
        End Sub

        ''' <summary>
        ''' Suspend les évènements ListChanged jusqu'à <see cref="UnlockListChangedEvent"/> avec le
        ''' jeton renvoyé. Un verrou déjà posé renvoie Guid.Empty : seul le premier jeton lève le
        ''' verrou.
        ''' </summary>
        Public Function LockListChangedEvent() As Guid
            If _ListChangedLock <> Guid.Empty Then Return Guid.Empty
            _ListChangedLock = Guid.NewGuid()
            _ListChangedRaiseBeforeLock = RaiseListChangedEvents
            RaiseListChangedEvents = False
            Return _ListChangedLock
        End Function

        Public Sub UnlockListChangedEvent(ByVal lockId As Guid)
            If lockId = Guid.Empty OrElse lockId <> _ListChangedLock Then Return
            _ListChangedLock = Guid.Empty
            RaiseListChangedEvents = _ListChangedRaiseBeforeLock
        End Sub

        ''' <summary>
        ''' Marque les évènements d'une mise à jour de synchronisation, y compris le changement
        ''' d'un élément notifié sans modification d'état.
        ''' </summary>
        Protected Overrides Sub OnListChanged(ByVal e As ListChangedEventArgs)
            Dim isSync As Boolean = IsProcessingMajSync
            If Not isSync AndAlso e IsNot Nothing AndAlso e.ListChangedType = ListChangedType.ItemChanged AndAlso
               e.NewIndex >= 0 AndAlso e.NewIndex < Count Then
                Dim entity As BaseEntity = TryCast(Items(e.NewIndex), BaseEntity)
                isSync = entity IsNot Nothing AndAlso entity.IsNotifyingSilently
            End If
            If isSync AndAlso e IsNot Nothing AndAlso Not TypeOf e Is MajSyncListChangedEventArgs Then
                MyBase.OnListChanged(New MajSyncListChangedEventArgs(e, True))
            Else
                MyBase.OnListChanged(e)
            End If
        End Sub
#End Region

    End Class

End Namespace
