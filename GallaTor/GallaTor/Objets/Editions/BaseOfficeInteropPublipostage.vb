Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Editions.SqlServer
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A publipostage: the documents of one model printed for entities of type TEntity. The
    ''' entities to print are added one at a time or found by a mass search; the documents already
    ''' printed can be reminded or wait for an answer. For each entity, the groups of documents the
    ''' derived class gives for the mode (<see cref="OnLoadingGroupeDocuments"/>) record their
    ''' printing in the history, then their Word documents and reports are written and printed.
    ''' The screen running it is driven through the UI events (hourglass, progress bar, status bar,
    ''' choice of the printer).
    ''' </summary>
    Public MustInherit Class BaseOfficeInteropPublipostage(Of TEntity As DataEntity)
        Inherits UIComplientObject
        Implements IBasePublipostage, ICapaciteEdition, IDisposable

#Region " Champs "

        Private ReadOnly _Items As New PublipostageElementCollection(Of TEntity)
        Private ReadOnly _RelanceItems As New PublipostageElementCollection(Of BaseEditHisto)
        Private ReadOnly _AttenteReponseItems As New PublipostageElementCollection(Of BaseEditHistoView)
        ' Mode of the history entries of the elements loaded: a mass search or a one-off choice.
        Private _ModeElements As ModeEdition = ModeEdition.Ponctuelle
        Private _AvecSuiviReponse As Boolean
        Private _IsPrinting As Boolean
        Private _IsExecutingQuery As Boolean
        Private _IsDataLoading As Boolean
        Private _NombreElementProcessed As Integer
        Private _NombreElementPrinted As Integer
        ' Groups of documents the printings used: their documents are closed on Dispose.
        Private ReadOnly _GroupesCharges As New HashSet(Of BaseOfficeGroupeDocument(Of TEntity))

#End Region

        Protected Sub New()
        End Sub

#Region " Evènements "

        Public Event EditMasseLoaded As EventHandler Implements IBasePublipostage.EditMasseLoaded
        Public Event NoMasseData As EventHandler Implements IBasePublipostage.NoMasseData
        Public Event RelanceDataLoaded As EventHandler Implements IBasePublipostage.RelanceDataLoaded
        Public Event NoRelanceData As EventHandler Implements IBasePublipostage.NoRelanceData
        Public Event ReponseDataLoaded As EventHandler Implements IBasePublipostage.ReponseDataLoaded
        Public Event NoReponseData As EventHandler Implements IBasePublipostage.NoReponseData

        Public Event DataProcessingEventOccured As EventHandler(Of DataProcessingEventArgs) Implements IDataProcesssingEvents.DataProcessingEventOccured
        Public Event BeginExecQuery As EventHandler(Of BeginExecQueryEventArgs) Implements IDataQueryExecEvents.BeginExecQuery
        Public Event EndExecQuery As EventHandler(Of EndExecQueryEventArgs) Implements IDataQueryExecEvents.EndExecQuery
        Public Event ExecQueryError As EventHandler(Of ExecQueryErrorEventArgs) Implements IDataQueryExecEvents.ExecQueryError
        Public Event BeginLoadData As EventHandler(Of BeginLoadDataEventArgs) Implements IDataLoading.BeginLoadData
        Public Event DataLoading As EventHandler(Of DataLoadingEventArgs) Implements IDataLoading.DataLoading
        Public Event EndLoadData As EventHandler(Of EndLoadDataEventArgs) Implements IDataLoading.EndLoadData
        ''' <summary>Raised for each entity whose documents were printed (or saved).</summary>
        Public Event RecordPrinted As EventHandler(Of EntityEventArgs(Of TEntity))

        ''' <summary>
        ''' Relays the progress of a loading made for the publipostage (to be given to the loaders:
        ''' AddressOf HandleDataProcessingEvents).
        ''' </summary>
        Protected Sub HandleDataProcessingEvents(ByVal sender As Object, ByVal e As DataProcessingEventArgs)
            If e Is Nothing Then Return
            Select Case e.EventType
                Case DataProcessingEventType.BeginExecQuery, DataProcessingEventType.EclaExecQueryBegin
                    _IsExecutingQuery = True
                    RaiseEvent BeginExecQuery(Me, TryCast(e.EventArgs, BeginExecQueryEventArgs))
                Case DataProcessingEventType.EndExecQuery, DataProcessingEventType.EclaExecQueryEnd
                    _IsExecutingQuery = False
                    RaiseEvent EndExecQuery(Me, TryCast(e.EventArgs, EndExecQueryEventArgs))
                Case DataProcessingEventType.ExecQueryError, DataProcessingEventType.EclaExecQueryError
                    _IsExecutingQuery = False
                    RaiseEvent ExecQueryError(Me, TryCast(e.EventArgs, ExecQueryErrorEventArgs))
                Case DataProcessingEventType.BeginLoadData, DataProcessingEventType.EclaLoadDataBegin
                    _IsDataLoading = True
                    RaiseEvent BeginLoadData(Me, TryCast(e.EventArgs, BeginLoadDataEventArgs))
                Case DataProcessingEventType.DataLoading, DataProcessingEventType.EclaLoadData
                    RaiseEvent DataLoading(Me, TryCast(e.EventArgs, DataLoadingEventArgs))
                Case DataProcessingEventType.EndLoadData, DataProcessingEventType.EclaLoadDataEnd
                    _IsDataLoading = False
                    RaiseEvent EndLoadData(Me, TryCast(e.EventArgs, EndLoadDataEventArgs))
            End Select
            RaiseEvent DataProcessingEventOccured(Me, e)
        End Sub

        Public ReadOnly Property IsExecutingQuery As Boolean Implements IDataQueryExecEvents.IsExecutingQuery
            Get
                Return _IsExecutingQuery
            End Get
        End Property

        Public ReadOnly Property IsDataLoading As Boolean Implements IDataLoading.IsDataLoading
            Get
                Return _IsDataLoading
            End Get
        End Property

#End Region

#Region " Capacités "

        Public MustOverride ReadOnly Property CodeModele As Integer Implements ICapaciteEdition.CodeModele

        Public MustOverride ReadOnly Property Titre As String Implements ICapaciteEdition.Titre

        ''' <summary>Whether a printed document can be printed again from the history (no by default).</summary>
        Public Overridable ReadOnly Property HasReedition As Boolean Implements ICapaciteEdition.HasReedition
            Get
                Return False
            End Get
        End Property

        ''' <summary>Whether the model is offered in the lists of documents (yes by default).</summary>
        Public Overridable ReadOnly Property ShowInList As Boolean Implements ICapaciteEdition.ShowInList
            Get
                Return True
            End Get
        End Property

        Public Overridable ReadOnly Property CanEditMasse As Boolean Implements ICapaciteEdition.CanEditMasse
            Get
                Return CheckInterface(GetType(IEditionMasse))
            End Get
        End Property

        Public Overridable ReadOnly Property CanEditPonctuelle As Boolean Implements ICapaciteEdition.CanEditPonctuelle
            Get
                Return CheckInterface(GetType(IEditionPonctuelle(Of TEntity)))
            End Get
        End Property

        Public Overridable ReadOnly Property CanEditRelance As Boolean Implements ICapaciteEdition.CanEditRelance
            Get
                Return CheckInterface(GetType(IEditionRelance))
            End Get
        End Property

        Public Overridable ReadOnly Property CanSuiviReponse As Boolean Implements ICapaciteEdition.CanSuiviReponse
            Get
                Return CheckInterface(GetType(ISuiviReponse))
            End Get
        End Property

        ''' <summary>Whether the publipostage implements <paramref name="interfaceType"/>.</summary>
        Protected Function CheckInterface(ByVal interfaceType As Type) As Boolean
            Return CheckInterface(interfaceType, False)
        End Function

        ''' <summary>
        ''' Whether the publipostage implements <paramref name="interfaceType"/>; with
        ''' <paramref name="anyGenericArgument"/>, a generic interface matches whatever its type argument.
        ''' </summary>
        Protected Function CheckInterface(ByVal interfaceType As Type, ByVal anyGenericArgument As Boolean) As Boolean
            If interfaceType Is Nothing Then Return False
            If Not anyGenericArgument OrElse Not interfaceType.IsGenericType Then Return interfaceType.IsAssignableFrom(Me.GetType())
            Dim definition As Type = interfaceType.GetGenericTypeDefinition()
            Return Me.GetType().GetInterfaces().Any(Function(i) i.IsGenericType AndAlso i.GetGenericTypeDefinition() Is definition)
        End Function

        ''' <summary>
        ''' Whether the user chooses the groups of documents to print (the screen's options dialog)
        ''' before a printing starts (no by default).
        ''' </summary>
        Protected Overridable ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Whether Word is shown (one session per entity) while the documents are written.</summary>
        Protected Overridable ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
            Get
                Return False
            End Get
        End Property

#End Region

#Region " Suivi et compteurs "

        Public Property AvecSuiviReponse As Boolean Implements IBasePublipostage.AvecSuiviReponse
            Get
                Return _AvecSuiviReponse
            End Get
            Set(ByVal value As Boolean)
                _AvecSuiviReponse = value
            End Set
        End Property

        Public ReadOnly Property AutoriseChoixSuivi As Boolean Implements IBasePublipostage.AutoriseChoixSuivi
            Get
                Return CanSuiviReponse
            End Get
        End Property

        Public ReadOnly Property IsPrinting As Boolean Implements IBasePublipostage.IsPrinting
            Get
                Return _IsPrinting
            End Get
        End Property

        Public ReadOnly Property NombreTotal As Integer Implements IBasePublipostage.NombreTotal
            Get
                Return _Items.Count
            End Get
        End Property

        ''' <summary>Elements the last printing (or saving) went through, the one it stopped on included.</summary>
        Public ReadOnly Property NombreElementProcessed As Integer
            Get
                Return _NombreElementProcessed
            End Get
        End Property

        ''' <summary>Elements the last printing (or saving) printed (or saved).</summary>
        Public ReadOnly Property NombreElementPrinted As Integer
            Get
                Return _NombreElementPrinted
            End Get
        End Property

        Public ReadOnly Property NombreTotalSelectionne As Integer Implements IBasePublipostage.NombreTotalSelectionne
            Get
                Return _Items.SelectedItems.Count
            End Get
        End Property

        Public ReadOnly Property NombreTotalRelance As Integer Implements IBasePublipostage.NombreTotalRelance
            Get
                Return _RelanceItems.Count
            End Get
        End Property

        Public ReadOnly Property NombreTotalRelanceSelectionne As Integer Implements IBasePublipostage.NombreTotalRelanceSelectionne
            Get
                Return _RelanceItems.SelectedItems.Count
            End Get
        End Property

        ''' <summary>The entities loaded for printing.</summary>
        Public ReadOnly Property Items As PublipostageElementCollection(Of TEntity)
            Get
                Return _Items
            End Get
        End Property

        Public ReadOnly Property UntypedItems As IEntityCollection Implements IBasePublipostage.UntypedItems
            Get
                Return _Items
            End Get
        End Property

        Public ReadOnly Property UntypedAttenteReponseItems As IEntityCollection Implements IBasePublipostage.UntypedAttenteReponseItems
            Get
                Return _AttenteReponseItems
            End Get
        End Property

        Public ReadOnly Property UntypdedRelanceItems As IEntityCollection Implements IBasePublipostage.UntypdedRelanceItems
            Get
                Return _RelanceItems
            End Get
        End Property

        ''' <summary>Selects every element of the three lists.</summary>
        Public Sub SelectAll() Implements IBasePublipostage.SelectAll
            _Items.SelectAll()
            _RelanceItems.SelectAll()
            _AttenteReponseItems.SelectAll()
            ParentCompteElements()
        End Sub

        Public Sub SelectNone() Implements IBasePublipostage.SelectNone
            _Items.SelectNone()
            _RelanceItems.SelectNone()
            _AttenteReponseItems.SelectNone()
            ParentCompteElements()
        End Sub

#End Region

#Region " Eléments "

        ''' <summary>Whether <paramref name="entity"/> can be printed: not yet in the list.</summary>
        Protected Overridable Function CheckElementValidity(ByVal entity As TEntity) As Boolean
            Return entity IsNot Nothing AndAlso Not _Items.Contains(entity)
        End Function

        ''' <summary>Adds <paramref name="entity"/>, selected, when it can be printed.</summary>
        Protected Sub InternalAjouterElement(ByVal entity As TEntity)
            If Not CheckElementValidity(entity) Then Return
            _ModeElements = ModeEdition.Ponctuelle
            entity.Selected = True
            _Items.Add(entity)
            ParentCompteElements()
        End Sub

        ''' <summary>Empties the list of the entities to print.</summary>
        Public Sub ClearItems()
            _Items.Clear()
            ParentCompteElements()
        End Sub

        Protected Sub InternalSupprimerElement(ByVal entity As TEntity)
            If entity Is Nothing Then Return
            _Items.Remove(entity)
            ParentCompteElements()
        End Sub

        ''' <summary>
        ''' Replaces the list by the entities a mass search found that can be printed, then raises
        ''' EditMasseLoaded, or NoMasseData when none is left.
        ''' </summary>
        Protected Sub InternalRechercheMasseResult(ByVal results As IEnumerable(Of TEntity))
            _Items.Clear()
            _ModeElements = ModeEdition.Masse
            If results IsNot Nothing Then
                For Each entity As TEntity In results
                    If CheckElementValidity(entity) Then _Items.Add(entity)
                Next
            End If
            If _Items.Count = 0 Then
                RaiseEvent NoMasseData(Me, EventArgs.Empty)
            Else
                RaiseEvent EditMasseLoaded(Me, EventArgs.Empty)
            End If
            ParentCompteElements()
        End Sub

        Protected Sub InternalAjouterElementRelance(ByVal edit As BaseEditHisto)
            If edit Is Nothing OrElse _RelanceItems.Contains(edit) Then Return
            edit.Selected = True
            _RelanceItems.Add(edit)
            ParentCompteElements()
        End Sub

        Protected Sub InternalSupprimerElementRelance(ByVal edit As BaseEditHisto)
            If edit Is Nothing Then Return
            _RelanceItems.Remove(edit)
            ParentCompteElements()
        End Sub

        ''' <summary>
        ''' Replaces the documents to remind by <paramref name="datas"/> (the documents of the
        ''' history found, or Nothing), then raises RelanceDataLoaded or NoRelanceData.
        ''' </summary>
        Protected Sub InternalRechercheRelanceResult(ByVal datas As IEntityCollection)
            _RelanceItems.Clear()
            If datas IsNot Nothing Then
                For Each value As Object In DirectCast(datas, IEnumerable)
                    Dim edit As BaseEditHisto = TryCast(value, BaseEditHisto)
                    If edit IsNot Nothing AndAlso Not _RelanceItems.Contains(edit) Then _RelanceItems.Add(edit)
                Next
            End If
            If _RelanceItems.Count = 0 Then
                RaiseEvent NoRelanceData(Me, EventArgs.Empty)
            Else
                RaiseEvent RelanceDataLoaded(Me, EventArgs.Empty)
            End If
            ParentCompteElements()
        End Sub

        ''' <summary>
        ''' Replaces the documents waiting for an answer by <paramref name="historique"/> (views of
        ''' the history, or Nothing), then raises ReponseDataLoaded or NoReponseData.
        ''' </summary>
        Protected Sub InternalRechercheNonReponseResult(ByVal historique As IEntityCollection)
            _AttenteReponseItems.Clear()
            If historique IsNot Nothing Then
                For Each value As Object In DirectCast(historique, IEnumerable)
                    Dim view As BaseEditHistoView = TryCast(value, BaseEditHistoView)
                    If view IsNot Nothing Then _AttenteReponseItems.Add(view)
                Next
            End If
            If _AttenteReponseItems.Count = 0 Then
                RaiseEvent NoReponseData(Me, EventArgs.Empty)
            Else
                RaiseEvent ReponseDataLoaded(Me, EventArgs.Empty)
            End If
            ParentCompteElements()
        End Sub

        ''' <summary>
        ''' Records the answer <paramref name="codeReponse"/> on each selected document waiting
        ''' for one; the documents stored leave the list.
        ''' </summary>
        Protected Sub InternalEnregistreReponse(ByVal codeReponse As String)
            For Each view As BaseEditHistoView In _AttenteReponseItems.SelectedItems
                Dim sqlView As SqlServerBaseEditHistoView = TryCast(view, SqlServerBaseEditHistoView)
                If sqlView IsNot Nothing Then sqlView.EnregistreReponse(codeReponse)
                If UpdateEditToDatabase(view) Then _AttenteReponseItems.Remove(view)
            Next
            ParentCompteElements()
        End Sub

        ''' <summary>Stores a document of the history changed through its view.</summary>
        Protected Overridable Function UpdateEditToDatabase(ByVal edit As IEditHistoView) As Boolean
            Dim entity As IEntitySaveSupport = TryCast(edit, IEntitySaveSupport)
            Return entity IsNot Nothing AndAlso entity.SaveToDatabase()
        End Function

#End Region

#Region " Impression "

        ''' <summary>The entity a document of the history was printed for.</summary>
        Protected MustOverride Function LoadEntity(ByVal edit As IEditHisto) As TEntity

        ''' <summary>Gives the groups of documents printed in the mode of <paramref name="e"/>.</summary>
        Protected Overridable Sub OnLoadingGroupeDocuments(ByVal e As LoadingGroupeDocumentsEventArgs(Of TEntity))
        End Sub

        Public Sub Print() Implements IBasePublipostage.Print
            Print(_AvecSuiviReponse)
        End Sub

        Public Sub Print(ByVal avecSuiviReponse As Boolean) Implements IBasePublipostage.Print
            Print(avecSuiviReponse, True, Nothing)
        End Sub

        ''' <summary>
        ''' Prints the documents for each selected entity (with AllowChooseDocuments, the groups the
        ''' user keeps) and records them in the history; the entities printed are unselected.
        ''' </summary>
        Public Sub Print(ByVal avecSuiviReponse As Boolean, ByVal choosePrinter As Boolean, ByVal ePrinter As ChoosePrinterEventArgs) Implements IBasePublipostage.Print
            Dim entities As List(Of TEntity) = _Items.SelectedItems
            If entities.Count = 0 Then Return
            Dim options As ChooseOptionsEventArgs = Nothing
            If AllowChooseDocuments Then
                options = New ChooseOptionsEventArgs()
                options.Documents.AddRange(LoadGroupes(ModeEditionDocument.Edition1).Select(Function(g) g.Titre))
                ParentChooseOptions(options)
                If options.Cancel Then Return
            End If
            If Not PreparePrinter(choosePrinter, ePrinter, entities.Count, ModeEditionDocument.Edition1) Then Return
            RunPrinting(entities.Count,
                        Function(entity As TEntity, application As WordApplication)
                            For Each groupe In LoadGroupes(ModeEditionDocument.Edition1)
                                If options IsNot Nothing AndAlso Not options.Documents.Contains(groupe.Titre) Then Continue For
                                If Not SaveEdition(groupe.CreerEditionInitiale(entity, _ModeElements, avecSuiviReponse)) Then Return False
                                PrintDocuments(groupe, entity, ModeEditionDocument.Edition1, Nothing, application)
                            Next
                            entity.Selected = False
                            Return True
                        End Function, entities, ePrinter)
        End Sub

        ''' <summary>
        ''' Prints a reminder of each selected document to remind and records it in the history;
        ''' the documents reminded leave the list.
        ''' </summary>
        Public Sub PrintRelance() Implements IBasePublipostage.PrintRelance
            Dim edits As List(Of BaseEditHisto) = _RelanceItems.SelectedItems
            If edits.Count = 0 Then Return
            Dim ePrinter As ChoosePrinterEventArgs = Nothing
            If Not PreparePrinter(True, ePrinter, edits.Count, ModeEditionDocument.Edition2) Then Return
            RunPrinting(edits.Count,
                        Function(edit As BaseEditHisto, application As WordApplication)
                            Dim entity As TEntity = LoadEntity(edit)
                            If entity Is Nothing Then Return False
                            For Each groupe In LoadGroupes(ModeEditionDocument.Edition2)
                                If Not SaveEdition(groupe.CreerEditionRelance(edit, _AvecSuiviReponse)) Then Return False
                                PrintDocuments(groupe, entity, ModeEditionDocument.Edition2, Nothing, application)
                            Next
                            _RelanceItems.Remove(edit)
                            Return True
                        End Function, edits, ePrinter)
        End Sub

        ''' <summary>Prints again the documents of the printing shown by <paramref name="edit"/>; nothing is recorded.</summary>
        Public Sub Reedition(ByVal edit As IEditHistoView) Implements IBasePublipostage.Reedition
            Dim view As SqlServerBaseEditHistoView = TryCast(edit, SqlServerBaseEditHistoView)
            If view Is Nothing OrElse view.InternalEditHisto Is Nothing Then Throw New ArgumentException("La réédition demande une vue de l'historique des éditions.", "edit")
            Dim entity As TEntity = LoadEntity(view.InternalEditHisto)
            If entity Is Nothing Then Return
            Dim ePrinter As ChoosePrinterEventArgs = Nothing
            Dim mode As ModeEditionDocument = If(view.Rang = 0, ModeEditionDocument.Reedition1, ModeEditionDocument.Reedition2)
            If Not PreparePrinter(True, ePrinter, 1, mode) Then Return
            RunPrinting(1,
                        Function(e As TEntity, application As WordApplication)
                            For Each groupe In LoadGroupes(mode)
                                PrintDocuments(groupe, e, mode, view, application)
                            Next
                            Return True
                        End Function, New List(Of TEntity) From {entity}, ePrinter)
        End Sub

        ''' <summary>Name (without extension) of the file the documents of <paramref name="item"/> are saved in.</summary>
        Protected Overridable Function SaveFileName(ByVal item As TEntity) As String
            Return item.IdentiteEntiteMetier
        End Function

        ''' <summary>Extension of the Word file the documents of <paramref name="item"/> are saved in.</summary>
        Protected Overridable Function SaveFileWordExtension(ByVal item As TEntity) As String
            Return "docx"
        End Function

        ''' <summary>
        ''' Writes the Word documents for each selected entity and saves them in
        ''' <paramref name="folder"/> (SaveFileName.SaveFileWordExtension) instead of printing them;
        ''' nothing is recorded in the history.
        ''' </summary>
        Public Sub SaveAsWordFile(ByVal folder As IO.DirectoryInfo)
            SaveAsWordFile(folder, False, False)
        End Sub

        ''' <summary>
        ''' As <see cref="SaveAsWordFile(IO.DirectoryInfo)"/>; with <paramref name="avecHistorique"/> each
        ''' document saved is recorded in the history as a printing is (with or without waiting for an answer).
        ''' </summary>
        Public Sub SaveAsWordFile(ByVal folder As IO.DirectoryInfo, ByVal avecHistorique As Boolean, ByVal avecSuiviReponse As Boolean)
            If folder Is Nothing Then Throw New ArgumentNullException("folder")
            Dim entities As List(Of TEntity) = _Items.SelectedItems
            If entities.Count = 0 Then Return
            RunPrinting(entities.Count,
                        Function(entity As TEntity, application As WordApplication)
                            Dim fichier As String = IO.Path.Combine(folder.FullName, SaveFileName(entity) & "." & SaveFileWordExtension(entity))
                            For Each groupe In LoadGroupes(ModeEditionDocument.Editer_fichier)
                                If avecHistorique AndAlso Not SaveEdition(groupe.CreerEditionInitiale(entity, _ModeElements, avecSuiviReponse)) Then Return False
                                For Each word In groupe.Documents.OfType(Of BaseWordInteropDocument(Of TEntity))()
                                    If word.LoadDocument(application, ModeEditionDocument.Editer_fichier) AndAlso
                                       Not word.WriteData(entity, ModeEditionDocument.Editer_fichier, Nothing).Cancel Then word.Document.SaveAs(fichier)
                                Next
                            Next
                            Return True
                        End Function, entities, Nothing)
        End Sub

        ''' <summary>
        ''' Tells the user what the printing of <paramref name="mode"/> needs (a duplex printer …)
        ''' just before the printer is asked; nothing by default.
        ''' </summary>
        Protected Overridable Sub PromptUserBeforePrinterChoice(ByVal mode As ModeEditionDocument)
        End Sub

        ''' <summary>Asks the printer unless one is given; False when the user cancels.</summary>
        Private Function PreparePrinter(ByVal choosePrinter As Boolean, ByRef ePrinter As ChoosePrinterEventArgs, ByVal nombre As Integer, ByVal mode As ModeEditionDocument) As Boolean
            If ePrinter Is Nothing AndAlso choosePrinter Then
                PromptUserBeforePrinterChoice(mode)
                ePrinter = New ChoosePrinterEventArgs()
                ParentChoosePrinter(ePrinter)
            End If
            If ePrinter Is Nothing Then Return True
            If ePrinter.CancelPrint Then Return False
            ePrinter.InitialisePrintProgressHandling(nombre)
            Return True
        End Function

        ''' <summary>
        ''' Runs <paramref name="printElement"/> for each element with the progress bar of the
        ''' screen and one Word session on the printer chosen; stops at the first element that fails.
        ''' </summary>
        Private Sub RunPrinting(Of TElement)(ByVal total As Integer, ByVal printElement As Func(Of TElement, WordApplication, Boolean), ByVal elements As IEnumerable(Of TElement), ByVal ePrinter As ChoosePrinterEventArgs)
            _IsPrinting = True
            ParentCursorSetHourglass()
            ParentProgressBarInitialize(total)
            Dim application As WordApplication = Nothing
            _NombreElementProcessed = 0
            _NombreElementPrinted = 0
            Try
                Dim position As Integer = 0
                For Each element As TElement In elements
                    _NombreElementProcessed += 1
                    If application Is Nothing OrElse OpenExternalApplicationOnEachElement Then
                        If application IsNot Nothing Then application.Dispose()
                        application = WordApplication.NewInstance()
                        application.OpenApplication(OpenExternalApplicationOnEachElement)
                        If ePrinter IsNot Nothing AndAlso Not String.IsNullOrEmpty(ePrinter.NewPrinter) Then application.ActivePrinter = ePrinter.NewPrinter
                    End If
                    If Not printElement(element, application) Then Exit For
                    position += 1
                    _NombreElementPrinted += 1
                    Dim entity As TEntity = TryCast(element, TEntity)
                    If entity IsNot Nothing Then RaiseEvent RecordPrinted(Me, New EntityEventArgs(Of TEntity)(entity))
                    If ePrinter IsNot Nothing Then ePrinter.ElementImprime()
                    ParentProgressBarSetValue(position)
                Next
            Finally
                If application IsNot Nothing AndAlso Not OpenExternalApplicationOnEachElement Then application.Dispose()
                _IsPrinting = False
                ParentProgressBarReset()
                ParentCursorSetDefaut()
                ParentResetAllStatusInfo()
                ParentCompteElements()
            End Try
        End Sub

        Private Function LoadGroupes(ByVal mode As ModeEditionDocument) As List(Of BaseOfficeGroupeDocument(Of TEntity))
            Dim e As New LoadingGroupeDocumentsEventArgs(Of TEntity)(mode)
            OnLoadingGroupeDocuments(e)
            _GroupesCharges.UnionWith(e.Groupes)
            Return e.Groupes
        End Function

        ''' <summary>Closes the documents the printings left open.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            For Each groupe In _GroupesCharges
                For Each document As IDisposable In groupe.Documents
                    document.Dispose()
                Next
            Next
            _GroupesCharges.Clear()
        End Sub

        ''' <summary>Stores a new history entry (none when the group keeps no history or the history is switched off).</summary>
        Private Shared Function SaveEdition(ByVal edit As IEditHisto) As Boolean
            If edit Is Nothing OrElse Not GallaTor.Config.ApplicationContext.HistorisationEnabled Then Return True
            Dim entity As IEntitySaveSupport = TryCast(edit, IEntitySaveSupport)
            Return entity Is Nothing OrElse entity.SaveToDatabase()
        End Function

        ''' <summary>Writes and prints each document of <paramref name="groupe"/> for <paramref name="entity"/>.</summary>
        Private Shared Sub PrintDocuments(ByVal groupe As BaseOfficeGroupeDocument(Of TEntity), ByVal entity As TEntity, ByVal mode As ModeEditionDocument,
                                          ByVal view As IEditHistoView, ByVal application As WordApplication)
            For Each document As IDisposable In groupe.Documents
                Dim word As BaseWordInteropDocument(Of TEntity) = TryCast(document, BaseWordInteropDocument(Of TEntity))
                If word IsNot Nothing Then
                    If word.LoadDocument(application, mode) AndAlso Not word.WriteData(entity, mode, view).Cancel Then word.PrintOut()
                    Continue For
                End If
                Dim etat As BaseEtatDocument(Of TEntity) = TryCast(document, BaseEtatDocument(Of TEntity))
                If etat IsNot Nothing AndAlso etat.LoadEtat(mode) AndAlso Not etat.WriteData(entity, mode, view).Cancel Then etat.PrintOut()
            Next
        End Sub

#End Region

    End Class

End Namespace
