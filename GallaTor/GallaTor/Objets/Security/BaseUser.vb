Imports System.Collections.Specialized
Imports System.Security.Principal
Imports System.Text

Namespace GallaTor.Objets.Security

	''' <summary>
	''' A program user: identity, profiles and rights for one application. The profiles and the
	''' rights are loaded on first use through <see cref="OnPopulateProfils"/> and
	''' <see cref="OnPopulateAutorisations"/>. The user is its own principal and identity, so it
	''' can be set as Thread.CurrentPrincipal.
	''' </summary>
	Public MustInherit Class BaseUser
		Implements IPrincipal, IIdentity

#Region "Champs"
		Private _Autorisations As AutorisationDictionary
		Private _Profils As StringCollection
#End Region

		Protected Sub New()
		End Sub

#Region "Identifiant unique de droit"
		''' <summary>
		''' Key of a right: the application code, then the right id ("12|MAIN").
		''' </summary>
		Public Shared Function BuildUniqueId(ByVal cdApplication As Integer, ByVal idTypeDroit As String) As String
			Return cdApplication.ToString(Globalization.CultureInfo.InvariantCulture) & "|" & idTypeDroit
		End Function
#End Region

#Region "Application"
		''' <summary>
		''' Code of the application whose rights and profiles this user carries.
		''' </summary>
		Protected Property InternalApplicationId As Integer
#End Region

#Region "Identité"
		''' <summary>
		''' Name of the user.
		''' </summary>
		Public MustOverride ReadOnly Property Name As String Implements IIdentity.Name

		Public Overridable ReadOnly Property AuthenticationType As String Implements IIdentity.AuthenticationType
			Get
				Return "Application"
			End Get
		End Property

		Public Overridable ReadOnly Property IsAuthenticated As Boolean Implements IIdentity.IsAuthenticated
			Get
				Return Not String.IsNullOrEmpty(Name)
			End Get
		End Property

		Public ReadOnly Property Identity As IIdentity Implements IPrincipal.Identity
			Get
				Return Me
			End Get
		End Property

		''' <summary>
		''' True when one of the user's profiles is the given one, by its full text or by its
		''' code (the part before " - ").
		''' </summary>
		Public Function IsInRole(ByVal role As String) As Boolean Implements IPrincipal.IsInRole
			If String.IsNullOrEmpty(role) Then Return False
			For Each p As String In Profils
				If String.Equals(p, role, StringComparison.OrdinalIgnoreCase) OrElse
				   p.StartsWith(role & " - ", StringComparison.OrdinalIgnoreCase) Then
					Return True
				End If
			Next
			Return False
		End Function

		''' <summary>
		''' Text describing the user, for the log.
		''' </summary>
		Public Overridable ReadOnly Property UserInfoText As String
			Get
				Return "Name : " & Name & Environment.NewLine &
					   "Profils : " & Environment.NewLine & ProfilsText & Environment.NewLine &
					   "Autorisations : " & Environment.NewLine & AutorisationsText
			End Get
		End Property
#End Region

#Region "Profils et autorisations"
		''' <summary>
		''' The user's profiles for the application, loaded on first use.
		''' </summary>
		Public ReadOnly Property Profils As StringCollection
			Get
				If _Profils Is Nothing Then
					Dim col As New StringCollection
					OnPopulateProfils(col)
					_Profils = col
				End If
				Return _Profils
			End Get
		End Property

		''' <summary>
		''' The user's rights for the application, loaded on first use.
		''' </summary>
		Public ReadOnly Property Autorisations As AutorisationDictionary
			Get
				If _Autorisations Is Nothing Then
					Dim dic As New AutorisationDictionary
					OnPopulateAutorisations(dic)
					_Autorisations = dic
				End If
				Return _Autorisations
			End Get
		End Property

		''' <summary>
		''' True when the user holds every flag of the permission on the right of the application.
		''' </summary>
		Public Function IsGranted(ByVal idTypeDroit As String, ByVal typeAutorisation As TypeAutorisation) As Boolean
			Return Autorisations.IsGranted(BuildUniqueId(InternalApplicationId, idTypeDroit), typeAutorisation)
		End Function

		''' <summary>
		''' One profile per line.
		''' </summary>
		Public ReadOnly Property ProfilsText As String
			Get
				Dim sb As New StringBuilder
				For Each p As String In Profils
					sb.AppendLine("  " & p)
				Next
				Return sb.ToString()
			End Get
		End Property

		''' <summary>
		''' One right per line, with its permissions.
		''' </summary>
		Public ReadOnly Property AutorisationsText As String
			Get
				Dim sb As New StringBuilder
				For Each kv As KeyValuePair(Of String, TypeAutorisation) In Autorisations
					sb.AppendLine("  " & kv.Key & " : " & kv.Value.ToString())
				Next
				Return sb.ToString()
			End Get
		End Property

		''' <summary>
		''' Forgets the loaded profiles and rights; they are loaded again on next use.
		''' </summary>
		Public Sub ResetSecurity()
			_Profils = Nothing
			_Autorisations = Nothing
		End Sub

		''' <summary>
		''' Fills the user's profiles. The base adds none.
		''' </summary>
		Protected Overridable Sub OnPopulateProfils(ByVal colProfils As StringCollection)
		End Sub

		''' <summary>
		''' Fills the user's rights. The base adds none.
		''' </summary>
		Protected Overridable Sub OnPopulateAutorisations(ByVal dicAutorisations As AutorisationDictionary)
		End Sub
#End Region

	End Class

End Namespace
