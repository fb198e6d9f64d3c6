Namespace GallaTor.Update

	''' <summary>
	''' Outcome of <see cref="BaseUpdateChecker.Check"/>.
	''' </summary>
	Public Enum UpdateCheckerAction
		''' <summary>The program is up to date, or no publication could be read: it goes on.</summary>
		[Continue]
		''' <summary>An update exists and the user declined it: the program runs its old version.</summary>
		Refuse
		''' <summary>The update could not be prepared or installed.</summary>
		Cancel
		''' <summary>The update has been launched: the program must end now.</summary>
		AbortProgram
	End Enum

End Namespace
