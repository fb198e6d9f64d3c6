Imports System.Reflection

Namespace GallaTor.Objets.Security

	''' <summary>
	''' The rights of a user, keyed by <see cref="BaseUser.BuildUniqueId"/> (application code and
	''' right id). A right added again (granted by another profile) merges its flags with the
	''' ones already held: a permission granted by any profile is granted.
	''' </summary>
	<Serializable>
	Public NotInheritable Class AutorisationDictionary
		Inherits Dictionary(Of String, TypeAutorisation)

		Public Sub New()
			MyBase.New(StringComparer.OrdinalIgnoreCase)
		End Sub

		Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub

		''' <summary>
		''' Adds the flags of a granted right. The right is identified by its CodeApplication
		''' (Integer) and CodeTypeDroit (String) properties, which every granted-right entity
		''' exposes besides the <see cref="IDroitAffecte"/> flags.
		''' </summary>
		Public Overloads Sub Add(ByVal droit As IDroitAffecte)
			If droit Is Nothing Then Throw New ArgumentNullException(NameOf(droit))
			Dim t As Type = droit.GetType()
			Dim propApp As PropertyInfo = t.GetProperty("CodeApplication")
			Dim propDroit As PropertyInfo = t.GetProperty("CodeTypeDroit")
			If propApp Is Nothing OrElse propDroit Is Nothing Then
				Throw New ArgumentException("Le droit de type '" & t.FullName & "' n'expose pas CodeApplication et CodeTypeDroit.", NameOf(droit))
			End If
			Add(CInt(propApp.GetValue(droit)), CStr(propDroit.GetValue(droit)), droit)
		End Sub

		''' <summary>
		''' Adds the flags of a granted right of the given application.
		''' </summary>
		Public Overloads Sub Add(ByVal codeApplication As Integer, ByVal idTypeDroit As String, ByVal droit As IDroitAffecte)
			If droit Is Nothing Then Throw New ArgumentNullException(NameOf(droit))
			Add(BaseUser.BuildUniqueId(codeApplication, idTypeDroit), ToAutorisation(droit))
		End Sub

		''' <summary>
		''' Adds permissions under a key, merged with those already held.
		''' </summary>
		Public Overloads Sub Add(ByVal key As String, ByVal autorisations As TypeAutorisation)
			Dim held As TypeAutorisation
			If TryGetValue(key, held) Then
				Me(key) = held Or autorisations
			Else
				MyBase.Add(key, autorisations)
			End If
		End Sub

		''' <summary>
		''' True when every flag of the requested permission is held for the key.
		''' </summary>
		Public Function IsGranted(ByVal key As String, ByVal typeAutorisation As TypeAutorisation) As Boolean
			Dim held As TypeAutorisation
			If key Is Nothing OrElse Not TryGetValue(key, held) Then Return False
			Return typeAutorisation <> TypeAutorisation.Aucune AndAlso (held And typeAutorisation) = typeAutorisation
		End Function

		Private Shared Function ToAutorisation(ByVal droit As IDroitAffecte) As TypeAutorisation
			Dim result As TypeAutorisation = TypeAutorisation.Aucune
			If droit.Acces Then result = result Or TypeAutorisation.Acces
			If droit.Visualisation Then result = result Or TypeAutorisation.Visualisation
			If droit.Execution Then result = result Or TypeAutorisation.Execution
			If droit.Ajout Then result = result Or TypeAutorisation.Ajout
			If droit.Modification Then result = result Or TypeAutorisation.Modification
			If droit.Suppression Then result = result Or TypeAutorisation.Suppression
			Return result
		End Function

	End Class

End Namespace
