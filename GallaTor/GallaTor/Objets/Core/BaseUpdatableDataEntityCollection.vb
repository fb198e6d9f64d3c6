Imports System.Runtime.Serialization
Imports System.Security
Imports GallaTor.Data

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Collection d'entités modifiables. Retirer un élément déjà enregistré le marque pour
    ''' suppression ; <see cref="SaveToDatabase"/> enregistre ces suppressions puis chaque élément
    ''' modifié ou ajouté.
    ''' </summary>
    <Serializable()>
    Public MustInherit Class BaseUpdatableDataEntityCollection(Of T As UpdatableDataEntity)
        Inherits BaseDataEntityCollection(Of T)

        Private Const DeletedItemsKey As String = "DeletedItems"

#Region " Champs "
        ' Eléments retirés de la liste dont la suppression reste à enregistrer.
        Private ReadOnly _DeletedItems As New List(Of T)
        <NonSerialized()>
        Private _PendingDeletedItems As Object()
#End Region

#Region " Constructeurs "
        Protected Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
            _PendingDeletedItems = DirectCast(info.GetValue(DeletedItemsKey, GetType(Object())), Object())
        End Sub
#End Region

#Region " Sérialisation "
        <SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.GetObjectData(info, context)
            info.AddValue(DeletedItemsKey, _DeletedItems.Cast(Of Object)().ToArray(), GetType(Object()))
        End Sub

        Protected Overrides Sub OnDeserialization(ByVal sender As Object)
            MyBase.OnDeserialization(sender)
            If _PendingDeletedItems Is Nothing Then Return
            For Each value As Object In _PendingDeletedItems
                Dim callback As IDeserializationCallback = TryCast(value, IDeserializationCallback)
                If callback IsNot Nothing Then callback.OnDeserialization(sender)
                _DeletedItems.Add(DirectCast(value, T))
            Next
            _PendingDeletedItems = Nothing
        End Sub
#End Region

#Region " Etat "
        ''' <summary>
        ''' Worker des mises à jour de la collection (celui de ses éléments).
        ''' </summary>
        Protected MustOverride ReadOnly Property UpdateDataWorker As DBWorker

        ''' <summary>
        ''' Vrai si un élément a des changements à enregistrer ou si une suppression est en attente.
        ''' </summary>
        Public ReadOnly Property IsDirty As Boolean
            Get
                If _DeletedItems.Any(Function(item) item.IsDirty) Then Return True
                Return Items.Any(Function(item) item IsNot Nothing AndAlso item.IsDirty)
            End Get
        End Property

        ''' <summary>Les éléments qui ont des changements à enregistrer, dans l'ordre de la collection.</summary>
        Public ReadOnly Property ChangedItems As List(Of T)
            Get
                Return Items.Where(Function(item) item IsNot Nothing AndAlso item.IsDirty).ToList()
            End Get
        End Property

        ' Faux : retirer un élément l'oublie sans le supprimer (non sérialisé, vrai par défaut).
        <NonSerialized()>
        Private _KeepOnListRemove As Boolean

        ''' <summary>
        ''' Vrai (par défaut) : retirer un élément déjà enregistré le marque pour suppression. Faux :
        ''' il est seulement retiré de la liste.
        ''' </summary>
        Public Property DeleteOnListRemove As Boolean
            Get
                Return Not _KeepOnListRemove
            End Get
            Set(ByVal value As Boolean)
                _KeepOnListRemove = Not value
            End Set
        End Property

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Dim item As T = Items(index)
            MyBase.RemoveItem(index)
            If item Is Nothing OrElse IsProcessingMajSync OrElse _KeepOnListRemove Then Return
            item.MarkAsDeleted()
            If item.IsDirty AndAlso Not _DeletedItems.Contains(item) Then _DeletedItems.Add(item)
        End Sub

        ''' <summary>
        ''' Les éléments retirés de la collection dont la suppression attend l'enregistrement.
        ''' </summary>
        Public ReadOnly Property RemovedItems As IList(Of T)
            Get
                Return _DeletedItems.AsReadOnly()
            End Get
        End Property

        ''' <summary>
        ''' Un élément retiré puis remis dans la collection n'attend plus sa suppression.
        ''' </summary>
        Protected Overrides Sub AfterInsertItem(ByVal index As Integer, ByVal item As T)
            MyBase.AfterInsertItem(index, item)
            _DeletedItems.Remove(item)
            If AutoValidateOnAdding AndAlso item IsNot Nothing AndAlso item.DataState = DataState.Added Then item.Validate()
        End Sub

        ''' <summary>
        ''' Vrai : un nouvel élément (pas encore enregistré) est validé dès son ajout à la collection.
        ''' Faux (par défaut) : sa validation attend son enregistrement.
        ''' </summary>
        Public Property AutoValidateOnAdding As Boolean

        ''' <summary>
        ''' Oublie les éléments qui n'ont plus rien à faire en base : ceux retirés ou marqués
        ''' supprimés dont la suppression est faite ou qui n'ont jamais été enregistrés.
        ''' </summary>
        Public Sub ClearUselessObjects()
            _DeletedItems.RemoveAll(Function(item) Not item.IsDirty)
            BeginMajSync()
            Try
                For i As Integer = Count - 1 To 0 Step -1
                    If Items(i) Is Nothing OrElse (Items(i).DataState = DataState.Deleted AndAlso Not Items(i).IsDirty) Then RemoveAt(i)
                Next
            Finally
                EndMajSync()
            End Try
        End Sub

        ''' <summary>
        ''' Vider la collection oublie ses éléments sans les supprimer.
        ''' </summary>
        Protected Overrides Sub ClearItems()
            _DeletedItems.Clear()
            MyBase.ClearItems()
        End Sub
#End Region

#Region " Enregistrement "
        ''' <summary>
        ''' Marque tous les éléments pour suppression ; ils restent dans la collection (hors de
        ''' ActiveItems) jusqu'à l'enregistrement par <see cref="SaveToDatabase"/>.
        ''' </summary>
        Public Function DeleteAll() As Boolean
            For Each item As T In Items.ToArray()
                If item IsNot Nothing Then item.MarkAsDeleted()
            Next
            Return True
        End Function

        ''' <summary>
        ''' Enregistre les suppressions en attente puis chaque élément modifié. S'arrête au premier
        ''' échec et renvoie False ; les enregistrements déjà faits sont conservés.
        ''' </summary>
        Public Overridable Function SaveToDatabase() As Boolean
            If Not IsDirty Then Return True
            BeginMajSync()
            Try
                Return SaveItems()
            Finally
                EndMajSync()
            End Try
        End Function

        ''' <summary>Raised after each element is saved, with what its saving did.</summary>
        Public Event DataSaved As EventHandler(Of UpdatableDataEntityEventArgs)

        ''' <summary>Raised when the saving of an element fails (the saving then stops).</summary>
        Public Event DataSaveError As EventHandler(Of UpdatableDataEntityEventArgs)

        Private Function SaveItems() As Boolean
            For Each item As T In _DeletedItems.ToArray()
                If Not SaveItem(item) Then Return False
                _DeletedItems.Remove(item)
            Next
            For Each item As T In Items.ToArray()
                If item IsNot Nothing AndAlso item.IsDirty AndAlso Not SaveItem(item) Then Return False
            Next
            Return True
        End Function

        Private Function SaveItem(ByVal item As T) As Boolean
            Dim action As SaveAction
            Select Case item.DataState
                Case DataState.Added
                    action = SaveAction.Insert
                Case DataState.Modified
                    action = SaveAction.Update
                Case DataState.Deleted
                    action = If(item.IsDirty, SaveAction.Delete, SaveAction.NoAction)
                Case Else
                    action = SaveAction.NoAction
            End Select
            If Not item.SaveToDatabase() Then
                RaiseEvent DataSaveError(Me, New UpdatableDataEntityEventArgs(item, action))
                Return False
            End If
            RaiseEvent DataSaved(Me, New UpdatableDataEntityEventArgs(item, action))
            Return True
        End Function
#End Region

    End Class

End Namespace
