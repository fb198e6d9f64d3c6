' A user control that creates, shows, validates, unvalidates, deletes, prints and exports one
' bordereau for the organisme and accounting year set through its two bindable code properties.
' Its state is four fields: the current bordereau, the edit mode, the accounting year and the
' organisme. The host sets both codes, then calls Reset or LoadBordereau. LoadCombos fills the
' payment, espece and sort lists, and LoadTypeCotisation then builds the type list from the
' selected espece and campaign year. Each action ends in MajCtl, which sets the visible and
' enabled widgets from the mode and the bordereau's flags, and changes are reported to the host
' through BordereauUpdated and BordereauActionRequested.
Imports System.ComponentModel
Imports System.IO
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process.Export
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Editions
Imports Lordaren.Facturation.Winforms.Krypton.Grids
Imports Lordaren.Facturation.Winforms.Krypton.Grids.Columns.Bordereau
Imports Lordaren.InterServices.Objets
Imports Lordaren.Progs.Objets.Security

Namespace Controls
	''' <summary>
	''' Représente un contrôle utilisateur permettant la saisie ou la modification des bordereaux.
	''' </summary>
	Public NotInheritable Class CtlFactureMajBordereau
		Inherits KryptonUserControl

		Public Sub New()
			InitializeComponent()

			' Starting in Undefini makes MajCtl hide every editing widget until a bordereau is
			' created or loaded.
			_Mode = ModeMajObjet.Undefini
		End Sub

		''' <summary>
		''' Renvoie ou assigne le code de l'année de l'exercice comptable traité.
		''' </summary>
		<Bindable(True)>
		Public Property CodeAnneeComptable() As String
			Get
				' With no year set, the getter returns an empty string instead of a two-digit
				' notation.
				If _AnneeComptable IsNot Nothing Then
					Return _AnneeComptable.Notation2Chiffres
				Else
					Return ""
				End If
			End Get
			Set(ByVal Value As String)
				' A null or empty value clears the year, and anything else is parsed by the Annee
				' constructor. Unlike CodeOrganisme, this setter does not call MajCtl or refill
				' the year lists; they are refilled on the next Reset.
				If String.IsNullOrEmpty(Value) Then
					_AnneeComptable = Nothing
				Else
					_AnneeComptable = New Annee(Value)
				End If
			End Set
		End Property

		''' <summary>
		''' Renvoie ou assigne le code de l'organisme traité par le contrôle.
		''' </summary>
		<Bindable(True)>
		Public Property CodeOrganisme() As String
			Get
				If _Organisme IsNot Nothing Then
					Return _Organisme.IdOrganisme
				Else
					Return String.Empty
				End If
			End Get
			Set(ByVal Value As String)
				If String.IsNullOrEmpty(Value) Then
					_Organisme = Nothing
				Else
					_Organisme = InterServices.Objets.Organisme.GetOrganisme(Value)
				End If

				' MajCtl runs here so that the New button's enabled state follows whether an
				' organisme is now set.
				MajCtl()
			End Set
		End Property

#Region " Gestion du bordereau  courant "

		''' <summary>
		''' Réinitialise les données du contrôle avec le bordereau courant.
		''' </summary>
		''' <remarks>A ne pas utiliser en dehors de l'objet.</remarks>
		Public Sub Reset()
			' Binding to the type instead of an instance leaves the bound fields empty while no
			' bordereau is loaded.
			dBindBordereau.DataSource = GetType(Bordereau)
			_Bordereau = Nothing

			cmbModePaiement.Clear()
			If _AnneeComptable Is Nothing Then
				ctlCampagne.ClearAnnees()
				ctlAnneeComptable.ClearAnnees()

			Else
				' The campaign list never goes past the current year. For example, an accounting
				' year of 2030 in 2025 gives 2000 to 2025, and 2023 gives 2000 to 2023. The
				' accounting-year list always runs up to the accounting year itself.
				If _AnneeComptable.AnneeNumber > Date.Now.Year Then
					ctlCampagne.FillAnnees(2000, Date.Now.Year)
				Else
					ctlCampagne.FillAnnees(2000, _AnneeComptable.AnneeNumber)
				End If

				ctlAnneeComptable.FillAnnees(2000, _AnneeComptable.AnneeNumber)
			End If
			cmbEspece.SelectFirstItem()
			cmbTypeCotisation.Clear()

			_Mode = ModeMajObjet.Undefini
			MajCtl()
		End Sub

		''' <summary>
		''' Charge le bordereau courant dans ce contrôle.
		''' </summary>
		''' <param name="bord">Le bordereau à charger.</param>
		''' <returns>True si Ok, false si erreur.</returns>
		Public Function LoadBordereau(ByVal bord As Bordereau) As Boolean
			' A null argument throws, but a missing organisme or a bordereau without a
			' TypeCotisation returns False and leaves the control unchanged.
			If bord Is Nothing Then Throw New ArgumentNullException("bord")
			If _Organisme Is Nothing Then Return False

			If bord.TypeCotisation Is Nothing Then Return False

			_Bordereau = bord
			' The lists are filled before the data source is set, so the bound combos already hold
			' their items when the bordereau's values reach them.
			LoadCombos()

			dBindBordereau.DataSource = _Bordereau
			lbl_IDBordereau.Text = "ID : {0}".ToFormatInvariant(_Bordereau.IdBordereau)

			' Consultation is the read-only state, in which MajCtl picks the actions from the
			' validation, title and accounting-transfer flags.
			_Mode = ModeMajObjet.Consultation
			MajCtl()

			Return True
		End Function

		''' <summary>
		''' Charge les combos par défaut.
		''' </summary>
		Private Sub LoadCombos()
			If _Organisme Is Nothing Then
				cmbModePaiement.Clear()
				Exit Sub
			End If

			' These are the fixed payment-mode codes, with "D" added only when the organisme is
			' not EstGds. The reference table "FATYPA" is then read, restricted to these codes.
			Dim lstModes = New List(Of String) From {"C", "E", "V", "M", "A", "L"}

			If Not _Organisme.EstGds Then lstModes.Add("D")

			Dim listeModes = lstModes.ToArray()

			Dim lst As New RefDiversComboItemCollection
			For Each refMode As Objets.RefFacturationDivers In Objets.RefFacturationDiversCollection.Load("FATYPA", listeModes)
				lst.Add(refMode)
			Next

			' If no payment mode is found, the method exits before the espece, sort and type lists
			' are refilled, so those combos keep their previous content.
			If (lst Is Nothing) OrElse (lst.Count = 0) Then
				cmbModePaiement.Clear()
				Exit Sub
			End If

			cmbModePaiement.Initialize(lst)

			Dim dicoEspeces = DictionarySpecialized.CotisationEspeceDictionary.NewInstance()

			Dim lstEsp As New RefDiversComboItemCollection
			For Each ea As Objets.RefFacturationDivers In Objets.RefFacturationDiversCollection.NewInstance(dicoEspeces.Values)
				lstEsp.Add(ea)
			Next

			cmbEspece.Initialize(lstEsp)

			Dim dico = DictionarySpecialized.ModeTriBordereauDictionary.NewInstance
			Dim lst2 As New RefDiversComboItemCollection
			' Every sort mode from the dictionary is offered except the value "O".
			For Each v As Objets.RefFacturationDivers In dico.Values
				If v.ValRef <> "O" Then lst2.Add(v)
			Next

			cmbModeTri.Initialize(lst2)

			' The type list depends on the espece and campaign selections, so it is loaded last.
			LoadTypeCotisation()
		End Sub

		''' <summary>
		''' Charge les cotisations par défaut.
		''' </summary>
		Private Sub LoadTypeCotisation()
			Dim refEspece = CType(cmbEspece.SelectedModel, Objets.RefFacturationDivers)

			' An organisme, a selected espece and a campaign year are all required; if any is
			' missing, the type list is cleared.
			If (_Organisme Is Nothing) Or (refEspece Is Nothing) Or (ctlCampagne.Annee Is Nothing) Then
				cmbTypeCotisation.Clear()
				Exit Sub
			End If

			Dim col As Objets.TypeCotisationCollection
			' ATM organismes pass the organisme as the third argument of Load. The others pass
			' Nothing there and pass the organisme, possibly substituted below, as the fourth.
			If _Organisme.EstAtm Then
				col = Objets.TypeCotisationCollection.Load(refEspece.ValRef, ctlCampagne.Annee, _Organisme)
			Else
				Dim org = _Organisme
				' For older campaigns, types come from another organisme. "CAIAE" before 2016 uses
				' "CARAE", and "GDSAL" before 2015 uses "GDS67". For example, CAIAE with 2015
				' loads CARAE's types, while with 2016 it loads its own.
				If (_Organisme.IdOrganisme = "CAIAE") And (ctlCampagne.Annee < 2016) Then org = Organisme.GetOrganisme(("CARAE"))
				If (_Organisme.IdOrganisme = "GDSAL") And (ctlCampagne.Annee < 2015) Then org = Organisme.GetOrganisme(("GDS67"))

				col = Objets.TypeCotisationCollection.Load(refEspece.ValRef, ctlCampagne.Annee, Nothing, org)
			End If

			If (col Is Nothing) OrElse (col.Count = 0) Then
				cmbTypeCotisation.Clear()
				Exit Sub
			End If

			' Each item is keyed by IdTypeCotisation with its Libelle and keeps the TypeCotisation
			' object, so SelectedModel can be cast back to a TypeCotisation when a new bordereau
			' is created.
			Dim lst = New IntegerComboItemCollection
			For Each enr As Objets.TypeCotisation In col
				lst.Add(enr.IdTypeCotisation, enr.Libelle, enr)
			Next

			cmbTypeCotisation.Initialize(lst)
			cmbTypeCotisation.SelectFirstItem()
		End Sub

		''' <summary>
		''' Widgets take one of three states. With no bordereau or in Undefini mode, everything is
		''' hidden and only New is enabled, when an organisme exists. In Ajout mode, the selection
		''' combos are editable and only Constituer and the maximum-payments field are shown.
		''' Otherwise the combos are locked and the actions depend on the bordereau's flags.
		''' </summary>
		Private Sub MajCtl()
			If (_Bordereau Is Nothing) Or (_Mode = ModeMajObjet.Undefini) Then
				btn_NewBord.Enabled = (_Organisme IsNot Nothing)
				btn_ValiderBord.Visible = False
				btn_OterValidationBord.Visible = False
				btn_SupprimerBord.Visible = False
				btn_EffacerBord.Visible = False
				btn_ConstituerBord.Visible = False
				btn_Imprimer.Visible = False
				btn_ExporterMuse.Visible = False
				btn_MajTitres.Visible = False
				btn_ViewDetail.Visible = False

				cmbModePaiement.Visible = False
				ctlCampagne.Visible = False
				cmbEspece.Visible = False
				cmbTypeCotisation.Visible = False
				cmbModeTri.Visible = False
				ctlAnneeComptable.Visible = False
				txtNumOrdre.Visible = False
				txtDtEmission.Visible = False
				txtNbPaiements.Visible = False
				txtDtValidation.Visible = False
				txtSommeTotale.Visible = False
				lbl_IDBordereau.Visible = False
				txtNbMaxPaiements.Visible = False

				txtDtTransFichierCompta.Visible = False
				txtUserTransFichierCompta.Visible = False
				txtNumRemise.Visible = False

				Exit Sub
			End If

			' The ID label appears only once the bordereau has a positive ID; LoadBordereau sets
			' its text.
			If _Bordereau.IdBordereau > 0 Then
				lbl_IDBordereau.Visible = True
			End If

			btn_EffacerBord.Visible = True

			cmbModePaiement.Visible = True
			ctlCampagne.Visible = True
			cmbEspece.Visible = True
			cmbTypeCotisation.Visible = True
			cmbModeTri.Visible = True
			btn_EffacerBord.Enabled = True
			btn_NewBord.Enabled = False

			ctlAnneeComptable.Visible = True
			txtNumOrdre.Visible = True
			txtDtEmission.Visible = True
			txtDtEmission.Visible = True

			' The remise number is shown only for GDS accounting and stays editable until the
			' bordereau is validated.
			txtNumRemise.Visible = _Bordereau.EstComptabiliteGDS
			txtNumRemise.TextEnabled = Not _Bordereau.HasValidation

			If _Mode = ModeMajObjet.Ajout Then
				cmbModePaiement.ListeEnabled = True
				ctlCampagne.ListeEnabled = True
				cmbEspece.ListeEnabled = True
				cmbTypeCotisation.ListeEnabled = True
				cmbModeTri.ListeEnabled = True

				btn_ConstituerBord.Visible = True

				btn_ValiderBord.Visible = False
				btn_OterValidationBord.Visible = False
				btn_SupprimerBord.Visible = False

				btn_Imprimer.Visible = False
				btn_ExporterMuse.Visible = False
				btn_MajTitres.Visible = False
				btn_ViewDetail.Visible = False

				txtNbPaiements.Visible = False
				txtDtValidation.Visible = False
				txtSommeTotale.Visible = False
				txtNbMaxPaiements.Visible = True

				txtDtTransFichierCompta.Visible = False
				txtUserTransFichierCompta.Visible = False

				Exit Sub
			End If

			' Validate and Delete are offered only before validation. Unvalidate is offered only
			' after it, and is disabled once titles exist.
			btn_ValiderBord.Visible = (Not _Bordereau.HasValidation)
			btn_OterValidationBord.Visible = _Bordereau.HasValidation
			btn_OterValidationBord.Enabled = (Not _Bordereau.HasTitres)
			btn_SupprimerBord.Visible = (Not _Bordereau.HasValidation)

			btn_Imprimer.Visible = True
			' Export and title update both require MustTransFichierCompta and a validation. Export
			' is disabled once titles exist.
			btn_ExporterMuse.Visible = (_Bordereau.MustTransFichierCompta And _Bordereau.HasValidation)
			btn_ExporterMuse.Enabled = (Not _Bordereau.HasTitres)
			btn_MajTitres.Visible = (_Bordereau.MustTransFichierCompta And _Bordereau.HasValidation)
			btn_ViewDetail.Visible = True

			cmbModePaiement.ListeEnabled = False
			ctlCampagne.ListeEnabled = False
			cmbEspece.ListeEnabled = False
			cmbTypeCotisation.ListeEnabled = False
			' The sort mode is the only selection that stays editable after creation, until
			' validation.
			cmbModeTri.ListeEnabled = (Not _Bordereau.HasValidation)

			btn_ConstituerBord.Visible = False
			btn_Imprimer.Enabled = True

			txtNbPaiements.Visible = True
			txtDtValidation.Visible = _Bordereau.HasValidation
			txtSommeTotale.Visible = True
			txtNbMaxPaiements.Visible = False

			txtDtTransFichierCompta.Visible = _Bordereau.HasEnvoiFichierCompta
			txtUserTransFichierCompta.Visible = _Bordereau.HasEnvoiFichierCompta
		End Sub

		''' <summary>
		''' Records today's transfer with the current application user name and saves at once; the
		''' export handler calls it after a mail is sent or when the user confirms.
		''' </summary>
		Private Sub SaveTransFichierCompta(ByVal dtTrans As Date)
			With _Bordereau
				.DateEnvoiFichierCompta = dtTrans
				.UserEnvoiFichierCompta = CurrentUser.ApplicationUserName
				.SaveToDatabase()
			End With

		End Sub

#End Region

#Region " Handles des objets "

		Private Sub Btn_NewBord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_NewBord.Click
			' Both an organisme and an accounting year are required; without them the click does
			' nothing.
			If (_Organisme Is Nothing) Or (_AnneeComptable Is Nothing) Then Exit Sub

			' Reloading the lists first makes the type read just below the first type for the
			' current selection. TryCast gives Nothing if the list is empty.
			LoadCombos()

			' Pending edits on the previous binding are committed before the data source is
			' replaced.
			dBindBordereau.EndEdit()

			Dim typeCot = TryCast(cmbTypeCotisation.SelectedModel, TypeCotisation)

			ParentCursorSetHourglass()
			ParentStatusSetInfo(FormIcons.Sablier, "Création d'un nouveau bordereau en cours ...")

			' A new bordereau is dated today, with TypeBordereau "C" and ModeTri "V"; it is not
			' saved until Constituer.
			Dim bord As New Bordereau With {.DateEmission = Date.Now.Date,
											.AnneeComptable = _AnneeComptable,
											.CodeOrganisme = _Organisme.IdOrganisme,
											.TypeBordereau = "C",
											.TypeCotisation = typeCot,
											.ModeTri = "V"
											}

			_Bordereau = bord

			dBindBordereau.DataSource = _Bordereau
			cmbModePaiement.Focus()

			' Ajout is set before MajCtl so the selection combos are enabled. The defaults below
			' then pick the first espece, payment mode "C" and a maximum of 0 payments, which
			' means no limit.
			_Mode = ModeMajObjet.Ajout
			MajCtl()

			cmbEspece.SelectFirstItem()
			cmbModePaiement.SelectedValue = "C"
			txtNbMaxPaiements.Value = 0

			ParentResetAllStatusInfo()
			ParentCursorSetDefaut()
		End Sub

		Private Sub Btn_EffacerBord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_EffacerBord.Click
			Reset()
		End Sub

		Private Sub btn_Imprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Imprimer.Click
			If _Bordereau Is Nothing Then
				Reset()
				Exit Sub
			End If

			' Using disposes the print form once its modal dialog closes.
			Using frm = New PrintEtatBordereau(_Bordereau, "Facturation - Cotisation - Impression d'un bordereau")
				frm.ShowDialog(InitialFormPosition.CenterParent, ParentForm)
			End Using
		End Sub

		Private Sub Btn_ConstituerBord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ConstituerBord.Click
			If _Bordereau Is Nothing Then
				Reset()
				Exit Sub
			End If

			' EndEdit pushes the combo selections into the bordereau before its payments are
			' loaded.
			dBindBordereau.EndEdit()

			' on enregistre un nouveau bordereau
			ParentCursorSetHourglass()
			ParentStatusSetInfo(FormIcons.Disquette,
								"Constitution du bordereau {0} en cours ...".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet))

			' Zero or a negative value becomes -1, and any other value is truncated to an integer.
			' For example, 50 gives 50, and 0 gives -1.
			Dim nbMaxPaiements = If(txtNbMaxPaiements.Value <= 0, -1, Decimal.ToInt32(txtNbMaxPaiements.Value))

			' On charge les paiements correspondants
			If _Bordereau.ChargerPaiements(nbMaxPaiements) = False Then
				' If no payments could be loaded, the control is cleared without a message.
				ParentResetAllStatusInfo()
				ParentCursorSetDefaut()

				Reset()
				Exit Sub
			End If

			' On sauvegarde d'abord le bordereau pour en récupérer son ID.
			If _Bordereau.SaveToDatabase = True Then
				' On calcule et sauvegarde les sommes du bordereau
				_Bordereau.CalculerTotaux()
				_Bordereau.Reload()

				' The bordereau is saved first so it gets an ID, then its totals are computed and
				' it is reloaded before the host is told of the creation.
				Dim ev = New BordereauUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Creation)
				OnBordereauUpdated(ev)
				' A handler may replace CurrentBordereau in the event arguments, and the control
				' continues with whatever instance it returns.
				_Bordereau = ev.CurrentBordereau
			Else
				ParentResetAllStatusInfo()
				ParentCursorSetDefaut()

				UserMessage.MessageCritical("Erreur d'enregistrement du bordereau",
											"L'enregistrement du bordereau a échoué.")
				Reset()
				Exit Sub
			End If

			' on recharge le bordereau
			_Bordereau.Reload()

			ParentResetAllStatusInfo()
			ParentCursorSetDefaut()

			' LoadBordereau switches to Consultation, shows the new ID and refreshes the widgets.
			LoadBordereau(_Bordereau)
		End Sub

		Private Sub btn_OterValidationBord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_OterValidationBord.Click
			If _Bordereau Is Nothing Then
				Reset()
				Exit Sub
			End If

			ParentCursorSetHourglass()
			ParentStatusSetInfo(FormIcons.Disquette,
								"Retrait de validation du bordereau {0} en cours ...".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet))

			_Bordereau.OterValidationBordereau()
			' After unvalidation the host is notified, and MajCtl then shows the Validate and
			' Delete buttons again.
			OnBordereauUpdated(New BordereauUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Modification))

			ParentResetAllStatusInfo()
			ParentCursorSetDefaut()

			MajCtl()
		End Sub

		Private Sub btn_ValiderBord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_ValiderBord.Click
			If _Bordereau Is Nothing Then
				Reset()
				Exit Sub
			End If

			ParentCursorSetHourglass()
			ParentStatusSetInfo(FormIcons.Disquette,
								"Validation du bordereau {0} en cours ...".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet))

			_Bordereau.ValiderBordereau()
			' After validation, MajCtl hides Validate and Delete and shows the validation date and
			' unvalidate options.
			OnBordereauUpdated(New BordereauUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Modification))

			ParentResetAllStatusInfo()
			ParentCursorSetDefaut()

			MajCtl()
		End Sub

		Private Sub btn_SupprimerBord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_SupprimerBord.Click
			If _Bordereau Is Nothing Then
				Reset()
				Exit Sub
			End If

			ParentCursorSetHourglass()
			ParentStatusSetInfo(FormIcons.Disquette,
								"Suppression du bordereau {0} en cours ...".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet))

			_Bordereau.Delete()
			' The bordereau is saved only when Delete actually marked it Deleted, and the host is
			' notified only when that save succeeds. Once it is marked, the control is cleared
			' whatever the save result; if it is not marked, the bordereau stays displayed.
			If _Bordereau.DataState = DataState.Deleted Then
				If _Bordereau.SaveToDatabase Then
					OnBordereauUpdated(New BordereauUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Suppression))
				End If

				Reset()
			End If

			ParentResetAllStatusInfo()
			ParentCursorSetDefaut()
		End Sub

		Private Sub Btn_ExporterMuse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Btn_ExporterMuse.Click
			' Exporting is allowed only for a validated bordereau.
			If _Bordereau Is Nothing Then Exit Sub
			If Not _Bordereau.HasValidation Then Exit Sub

			Dim expMuse = New ExportMuse(_Bordereau)
			Dim userSettings = New FacturationUserSettings
			Dim dirFileTest As DirectoryInfo

			ParentCursorSetHourglass()

			dirFileTest = New DirectoryInfo(userSettings.ExportMuseFolder)
			' The last export folder from the user settings is preselected only if it still
			' exists.
			If Not Directory.Exists(dirFileTest.FullName) Then dirFileTest = Nothing

			ParentStatusSetInfo(FormIcons.Processing, "Test de la validité des tiers en cours ...")
			' On commence par valider les tiers
			If expMuse.ValiderTiers() Then
				ParentStatusSetInfo(FormIcons.Ouvrir, "Sélection du répertoire de destination des fichiers d'export MUSE ...")
				dial_Folder.Description = "Sélectionner le répertoire d'extraction des fichiers MUSE"
				If dirFileTest IsNot Nothing Then dial_Folder.SelectedPath = dirFileTest.FullName
				If dial_Folder.ShowDialog = Windows.Forms.DialogResult.OK AndAlso Not String.IsNullOrEmpty(dial_Folder.SelectedPath) Then
					' The chosen folder is stored back into the user settings for the next export.
					userSettings.ExportMuseFolder = dial_Folder.SelectedPath

					ParentStatusSetInfo(FormIcons.Disquette, "Création des fichiers d'export MUSE ...")
					Dim exportResult As ExportFactureResult
					If GallaTor.Config.ApplicationContext.ModeTest Then
						exportResult = expMuse.ExporterInterfaceFacture(dial_Folder.SelectedPath, 0)
					Else
						exportResult = expMuse.ExporterInterfaceFacture(dial_Folder.SelectedPath, 0)
					End If

					' After a successful export, the user may mail the zip and external tiers to
					' accounting. A sent mail records the transfer date, except in test mode. If
					' no mail was sent, the user may still record the date. The host is notified
					' after any successful export.
					If exportResult IsNot Nothing AndAlso exportResult.Passed Then
						Dim TransferedCorrectly As Boolean = False
						Dim user = DirectCast(CurrentUser, LordarenUser)

						If UserMessage.MessageQuestion(MessageQuestionType.YesNo,
													   "Transmission à la comptabilité",
													   "Voulez-vous transmettre automatiquement par mail le fichier généré au service comptable ?") = UserMessageResponse.Yes Then
							Dim stBody As String =
								"L'utilisateur '{3}' vient de générer un fichier d'import MUSE à intégrer.<BR/>" +
								"Ce fichier en pièce jointe de ce mail correspond à un bordereau de {0} cotisations ({1}) référencé sous le n°{2}.<BR/>"

							' The placeholders are filled in order with the payment count, the
							' type label, the full number and the user's name.
							stBody = stBody.ToFormatInvariant(_Bordereau.NombrePaiements, _Bordereau.LibelleTypeBordereau, _Bordereau.LibelleNumeroBordereauComplet, user.NomPrenom)
							stBody += "<BR/>Merci de transmettre à l'utilisateur un bordereau récapitulatif comportant les n° de titres affectés à chaque paiement."

							If ExportMuse.EnvoyerMailFichierExport(user,
																   "Transmission d'un fichier d'import MUSE - " + _Bordereau.LibelleNumeroBordereauComplet,
																   stBody,
																   exportResult.ZipFile,
																   exportResult.TiersExternes) Then
								If Not GallaTor.Config.ApplicationContext.ModeTest Then SaveTransFichierCompta(Date.Now.Date)
								TransferedCorrectly = True
							Else
								UserMessage.MessageCritical("Erreur de transmission de fichier par mail",
															"La transmission du fichier par mail a échouée, veuillez réaliser le mail vous-même ou contacter Jean DUPONT.")
							End If
						End If

						If Not TransferedCorrectly Then
							If UserMessage.MessageQuestion(MessageQuestionType.YesNo,
														   "Enregistrement de la transmission à la comptabilité",
														   "En l'absence d'envoi automatique du fichier par mail au service comptable, voulez-vous malgré tout enregistrer une date de transmission pour cette demande ?") = UserMessageResponse.Yes Then
								SaveTransFichierCompta(Date.Now.Date)
							End If
						End If

						OnBordereauUpdated(New BordereauUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Modification))
					End If
				End If
			End If

			' MajCtl runs again so the transfer date and user fields appear once a transmission
			' has been recorded.
			MajCtl()
			ParentResetAllStatusInfo()
			ParentCursorSetDefaut()
		End Sub

		Private Sub Btn_ViewDetail_Click(sender As Object, e As EventArgs) Handles Btn_ViewDetail.Click
			If _Bordereau Is Nothing Then
				Reset()
				Exit Sub
			End If

			ParentCursorSetHourglass()

			Dim stMessage As String = "Chargement et ouverture du détail du bordereau {0} en cours ...".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet)
			ParentStatusSetInfo(FormIcons.Ouvrir, stMessage)

			' Showing the detail is left to the host through the ShowDetail action; the control
			' keeps its bordereau.
			OnBordereauActionRequested(New BordereauEventArgs(_Bordereau, ControleBordereauAction.ShowDetail))

			ParentResetAllStatusInfo()
			ParentCursorSetDefaut()
		End Sub

		Private Sub btn_MajTitres_Click(sender As Object, e As EventArgs) Handles btn_MajTitres.Click
			If _Bordereau Is Nothing Then
				Reset()
				Exit Sub
			End If

			ParentCursorSetHourglass()

			Dim stMessage As String
			stMessage = "Chargement et ouverture de la mise à jour des titres du bordereau {0} en cours ...".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet)

			ParentStatusSetInfo(FormIcons.Ouvrir, stMessage)

			OnBordereauActionRequested(New BordereauEventArgs(_Bordereau, ControleBordereauAction.ShowDetailTitres))

			ParentResetAllStatusInfo()
			ParentCursorSetDefaut()

			' Unlike ShowDetail, asking for the title update clears the control afterwards.
			Reset()
		End Sub

		Private Sub cmbEspece_ValueChanged(sender As Object, e As EventArgs) Handles cmbEspece.ValueChanged
			' The type list depends on the selected espece, so it is rebuilt on every change.
			LoadTypeCotisation()
		End Sub

		Private Sub ctlCampagne_AnneeChanged(sender As Object, e As EventArgs) Handles ctlCampagne.AnneeChanged
			' The type list also depends on the campaign year, so it is rebuilt when the year
			' changes.
			LoadTypeCotisation()
		End Sub

#End Region

#Region " Propriétés "

		Private _Bordereau As Bordereau
		''' <summary>
		''' The mode is set only in the constructor, Reset, LoadBordereau and the New handler, and
		''' MajCtl reads it on every refresh.
		''' </summary>
		Private _Mode As ModeMajObjet
		Private _AnneeComptable As Annee
		Private _Organisme As Organisme

#End Region

#Region " Evènements "

		''' <summary>
		''' Raised after creation, validation changes, deletion and export, with the affected
		''' bordereau and the action performed.
		''' </summary>
		Public Event BordereauUpdated As EventHandler(Of BordereauUpdatedEventArgs)

		Private Sub OnBordereauUpdated(ByVal e As BordereauUpdatedEventArgs)
			RaiseEvent BordereauUpdated(Me, e)
		End Sub

		''' <summary>
		''' Raised to ask the host to open detail or title-update views for the current bordereau.
		''' </summary>
		Public Event BordereauActionRequested As EventHandler(Of BordereauEventArgs)

		Private Sub OnBordereauActionRequested(ByVal e As BordereauEventArgs)
			RaiseEvent BordereauActionRequested(Me, e)
		End Sub

#End Region

	End Class

End Namespace
