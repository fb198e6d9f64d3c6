Namespace GallaTor.Data

	''' <summary>
	''' Événements de chargement de données.
	''' </summary>
	Public Interface IDataLoading
		Event BeginLoadData As EventHandler(Of BeginLoadDataEventArgs)
		Event DataLoading As EventHandler(Of DataLoadingEventArgs)
		Event EndLoadData As EventHandler(Of EndLoadDataEventArgs)

		''' <summary>
		''' Lets callers check whether loading is under way without tracking the three events; each
		''' implementer decides when it changes.
		''' </summary>
		ReadOnly Property IsDataLoading As Boolean
	End Interface

End Namespace
