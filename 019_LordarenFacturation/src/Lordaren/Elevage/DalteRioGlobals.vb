Namespace Global.Lordaren.Elevage

	''' <summary>
	''' Organisme codes of DalteRio (department 67): the livestock service and the GDS.
	''' </summary>
	Public Module DalteRioGlobals
		Public ReadOnly ServiceElevage67 As String = "EDE67"
		Public ReadOnly Gds67 As String = "GDS67"
	End Module
End Namespace
