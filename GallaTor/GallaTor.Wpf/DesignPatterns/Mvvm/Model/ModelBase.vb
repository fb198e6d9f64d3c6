Namespace GallaTor.DesignPatterns.Mvvm.Model

	''' <summary>
	''' Base of the plain data models held by a <see cref="ViewModel.ClosableViewModel"/>. Unlike
	''' <see cref="BaseModel"/> it tracks no database state.
	''' </summary>
	Public MustInherit Class ModelBase

		Protected Sub New()
		End Sub

	End Class

End Namespace
