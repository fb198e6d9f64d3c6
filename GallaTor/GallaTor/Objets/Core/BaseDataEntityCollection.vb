Imports System.Reflection
Imports System.Runtime.Serialization
Imports GallaTor.Data

Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Collection d'entités chargées depuis une table de données : <see cref="Fill"/> crée une
    ''' entité par ligne avec son constructeur (DataRow, Integer).
    ''' </summary>
    <Serializable()>
    Public MustInherit Class BaseDataEntityCollection(Of T As DataEntity)
        Inherits BaseEntityCollection(Of T)

#Region " Evènements "
        ''' <summary>
        ''' Progression du chargement de la collection (début, chaque ligne, fin), et exécution
        ''' des requêtes du worker relié par <see cref="ConnectDataProcessingEvents"/>.
        ''' </summary>
        Public Event DataProcessingEventOccured As EventHandler(Of DataProcessingEventArgs)

        <NonSerialized()>
        Private _IsAutoValidateOnElementLoading As Boolean
#End Region

#Region " Constructeurs "
        Protected Sub New()
            MyBase.New()
        End Sub

        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub
#End Region

#Region " Etat "
        ''' <summary>
        ''' Les éléments qui ne sont pas marqués pour suppression, dans l'ordre de la collection
        ''' (une nouvelle liste à chaque lecture).
        ''' </summary>
        Public ReadOnly Property ActiveItems As List(Of T)
            Get
                Return Items.Where(Function(item) item IsNot Nothing AndAlso item.DataState <> DataState.Deleted).ToList()
            End Get
        End Property
#End Region

#Region " Chargement "
        ''' <summary>
        ''' Ajoute une entité par ligne de <paramref name="dTable"/>, dans l'ordre des lignes,
        ''' après avoir vidé la collection si <paramref name="bClearCollectionBefore"/> est vrai.
        ''' La collection notifie ensuite une réinitialisation (mise à jour de synchronisation).
        ''' </summary>
        Public Overridable Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal dTable As DataTable)
            Fill(bClearCollectionBefore, False, dTable)
        End Sub

        ''' <summary>
        ''' Comme Fill(Boolean, DataTable) : chaque entité créée passe par
        ''' <see cref="ProcessLoadingElement"/>, puis n'est ajoutée que si
        ''' <see cref="CheckElementLoading"/> l'accepte. <paramref name="bAutoValidateOnElementLoading"/>
        ''' est gardé pendant le chargement (<see cref="IsAutoValidateOnElementLoading"/>).
        ''' </summary>
        Public Overridable Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, ByVal dTable As DataTable)
            FillRows(bClearCollectionBefore, bAutoValidateOnElementLoading, dTable, True, True)
        End Sub

        ''' <summary>
        ''' Ajoute une entité par ligne de <paramref name="data"/> sans vider la collection : le
        ''' chargement n'est notifié que si <paramref name="fireLoadingEvent"/> est vrai, la
        ''' réinitialisation de la liste (ListChanged) que si <paramref name="dispatchEventChanged"/> est vrai.
        ''' </summary>
        Public Sub Fill(ByVal data As DataTable, ByVal fireLoadingEvent As Boolean, ByVal dispatchEventChanged As Boolean)
            FillRows(False, False, data, fireLoadingEvent, dispatchEventChanged)
        End Sub

        Private Sub FillRows(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, ByVal dTable As DataTable, ByVal fireLoadingEvent As Boolean, ByVal dispatchEventChanged As Boolean)
            If dTable Is Nothing Then Throw New ArgumentNullException("dTable")

            Dim blockId As Guid = Guid.NewGuid()
            Dim total As Integer = dTable.Rows.Count
            If fireLoadingEvent Then OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.BeginLoadData, New BeginLoadDataEventArgs(total, blockId)))

            Dim raiseEvents As Boolean = RaiseListChangedEvents
            BeginMajSync()
            Try
                RaiseListChangedEvents = False
                If bClearCollectionBefore Then Clear()
                _IsAutoValidateOnElementLoading = bAutoValidateOnElementLoading
                For position As Integer = 0 To total - 1
                    Dim element As T = ProcessLoadingElement(CreateItemFromDataRow(dTable.Rows(position), position))
                    If CheckElementLoading(element) Then Add(element)
                    If fireLoadingEvent Then OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.DataLoading, New DataLoadingEventArgs(position + 1, total, blockId)))
                Next
                RaiseListChangedEvents = raiseEvents
                If raiseEvents AndAlso dispatchEventChanged Then ResetBindings()
            Finally
                _IsAutoValidateOnElementLoading = False
                RaiseListChangedEvents = raiseEvents
                EndMajSync()
            End Try

            If fireLoadingEvent Then OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.EndLoadData, New EndLoadDataEventArgs(blockId)))
        End Sub

        ''' <summary>
        ''' Vrai pendant un Fill qui demande la validation des éléments chargés.
        ''' </summary>
        Protected ReadOnly Property IsAutoValidateOnElementLoading As Boolean
            Get
                Return _IsAutoValidateOnElementLoading
            End Get
        End Property

        ''' <summary>
        ''' Traite chaque entité créée pendant un Fill avant son contrôle (liaison d'évènements...).
        ''' </summary>
        Protected Overridable Function ProcessLoadingElement(ByVal element As T) As T
            Return element
        End Function

        ''' <summary>
        ''' Décide si une entité créée pendant un Fill entre dans la collection (toujours par défaut).
        ''' </summary>
        Protected Overridable Function CheckElementLoading(ByVal element As T) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Crée l'entité d'une ligne par son constructeur (DataRow, Integer), public ou non.
        ''' </summary>
        Protected Overridable Function CreateItemFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer) As T
            Try
                Return DirectCast(Activator.CreateInstance(GetType(T), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic,
                                                           Nothing, New Object() {dRow, rowPosition}, Nothing), T)
            Catch ex As TargetInvocationException When ex.InnerException IsNot Nothing
                Throw ex.InnerException
            End Try
        End Function

        ''' <summary>
        ''' Position de l'élément de clé en base <paramref name="key"/>, -1 s'il n'est pas dans la
        ''' collection.
        ''' </summary>
        Public Function FindObjectIndexByDatabasePrimaryKey(ByVal key As Object) As Integer
            For i As Integer = 0 To Count - 1
                If Items(i) IsNot Nothing AndAlso Object.Equals(Items(i).DatabasePrimaryKeyValue, key) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Remplit la collection avec des entités déjà construites, dans leur ordre, comme une mise à
        ''' jour de synchronisation ; chacune passe par <see cref="ProcessLoadingElement"/> et
        ''' <see cref="CheckElementLoading"/>.
        ''' </summary>
        Public Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal elements As IEnumerable(Of T))
            Fill(bClearCollectionBefore, False, elements)
        End Sub

        Public Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal bAutoValidateOnElementLoading As Boolean, ByVal elements As IEnumerable(Of T))
            If elements Is Nothing Then Throw New ArgumentNullException("elements")
            Dim list As List(Of T) = elements.ToList()
            Dim blockId As Guid = Guid.NewGuid()
            OnBeginLoadData(New BeginLoadDataEventArgs(list.Count, blockId))
            Dim raiseEvents As Boolean = RaiseListChangedEvents
            BeginMajSync()
            Try
                RaiseListChangedEvents = False
                If bClearCollectionBefore Then Clear()
                _IsAutoValidateOnElementLoading = bAutoValidateOnElementLoading
                For position As Integer = 0 To list.Count - 1
                    Dim element As T = ProcessLoadingElement(list(position))
                    If CheckElementLoading(element) Then Add(element)
                    OnDataLoading(New DataLoadingEventArgs(position + 1, list.Count, blockId))
                Next
                RaiseListChangedEvents = raiseEvents
                If raiseEvents Then ResetBindings()
            Finally
                _IsAutoValidateOnElementLoading = False
                RaiseListChangedEvents = raiseEvents
                EndMajSync()
            End Try
            OnEndLoadData(New EndLoadDataEventArgs(blockId))
        End Sub

        ''' <summary>
        ''' Ajoute un élément d'un chargement fait pas à pas : <paramref name="position"/> (à partir de
        ''' 0) sur <paramref name="total"/>, dans le bloc <paramref name="blockId"/>. Le début du bloc
        ''' est notifié à la position 0, sa fin à la dernière.
        ''' </summary>
        Public Sub Fill(ByVal bClearCollectionBefore As Boolean, ByVal element As T, ByVal position As Integer, ByVal total As Integer, ByVal blockId As Guid)
            If bClearCollectionBefore Then Clear()
            If position = 0 Then OnBeginLoadData(New BeginLoadDataEventArgs(total, blockId))
            BeginMajSync()
            Try
                Dim processed As T = ProcessLoadingElement(element)
                If CheckElementLoading(processed) Then Add(processed)
            Finally
                EndMajSync()
            End Try
            OnDataLoading(New DataLoadingEventArgs(position + 1, total, blockId))
            If position + 1 >= total Then OnEndLoadData(New EndLoadDataEventArgs(blockId))
        End Sub

        Protected Sub OnBeginLoadData(ByVal e As BeginLoadDataEventArgs)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.BeginLoadData, e))
        End Sub

        Protected Sub OnDataLoading(ByVal e As DataLoadingEventArgs)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.DataLoading, e))
        End Sub

        Protected Sub OnEndLoadData(ByVal e As EndLoadDataEventArgs)
            OnDataProcessingEventOccured(New DataProcessingEventArgs(DataProcessingEventType.EndLoadData, e))
        End Sub

        Protected Overridable Sub OnDataProcessingEventOccured(ByVal e As DataProcessingEventArgs)
            RaiseEvent DataProcessingEventOccured(Me, e)
        End Sub
#End Region

#Region " Liaison des évènements "
        ''' <summary>
        ''' Relie <paramref name="handler"/> au chargement de <paramref name="col"/> et aux
        ''' exécutions de requête de <paramref name="worker"/>. Sans effet si handler est Nothing.
        ''' </summary>
        Protected Shared Sub ConnectDataProcessingEvents(ByVal col As BaseDataEntityCollection(Of T), ByVal worker As DBWorker, ByVal handler As EventHandler(Of DataProcessingEventArgs))
            If handler Is Nothing Then Return
            If col IsNot Nothing Then AddHandler col.DataProcessingEventOccured, handler
            DataProcessingEventsConnector.Connect(worker, handler)
        End Sub

        ''' <summary>Relie <paramref name="handler"/> au chargement de <paramref name="col"/> seulement.</summary>
        Protected Shared Sub ConnectDataProcessingEvents(ByVal col As BaseDataEntityCollection(Of T), ByVal handler As EventHandler(Of DataProcessingEventArgs))
            ConnectDataProcessingEvents(col, Nothing, handler)
        End Sub

        Protected Shared Sub DisconnectDataProcessingEvents(ByVal col As BaseDataEntityCollection(Of T), ByVal handler As EventHandler(Of DataProcessingEventArgs))
            DisconnectDataProcessingEvents(col, Nothing, handler)
        End Sub

        ''' <summary>Relie <paramref name="handler"/> aux exécutions de requête de <paramref name="worker"/> seulement.</summary>
        Protected Shared Sub ConnectDataProcessingEvents(ByVal worker As DBWorker, ByVal handler As EventHandler(Of DataProcessingEventArgs))
            ConnectDataProcessingEvents(Nothing, worker, handler)
        End Sub

        Protected Shared Sub DisconnectDataProcessingEvents(ByVal worker As DBWorker, ByVal handler As EventHandler(Of DataProcessingEventArgs))
            DisconnectDataProcessingEvents(Nothing, worker, handler)
        End Sub

        ''' <summary>
        ''' Défait la liaison faite par <see cref="ConnectDataProcessingEvents"/>. La collection
        ''' peut être Nothing (chargement échoué) : la liaison au worker est quand même défaite.
        ''' </summary>
        Protected Shared Sub DisconnectDataProcessingEvents(ByVal col As BaseDataEntityCollection(Of T), ByVal worker As DBWorker, ByVal handler As EventHandler(Of DataProcessingEventArgs))
            If handler Is Nothing Then Return
            If col IsNot Nothing Then RemoveHandler col.DataProcessingEventOccured, handler
            DataProcessingEventsConnector.Disconnect(worker, handler)
        End Sub
#End Region

    End Class

End Namespace
