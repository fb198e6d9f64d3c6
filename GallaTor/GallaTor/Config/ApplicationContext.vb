Namespace GallaTor.Config

	''' <summary>
	''' Process-wide settings of the running program, plus a named store where a program keeps
	''' objects (for example its execution context) that its forms read back later.
	''' </summary>
	Public NotInheritable Class ApplicationContext

#Region "Champs"
		Private Shared ReadOnly _Values As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
		Private Shared ReadOnly _Lock As New Object
#End Region

		Private Sub New()
		End Sub

#Region "Propriétés"
		''' <summary>
		''' True when the program runs in test mode (under the tester, or on test data).
		''' </summary>
		Public Shared Property ModeTest As Boolean

		''' <summary>
		''' False stops editions from being sent to the printer. True by default.
		''' </summary>
		Public Shared Property PrintingEnabled As Boolean = True

		''' <summary>
		''' False stops editions from being recorded in their history. True by default.
		''' </summary>
		Public Shared Property HistorisationEnabled As Boolean = True
#End Region

#Region "Valeurs nommées"
		''' <summary>
		''' Stores a value under a key (case-insensitive), replacing any earlier value.
		''' </summary>
		Public Shared Sub SetContextValue(ByVal key As String, ByVal value As Object)
			If key Is Nothing Then Throw New ArgumentNullException(NameOf(key))
			SyncLock _Lock
				_Values(key) = value
			End SyncLock
		End Sub

		''' <summary>
		''' Returns the value stored under the key, or Nothing when none was stored.
		''' </summary>
		Public Shared Function GetContextValue(ByVal key As String) As Object
			If key Is Nothing Then Throw New ArgumentNullException(NameOf(key))
			Dim value As Object = Nothing
			SyncLock _Lock
				_Values.TryGetValue(key, value)
			End SyncLock
			Return value
		End Function
#End Region

	End Class

End Namespace
