Imports Lordaren.InterServices.Objets
Imports GallaTor.Common
Imports GallaTor.Extensions
Imports GallaTor.Objets.Security
Imports System.Globalization

Namespace Lordaren.Progs.Objets.Security
	''' <summary>
	''' Information sur un util concret
	''' </summary>
	Public NotInheritable Class LordarenUser
		Inherits WinUser


#Region "Constructeurs"

		''' <summary>
		''' Pour instanciatiun depuis auth windows
		''' </summary>
		Public Sub New()
		End Sub

		''' <summary>
		''' Pour une instanciation spécifique
		''' </summary>
		''' <param name="curApp"></param>
		''' <param name="contexte"></param>
		Public Sub New(curApp As LordarenApplication,
					   contexte As ContexteExecution)

			If curApp Is Nothing Then
				Throw New ArgumentNullException(NameOf(curApp))
			End If
			If (contexte Is Nothing) Then
				Throw New ArgumentNullException(NameOf(contexte))
			End If
			Me._CurrentApplication = curApp
			' InternalApplicationId is the key both profile and rights loaders compare against.
			' The parameterless constructor never sets it.
			Me.InternalApplicationId = curApp.IdApplication
			Me._ContexteExecution = contexte
		End Sub

		''' <summary>
		''' Pour une instanciation spécifique
		''' </summary>
		''' <param name="curApp"></param>
		''' <param name="contexte"></param>
		''' <param name="specificUser"></param>
		Public Sub New(curApp As LordarenApplication,
					   contexte As ContexteExecution,
					   specificUser As RegisteredUser)

			If curApp Is Nothing Then
				Throw New ArgumentNullException(NameOf(curApp))
			End If
			If (contexte Is Nothing) Then
				Throw New ArgumentNullException(NameOf(contexte))
			End If
			If (specificUser Is Nothing) Then
				Throw New ArgumentNullException(NameOf(specificUser))
			End If
			' Init receives the registered user's identity, so rights are computed for that user
			' rather than the one running the session.
			MyBase.Init(specificUser.WindowsIdentity)
			Me._CurrentApplication = curApp
			Me.InternalApplicationId = curApp.IdApplication
			Me._ContexteExecution = contexte
		End Sub

#End Region


		Protected Overrides Function CheckIsGallebexCalnovel() As Boolean

			' Names are compared upper-cased, so account casing does not matter. The same account
			' is accepted under both domain prefixes.
			If ApplicationUserName.ToUpperInvariant = "MAISON\DEVUSER" Then

				Return True
			ElseIf ApplicationUserName.ToUpperInvariant = "AGRICULTURE67\JDUPONT" _
				Or ApplicationUserName.ToUpperInvariant = "CAALSACE\JDUPONT" Then

				Return True

			Else

				Return False

			End If

		End Function


		Protected Overrides Function CheckIsRunningHome() As Boolean

			' Tester l'adresse IP
			Return AdresseIP.ToString.StartsWith("192.168", StringComparison.OrdinalIgnoreCase) _
				AndAlso Not IsRunningCA67

		End Function

		''' <summary>
		''' Obtenir le contexte d'exécution
		''' </summary>
		Public ReadOnly Property ContexteExecution As ContexteExecution

		''' <summary>
		''' Obtenir le serveur Sql principal pour l'utilisaeur courant
		''' </summary>
		Public ReadOnly Property ServeurSql As ServerInformation
			Get
				' This returns the old SQL server, not NewServeurSql. It needs a context, so it
				' fails on an instance built with the parameterless constructor.
				Return ContexteExecution.OldServeurSql
			End Get
		End Property

		''' <summary>
		''' Obtenir l'application courante
		''' </summary>
		Public ReadOnly Property CurrentApplication As LordarenApplication


		''' <summary>
		''' Obtenir l'organisme
		''' </summary>
		Public ReadOnly Property Organisme As Organisme
			Get
				' LoadRegistredUser throws UserNotRegistredException for an unregistered user, so
				' the Nothing branch is reached only if GetUser itself returns Nothing.
				LoadRegistredUser()
				If _UserInfo Is Nothing Then
					Return Nothing
				Else
					Return _UserInfo.Organisme
				End If
			End Get
		End Property

		''' <summary>
		''' Obtenir la liste des organismes autorisés
		''' </summary>
		Public ReadOnly Property AllowedOrganismes As OrganismeCollection
			Get
				LoadRegistredUser()
				If _UserInfo Is Nothing Then
					Return Nothing
				Else
					Return _UserInfo.AllowedOrganismes
				End If
			End Get
		End Property


		''' <summary>
		''' Renvoie le typetiers par défaut: entreprise Bellemex ou Cheptel
		''' </summary>
		''' <returns></returns>
		Public ReadOnly Property DefaultTiersType As TypeTiersEnum
			Get
				LoadRegistredUser()

				If _UserInfo Is Nothing Then
					Return TypeTiersEnum.None
				Else

					' Codes in this list get Cheptel. Any other code, including an unknown or
					' empty one, gets EntrepriseBellemex.
					Select Case _UserInfo.CodeOrganisme

						Case "EDE67",
								"EDE68",
								"GDS67",
								"GDS68",
								"CRAEL",
								"ALSVO",
								"CARAE",
								"GDSAL",
								"CAIAE"
							Return TypeTiersEnum.Cheptel
						Case Else
							Return TypeTiersEnum.EntrepriseBellemex

					End Select
				End If

			End Get
		End Property


		''' <summary>
		''' obtenir le nom de l'utilisateur en majuscule
		''' </summary>
		Public Overrides ReadOnly Property Name As String
			Get
				' Upper-cased with the invariant culture so the result does not depend on the
				' machine's locale.
				Return MyBase.Name.ToUpperInvariant
			End Get
		End Property


		''' <summary>
		''' S'il est branché sur le réseau de la CA67
		''' </summary>
		Public ReadOnly Property IsRunningCA67 As Boolean
			Get
				' Tester l'adresse IP
				Return AdresseIP.ToString.StartsWith("192.168.5.", StringComparison.OrdinalIgnoreCase) _
				Or AdresseIP.ToString.StartsWith("10.67.", StringComparison.OrdinalIgnoreCase)
			End Get
		End Property


		''' <summary>
		''' S'il est branché sur le réseau de la CA68
		''' </summary>
		Public ReadOnly Property IsRunningCA68 As Boolean
			Get
				' Tester l'adresse IP
				Return Not IsRunningHome And Not IsRunningCA67
			End Get
		End Property

		''' <summary>
		''' Indiique si l'utilisateur courant est un utilisateur Gds67
		''' </summary>
		Public ReadOnly Property IsGds67User As Boolean
			Get

				' Gds67 users are recognised by local, non-domain accounts on the three listed
				' workstations. A domain user never counts.
				If IsDomainUser Then
					Return False
				Else
					Select Case MachineName.ToUpperInvariant
						Case "POSTE01FXP", "POSTE02FXP", "POSTE03FXP"
							Return True
						Case Else
							Return False
					End Select
				End If
			End Get
		End Property

		''' <summary>
		''' Indiique si l'utilisateur courant est un utilisateur CAQuarelia
		''' </summary>
		Public ReadOnly Property IsCAQuareliaUser As Boolean
			Get

				' The domain tests apply only to domain users, so a local account is never CA
				' Quarelia, CA67, Compta67, GDS68 or EDE68.
				If Not IsDomainUser Then
					Return False

				Else
					Return Domaine = "CAALSACE"
				End If
			End Get
		End Property

		''' <summary>
		''' Indiique si l'utilisateur courant est un utilisateur de la CA67
		''' </summary>
		Public ReadOnly Property IsCA67User As Boolean
			Get

				' A COMPTA user is reported both as IsCA67User and as IsCompta67User.
				If Not IsDomainUser Then
					Return False

				Else
					' Depuis le déménagement dans les bureaux de la CA 67 (janvier 2023)
					'   les utilisateurs du service de comptabilité ont leu propre domaine
					Return Domaine = "AGRICULTURE67" Or Domaine = "COMPTA"
				End If
			End Get
		End Property


		''' <summary>
		''' Indiique si l'utilisateur courant est un utilisateur de la CA67
		''' </summary>
		Public ReadOnly Property IsCompta67User As Boolean
			Get

				If Not IsDomainUser Then
					Return False

				Else
					' Depuis le déménagement dans les bureaux de la CA 67 (jenvier 2023)
					'   les utilisateurs du service de comptabilité ont leu propre domaine
					Return Domaine = "COMPTA"
				End If
			End Get
		End Property


		''' <summary>
		''' Indiique si l'utilisateur courant est un utilisateur DGDS68
		''' </summary>
		Public ReadOnly Property IsGds68User As Boolean
			Get

				If Not IsDomainUser Then
					Return False
				Else
					Return Domaine = "DGDS68"
				End If
			End Get
		End Property

		''' <summary>
		''' Indiique si l'utilisateur courant est un utilisateur DCDA68
		''' </summary>
		Public ReadOnly Property IsEde68User As Boolean
			Get

				If Not IsDomainUser Then
					Return False
				Else
					Return Domaine = "DCDA68"
				End If
			End Get
		End Property

		Public Overrides ReadOnly Property UserInfoText As String
			Get

				Dim reponse As String
				Dim curId As System.Security.Principal.WindowsIdentity

				reponse = ">>> INFORMATION UTILISATEUR SESSION COURANTE <<<" & Environment.NewLine
				curId = SessionRelatedIdentity
				reponse &= "Name : " & curId.Name & Environment.NewLine
				reponse &= "Type : " & curId.AuthenticationType & Environment.NewLine
				' Booleans are formatted with the current culture, so this text is for display and
				' not for parsing.
				reponse &= "Est authentifié : " & curId.IsAuthenticated.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "Est anonyme : " & curId.IsAnonymous.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "Est invité : " & curId.IsGuest.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "Est système : " & curId.IsSystem.ToString(CultureInfo.CurrentCulture) & Environment.NewLine

				reponse &= Environment.NewLine & ">>> INFORMATION UTILISATEUR APPLICATION <<<" & Environment.NewLine
				reponse &= "MachineName : " & MachineName & Environment.NewLine
				reponse &= "ApplicationUserName : " & ApplicationUserName & Environment.NewLine
				reponse &= "IsSpecificUser : " & IsSpecificUser.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "IsDomainUser : " & IsDomainUser.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "Domaine : " & Domaine & Environment.NewLine
				reponse &= "NomUtilisateur : " & NomUtilisateur & Environment.NewLine
				reponse &= "IsRunningHome : " & IsRunningHome.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "IsRunningCA67 : " & IsRunningCA67.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "IsRunningCA68 : " & IsRunningCA68.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "IsGallebexCalnovel : " & IsGallebexCalnovel.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "IsCaAlscaceUser : " & IsCAQuareliaUser.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "IsCa67User : " & IsCA67User.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "IsEde68User : " & IsEde68User.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "IsGds67User : " & IsGds67User.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "IsGds68User : " & IsGds68User.ToString(CultureInfo.CurrentCulture) & Environment.NewLine
				reponse &= "Profils : " & Environment.NewLine & ProfilsText & Environment.NewLine

				reponse &= "Autorisations : " & Environment.NewLine & AutorisationsText

				curId = Nothing

				Return reponse
			End Get
		End Property

		Public Property ModeleDirectory As String

#Region "Informations liées au registered user"

		Private _UserInfo As RegisteredUser
		''' <summary>
		''' Set only after a successful lookup. A failed lookup leaves it False, so the next access
		''' retries and throws again.
		''' </summary>
		Private _Loaded_UserInfo As Boolean

		''' <summary>
		''' Obtenir l'objet des informations utilisateurs
		''' </summary>
		Public ReadOnly Property UserRegistrationInfo As RegisteredUser
			Get
				LoadRegistredUser()
				Return _UserInfo
			End Get
		End Property

		''' <summary>
		''' Récuperer le nom complet
		''' </summary>
		Public ReadOnly Property NomPrenom As String
			Get
				LoadRegistredUser()
				If _UserInfo IsNot Nothing Then
					Return _UserInfo.ToString
				Else
					' A placeholder text, not Nothing, is returned when no registration is loaded,
					' so callers cannot rely on Nothing to detect that case.
					Return "# USER NOT LOADED #"
				End If
			End Get
		End Property


		''' <summary>
		''' Récuperer le Mail
		''' </summary>
		Public ReadOnly Property Courriel As String
			Get
				LoadRegistredUser()
				If _UserInfo IsNot Nothing Then
					Return _UserInfo.Courriel
				Else
					Return "# USER NOT LOADED #"
				End If
			End Get
		End Property

		''' <summary>
		''' Charge les informations sur l'utilisateur
		''' </summary>
		''' <exception cref="UserNotRegistredException">L'utilisateur n'est pas enregistrré</exception>
		Private Sub LoadRegistredUser()
			Dim allUsers As RegisteredUserCollection

			If Not _Loaded_UserInfo Then
				' Before throwing, every registered Windows identity is logged so a mismatch with
				' ApplicationUserName can be spotted. This loads the whole collection on each
				' failed attempt.
				If Not RegisteredUser.UserExists(ApplicationUserName) Then

					MessageLogger.Logger(LogMode.ALL, "Utilisateur recherché : " & ApplicationUserName)
					MessageLogger.Logger(LogMode.ALL, "Liste recherche")
					allUsers = RegisteredUserCollection.Load()
					For Each curUser In allUsers
						MessageLogger.Logger(LogMode.ALL, "Win : " & curUser.WindowsIdentity)
					Next

					Throw New UserNotRegistredException("L'utilisateur {0} n'est pas enregistré dans le cadre de l'utilisation des logiciels de l'organisme. Veuillez contacter Jean DUPONT.".ToFormat(Me.Name))
				Else
					' The lookup uses ApplicationUserName, while the error message above shows the
					' upper-cased Name.
					_UserInfo = RegisteredUser.GetUser(Me.ApplicationUserName)
					_Loaded_UserInfo = True
				End If
			End If

		End Sub

#End Region

#Region "Overrides"

		Protected Overrides Sub OnPopulateAutorisations(dicAutorisations As AutorisationDictionary)

			If (dicAutorisations Is Nothing) Then
				Throw New ArgumentNullException(NameOf(dicAutorisations))
			End If

			MyBase.OnPopulateAutorisations(dicAutorisations)

			' Called after the base rights are added, so an unregistered user throws once those
			' entries are already in the dictionary.
			LoadRegistredUser()

			' Charger les autorisations spécifiques
			If _UserInfo IsNot Nothing AndAlso _UserInfo.Profils IsNot Nothing Then
				For Each curAffectationProfilUser In _UserInfo.Profils
					' Only profiles whose CodeApplication equals InternalApplicationId count. A
					' right granted by two profiles is passed to Add twice, and
					' AutorisationDictionary decides what happens then.
					If curAffectationProfilUser.Profil.CodeApplication = InternalApplicationId Then
						For Each curDroitAffecte In curAffectationProfilUser.Profil.Droits
							dicAutorisations.Add(curDroitAffecte)
						Next
					End If
				Next
			End If
		End Sub

		Protected Overrides Sub OnPopulateProfils(colProfils As System.Collections.Specialized.StringCollection)

			If (colProfils Is Nothing) Then
				Throw New ArgumentNullException(NameOf(colProfils))
			End If

			MyBase.OnPopulateProfils(colProfils)

			LoadRegistredUser()

			If _UserInfo IsNot Nothing AndAlso _UserInfo.Profils IsNot Nothing Then
				For Each curAffectationProfilUser In _UserInfo.Profils
					If curAffectationProfilUser.Profil.CodeApplication = InternalApplicationId Then
						' Each profile is listed as "code - name", formatted with the invariant
						' culture.
						colProfils.Add("{0} - {1}".ToFormatInvariant(curAffectationProfilUser.CodeProfil, curAffectationProfilUser.NomProfil))
					End If
				Next
			End If
		End Sub

#End Region

	End Class

End Namespace
