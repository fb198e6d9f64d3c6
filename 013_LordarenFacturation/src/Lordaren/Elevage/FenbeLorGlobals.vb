Namespace Global.Lordaren.Elevage

	Public Module FenbeLorGlobals
		''' <summary>
		''' Organisme code of the FenbeLor livestock service: its groups, publipostages, order models
		''' and milk-recording extraction. The SEPA and dues template file names carry it too
		''' (COTIS_CARAE_…).
		''' </summary>
		Public ReadOnly ServiceElevageCara As String = "CARAE"
	End Module
End Namespace
