' Provides an abstract base for extractors that re-raises query-execution and data-loading
' notifications from database objects to its own subscribers, while tracking whether a query or a
' load is in progress. Derived classes attach a data source with ConnectDataEvents, whose private
' handlers forward each event to the matching protected On method. A source that publishes only
' the combined event can be routed through HandleBaseFormEvents instead, which dispatches on the
' event type. Each On method updates a state flag, raises the typed event, then raises
' DataProcessingEventOccured wrapping the same arguments, so a listener on both receives each
' notification on each. The organisme and prestation codes fixed at construction are resolved to
' objects on every access.
Imports Lordaren.InterServices.Objets
Imports System.Diagnostics

Namespace Process.Extractions
	''' <summary>
	''' Can only be instantiated through a derived class, since the only constructor is protected.
	''' </summary>
	Public MustInherit Class BaseExtractPrestation
		Inherits Object
		Implements IDisposable
		Implements GallaTor.Data.IDataProcesssingEvents
		Implements IBaseCommandeExtractor

#Region " Variables privées "
		''' <summary>
		''' Set once in the constructor and guaranteed non-null there; InternalOrganisme looks it up
		''' again on each read.
		''' </summary>
		Private ReadOnly _CodeOrganisme As String
		Private ReadOnly _CodePrestation As String
#End Region  'Variables privées

#Region " Evenements " 

#Region " IDataProcessingEvents "
		''' <summary>
		''' Raised after every typed event below, carrying its event type and the original
		''' arguments, so one handler can follow the whole sequence.
		''' </summary>
		Public Event DataProcessingEventOccured(ByVal sender As Object, ByVal e As GallaTor.Data.DataProcessingEventArgs) Implements GallaTor.Data.IDataProcesssingEvents.DataProcessingEventOccured
		Public Event BeginExecQuery(ByVal sender As Object, ByVal e As GallaTor.Data.BeginExecQueryEventArgs) Implements GallaTor.Data.IDataQueryExecEvents.BeginExecQuery
		Public Event EndExecQuery(ByVal sender As Object, ByVal e As GallaTor.Data.EndExecQueryEventArgs) Implements GallaTor.Data.IDataQueryExecEvents.EndExecQuery
		Public Event ExecQueryError(ByVal sender As Object, ByVal e As GallaTor.Data.ExecQueryErrorEventArgs) Implements GallaTor.Data.IDataQueryExecEvents.ExecQueryError
		Public Event BeginLoadData(ByVal sender As Object, ByVal e As GallaTor.Data.BeginLoadDataEventArgs) Implements GallaTor.Data.IDataLoading.BeginLoadData
		Public Event DataLoading(ByVal sender As Object, ByVal e As GallaTor.Data.DataLoadingEventArgs) Implements GallaTor.Data.IDataLoading.DataLoading
		Public Event EndLoadData(ByVal sender As Object, ByVal e As GallaTor.Data.EndLoadDataEventArgs) Implements GallaTor.Data.IDataLoading.EndLoadData

		Protected Overridable Sub OnDataProcessingEventOccured(ByVal e As GallaTor.Data.DataProcessingEventArgs)
			RaiseEvent DataProcessingEventOccured(Me, e)
		End Sub

		Protected Overridable Sub OnBeginExecQuery(ByVal e As GallaTor.Data.BeginExecQueryEventArgs)
			' The flag is set before raising, so handlers of BeginExecQuery already read
			' IsExecutingQuery as True.
			_IsExecutingQuery = True
			RaiseEvent BeginExecQuery(Me, e)

			' The wrapper holds the same argument object that typed listeners received, so changes
			' made to it by a typed handler are visible here.
			OnDataProcessingEventOccured(New GallaTor.Data.DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.BeginExecQuery, e))
		End Sub
		Protected Overridable Sub OnEndExecQuery(ByVal e As GallaTor.Data.EndExecQueryEventArgs)
			_IsExecutingQuery = False
			RaiseEvent EndExecQuery(Me, e)

			OnDataProcessingEventOccured(New GallaTor.Data.DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.EndExecQuery, e))
		End Sub
		Protected Overridable Sub OnExecQueryError(ByVal e As GallaTor.Data.ExecQueryErrorEventArgs)
			' An error clears the flag just as EndExecQuery does, so a failed query does not leave
			' IsExecutingQuery stuck at True.
			_IsExecutingQuery = False
			RaiseEvent ExecQueryError(Me, e)

			OnDataProcessingEventOccured(New GallaTor.Data.DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.ExecQueryError, e))
		End Sub
		Protected Overridable Sub OnBeginLoadData(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
			_IsDataLoading = True
			RaiseEvent BeginLoadData(Me, e)

			OnDataProcessingEventOccured(New GallaTor.Data.DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.BeginLoadData, e))
		End Sub
		Protected Overridable Sub OnDataLoading(ByVal e As GallaTor.Data.DataLoadingEventArgs)
			' Progress notifications also set the flag, so it reads True during loading even if
			' BeginLoadData was never received.
			_IsDataLoading = True
			RaiseEvent DataLoading(Me, e)

			OnDataProcessingEventOccured(New GallaTor.Data.DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.DataLoading, e))
		End Sub
		Protected Overridable Sub OnEndLoadData(ByVal e As GallaTor.Data.EndLoadDataEventArgs)
			_IsDataLoading = False
			RaiseEvent EndLoadData(Me, e)

			OnDataProcessingEventOccured(New GallaTor.Data.DataProcessingEventArgs(GallaTor.Objets.Core.DataProcessingEventType.EndLoadData, e))
		End Sub

		Private _IsDataLoading As Boolean = False
		Public ReadOnly Property IsDataLoading() As Boolean Implements GallaTor.Data.IDataLoading.IsDataLoading
			Get
				Return _IsDataLoading
			End Get
		End Property

		Private _IsExecutingQuery As Boolean = False
		Public ReadOnly Property IsExecutingQuery() As Boolean Implements GallaTor.Data.IDataQueryExecEvents.IsExecutingQuery
			Get
				Return _IsExecutingQuery
			End Get
		End Property
#End Region  'IDataProcessingEvents

#End Region  'Evenements

#Region " Constructeur "
		''' <summary>
		''' Null codes raise ArgumentNullException; empty strings are accepted and only fail later,
		''' if at all, when the lookups run.
		''' </summary>
		Protected Sub New(ByVal codeOrganisme As String, ByVal codePrestation As String)
			MyBase.New()

			If (codeOrganisme Is Nothing) Then Throw New ArgumentNullException("codeOrganisme")
			If (codePrestation Is Nothing) Then Throw New ArgumentNullException("codePrestation")
			_CodeOrganisme = codeOrganisme
			_CodePrestation = codePrestation
		End Sub
#End Region  'Constructeur

#Region " Méthodes publiques "
		''' <summary>
		''' Delegates to the overridable hook, so derived classes change the answer without
		''' re-implementing the interface member; the base answer is False.
		''' </summary>
		Public Function EstFacturationSpeciale(ByVal an As GallaTor.Objets.References.Annee, ByVal periode As String) As Boolean Implements IBaseCommandeExtractor.EstFacturationSpeciale
			Return InternalEstFacturationSpeciale(an, periode)
		End Function
#End Region  'Méthodes publiques

#Region " Méthodes privées "
		Protected ReadOnly Property InternalOrganisme() As InterServices.Objets.Organisme
			Get
				' No caching: each access performs the lookup again from the stored code.
				Return Organisme.GetOrganisme(_CodeOrganisme)
			End Get
		End Property
		Protected ReadOnly Property InternalPrestation() As Lordaren.Facturation.Objets.Prestation
			Get
				' Resolves the organisme first and passes it to the prestation lookup, so each
				' read of this property triggers both lookups.
				Return Facturation.Objets.Prestation.GetPrestation(InternalOrganisme, _CodePrestation)
			End Get
		End Property
		''' <summary>
		''' Pair each call with DisconnectDataEvents on the same source; calling this twice attaches
		''' each handler twice, and every event is then forwarded and re-raised twice.
		''' </summary>
		Protected Sub ConnectDataEvents(ByVal dbProcessEvent As GallaTor.Data.IDataProcesssingEvents)
			If (dbProcessEvent Is Nothing) Then Throw New ArgumentNullException("dbProcessEvent")
			AddHandler dbProcessEvent.BeginExecQuery, AddressOf HandleBeginExecQuery
			AddHandler dbProcessEvent.EndExecQuery, AddressOf HandleEndExecQuery
			AddHandler dbProcessEvent.ExecQueryError, AddressOf HandleExecQueryError
			AddHandler dbProcessEvent.BeginLoadData, AddressOf HandleBeginLoadData
			AddHandler dbProcessEvent.DataLoading, AddressOf HandleDataLoading
			AddHandler dbProcessEvent.EndLoadData, AddressOf HandleEndLoadData
		End Sub
		''' <summary>
		''' Removes the same delegates added by ConnectDataEvents, which also stops the source from
		''' holding a reference to this instance through its handlers.
		''' </summary>
		Protected Sub DisconnectDataEvents(ByVal dbProcessEvent As GallaTor.Data.IDataProcesssingEvents)
			If (dbProcessEvent Is Nothing) Then Throw New ArgumentNullException("dbProcessEvent")
			RemoveHandler dbProcessEvent.BeginExecQuery, AddressOf HandleBeginExecQuery
			RemoveHandler dbProcessEvent.EndExecQuery, AddressOf HandleEndExecQuery
			RemoveHandler dbProcessEvent.ExecQueryError, AddressOf HandleExecQueryError
			RemoveHandler dbProcessEvent.BeginLoadData, AddressOf HandleBeginLoadData
			RemoveHandler dbProcessEvent.DataLoading, AddressOf HandleDataLoading
			RemoveHandler dbProcessEvent.EndLoadData, AddressOf HandleEndLoadData
		End Sub

		''' <summary>
		''' Override to report special billing for a given year and period.
		''' </summary>
		Protected Overridable Function InternalEstFacturationSpeciale(ByVal an As GallaTor.Objets.References.Annee, ByVal periode As String) As Boolean
			Return False
		End Function

		''' <summary>
		''' A null wrapper or null inner arguments is ignored, as is any event type not listed. For
		''' EndExecQuery with EndExecQueryEventArgs, OnEndExecQuery clears the flag, raises
		''' EndExecQuery, then raises a new combined event. If the inner arguments do not match the
		''' stated type, CType throws InvalidCastException.
		''' </summary>
		Protected Sub HandleBaseFormEvents(ByVal sender As Object, ByVal e As GallaTor.Data.DataProcessingEventArgs)
			If (e IsNot Nothing AndAlso e.EventArgs IsNot Nothing) Then
				Select Case e.EventType
					Case GallaTor.Objets.Core.DataProcessingEventType.BeginExecQuery
						OnBeginExecQuery(CType(e.EventArgs, GallaTor.Data.BeginExecQueryEventArgs))

					Case GallaTor.Objets.Core.DataProcessingEventType.EndExecQuery
						OnEndExecQuery(CType(e.EventArgs, GallaTor.Data.EndExecQueryEventArgs))

					Case GallaTor.Objets.Core.DataProcessingEventType.ExecQueryError
						OnExecQueryError(CType(e.EventArgs, GallaTor.Data.ExecQueryErrorEventArgs))

					Case GallaTor.Objets.Core.DataProcessingEventType.BeginLoadData
						OnBeginLoadData(CType(e.EventArgs, GallaTor.Data.BeginLoadDataEventArgs))

					Case GallaTor.Objets.Core.DataProcessingEventType.DataLoading
						OnDataLoading(CType(e.EventArgs, GallaTor.Data.DataLoadingEventArgs))

					Case GallaTor.Objets.Core.DataProcessingEventType.EndLoadData
						OnEndLoadData(CType(e.EventArgs, GallaTor.Data.EndLoadDataEventArgs))
				End Select
			End If
		End Sub
		''' <summary>
		''' The original sender is dropped; subscribers of the re-raised events see this instance as
		''' sender.
		''' </summary>
		Private Sub HandleBeginExecQuery(ByVal sender As Object, ByVal e As GallaTor.Data.BeginExecQueryEventArgs)
			OnBeginExecQuery(e)
		End Sub
		Private Sub HandleEndExecQuery(ByVal sender As Object, ByVal e As GallaTor.Data.EndExecQueryEventArgs)
			OnEndExecQuery(e)
		End Sub
		Private Sub HandleExecQueryError(ByVal sender As Object, ByVal e As GallaTor.Data.ExecQueryErrorEventArgs)
			OnExecQueryError(e)
		End Sub
		Private Sub HandleBeginLoadData(ByVal sender As Object, ByVal e As GallaTor.Data.BeginLoadDataEventArgs)
			OnBeginLoadData(e)
		End Sub
		Private Sub HandleDataLoading(ByVal sender As Object, ByVal e As GallaTor.Data.DataLoadingEventArgs)
			OnDataLoading(e)
		End Sub
		Private Sub HandleEndLoadData(ByVal sender As Object, ByVal e As GallaTor.Data.EndLoadDataEventArgs)
			OnEndLoadData(e)
		End Sub
#End Region  'Méthodes privées

#Region " IDisposable "
		Private _DisposedValue As Boolean = False        ' Pour détecter les appels redondants

		' IDisposable
		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			' The disposing branch is empty, so the base releases nothing; overrides of
			' Dispose(Boolean) carry any cleanup, and the flag makes repeated calls here no-ops.
			If Not Me._DisposedValue Then
				If disposing Then
				End If
			End If
			Me._DisposedValue = True
		End Sub

		' Ce code a été ajouté par Visual Basic pour implémenter correctement le modèle d'élimination pouvant être
		' exécuté même en cas d'erreur de conception.  Placez le code de nettoyage dans Dispose(ByVal disposing As Boolean).
		Public Sub Dispose() Implements IDisposable.Dispose
			' Ne modifiez pas ce code.  Placez le code de nettoyage dans Dispose(ByVal disposing As Boolean).
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub
#End Region

	End Class
End Namespace
'Lordaren.Facturation.Process.Extractions
