Namespace GallaTor.Data

	''' <summary>
	''' Fin du chargement d'un bloc de données.
	''' </summary>
	Public Class EndLoadDataEventArgs
		Inherits EventArgs

		Private ReadOnly _BlockId As Guid


		Public Sub New(ByVal blockId As Guid)
			Me._BlockId = blockId
		End Sub


		Public ReadOnly Property BlockId As Guid
			Get
				Return Me._BlockId
			End Get
		End Property

	End Class

End Namespace
