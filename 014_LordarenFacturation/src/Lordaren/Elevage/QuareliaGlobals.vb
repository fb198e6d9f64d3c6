Namespace Global.Lordaren.Elevage

	Public Module QuareliaGlobals
		''' <summary>Organisme code of the Quarelia livestock service.</summary>
		Public ReadOnly ServiceElevageQuarelia As String = "CRAEL"

		''' <summary>Organisme code of the Quarelia animal health group (GdsQuarelia documents and dues).</summary>
		Public ReadOnly GdsQuarelia As String = "GDSAL"

		''' <summary>
		''' Organisme code of the Quarelia poultry dues (QuareliaVolaille). The poultry templates
		''' carry it too (COTIS_ALSVO_…).
		''' </summary>
		Public ReadOnly QuareliaVolaille As String = "ALSVO"
	End Module
End Namespace
