Namespace GallaTor.Common

	''' <summary>
	''' Kind of a line written by <see cref="MessageLogger"/>. The name is written in front of the
	''' line, except for the Summary family which lays out a processing report:
	''' Summary is an indented result line, SummaryPlusPlus a "++" step, SummaryPlusPlusPlus a
	''' "+++" milestone, SummaryPlusPerCent a "+%" section and SummaryPlusPlusCrLf a "++" step
	''' preceded by an empty line.
	''' </summary>
	Public Enum LogMode
		ALL
		Sys
		Log
		INFO
		Information
		DETAIL
		Debug
		Trace
		Warning
		ApplicationAction
		Acces_Interdit
		Niveau1
		Niveau2
		Niveau3
		Niveau4
		Summary
		SummaryPlusPlus
		SummaryPlusPlusPlus
		SummaryPlusPerCent
		SummaryPlusPlusCrLf
		[STOP]
		Arret_Programme
		Fin_Programme
		Close
	End Enum

End Namespace
