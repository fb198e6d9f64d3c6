Namespace GallaTor.Data

	''' <summary>
	''' Début du chargement d'un bloc de données : nombre d'éléments attendus et identifiant du bloc.
	''' </summary>
	Public Class BeginLoadDataEventArgs
		Inherits EventArgs

		Private ReadOnly _MaxValue As Integer
		Private ReadOnly _BlockId As Guid


		Public Sub New(ByVal maxValue As Integer, ByVal blockId As Guid)
			Me._MaxValue = maxValue
			Me._BlockId = blockId
		End Sub


		Public ReadOnly Property MaxValue As Integer
			Get
				Return Me._MaxValue
			End Get
		End Property

		Public ReadOnly Property BlockId As Guid
			Get
				Return Me._BlockId
			End Get
		End Property

	End Class

End Namespace
