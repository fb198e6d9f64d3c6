Namespace GallaTor.Data

	''' <summary>
	''' Les six événements spécifiques plus l'événement combiné qui les relaie tous.
	''' </summary>
	Public Interface IDataProcesssingEvents
		Inherits IDataQueryExecEvents, IDataLoading

		Event DataProcessingEventOccured As EventHandler(Of DataProcessingEventArgs)
	End Interface

End Namespace
