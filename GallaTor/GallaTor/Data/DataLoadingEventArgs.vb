Namespace GallaTor.Data

	''' <summary>
	''' Progression du chargement d'un bloc : position courante sur le nombre attendu.
	''' </summary>
	Public Class DataLoadingEventArgs
		Inherits EventArgs

		Private ReadOnly _Position As Integer
		Private ReadOnly _MaxValue As Integer
		Private ReadOnly _BlockId As Guid


		''' <summary>
		''' Stores the three values as given, with no checks, so a position above maxValue or a zero
		''' maxValue reaches handlers unchanged.
		''' </summary>
		Public Sub New(ByVal position As Integer, ByVal maxValue As Integer, ByVal blockId As Guid)
			Me._Position = position
			Me._MaxValue = maxValue
			Me._BlockId = blockId
		End Sub


		Public ReadOnly Property Position As Integer
			Get
				Return Me._Position
			End Get
		End Property

		Public ReadOnly Property MaxValue As Integer
			Get
				Return Me._MaxValue
			End Get
		End Property

		''' <summary>
		''' Ties this progress report to one block, the same key that EndLoadDataEventArgs carries.
		''' </summary>
		Public ReadOnly Property BlockId As Guid
			Get
				Return Me._BlockId
			End Get
		End Property

	End Class

End Namespace
