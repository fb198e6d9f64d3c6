' Specialises BaseDataStore for SQL Server by overriding and sealing each FillParameter overload,
' so every value goes through SqlServerWorker.FillParameter instead of the base pass-through.
' Derived stores still have to supply OnSave, PopulateModel and the event hookups that the base
' declares.
Imports GallaTor.DesignPatterns.Mvvm.Model

Namespace GallaTor.Data.SqlServer

	Public MustInherit Class BaseSqlServerDataStore(Of TModel As BaseModel, TValidator as BaseModelValidator(of TModel))
		Inherits GallaTor.Data.BaseDataStore(Of TModel, TValidator)


		''' <summary>
		''' The base constructor throws ArgumentNullException when validator is Nothing.
		''' </summary>
		Protected Sub New(ByVal validator As TValidator)
			MyBase.New(validator)
		End Sub


#Region " Parameters "
		''' <summary>
		''' NotOverridable stops concrete stores from replacing the SqlServerWorker conversion. Any
		''' parameter built through FillParameter therefore gets the same treatment in every store.
		''' </summary>
		Protected NotOverridable Overrides Function FillParameter(ByVal valeur As String) As Object
			Return SqlServerWorker.FillParameter(valeur)
		End Function

		Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Boolean) As Object
			Return SqlServerWorker.FillParameter(valeur)
		End Function

		Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Byte) As Object
			Return SqlServerWorker.FillParameter(valeur)
		End Function

		Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Int32) As Object
			Return SqlServerWorker.FillParameter(valeur)
		End Function

		Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Int64) As Object
			Return SqlServerWorker.FillParameter(valeur)
		End Function

		Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Single) As Object
			Return SqlServerWorker.FillParameter(valeur)
		End Function

		Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Double) As Object
			Return SqlServerWorker.FillParameter(valeur)
		End Function

		Protected NotOverridable Overrides Function FillParameter(ByVal valeur As Decimal) As Object
			Return SqlServerWorker.FillParameter(valeur)
		End Function

		''' <summary>
		''' DateTime values are routed the same way as the other types, with no conversion of their
		''' own in this class.
		''' </summary>
		Protected NotOverridable Overrides Function FillParameter(ByVal valeur As DateTime) As Object
			Return SqlServerWorker.FillParameter(valeur)
		End Function
#End Region

	End Class

End Namespace
