Namespace GallaTor.Objets.Security

	''' <summary>
	''' Something (a menu item, a control) that answers rights checks for the current user.
	''' </summary>
	Public Interface IApplicationSecurity
		ReadOnly Property CurrentUser As BaseUser
		Function IsGranted(ByVal idTypeDroit As String, ByVal typeAutorisation As TypeAutorisation) As Boolean
	End Interface

End Namespace
