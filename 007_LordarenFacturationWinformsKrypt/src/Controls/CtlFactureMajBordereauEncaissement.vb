' A Krypton user control that shows one Bordereau through the dBindBordereau binding and lets the
' user export it to MUSE, archive or unarchive it, or ask the host for its detail views.
' LoadBordereau stores the bordereau, and Reset or the clear button empties it. Each of these ends
' in MajCtl, which sets button and field visibility from whether a bordereau is loaded and from
' its HasEncaissementCompta flag. Archiving changes are saved to the database and reported through
' BordereauUpdated. The detail buttons only raise BordereauActionRequested, and the handler does
' the real work.
Imports System.ComponentModel
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process.Export

Namespace Controls
Public Class CtlFactureMajBordereauEncaissement
	Inherits GallaTor.Winforms.Krypton.Controls.KryptonUserControl

	Public Sub New()
		InitializeComponent()
	End Sub

#Region " PROPRIETES "

	''' <summary>
	''' Currently shown bordereau; Nothing means empty, in which case MajCtl hides every field and
	''' button and the click handlers stop early.
	''' </summary>
	Private _Bordereau As Bordereau

#End Region

#Region " EVENENEMT "

	''' <summary>
	''' Raised only from ArchivageBordereau after a successful save, always with
	''' ActionRealiseSurObjet.Modification.
	''' </summary>
	Public Event BordereauUpdated As EventHandler(Of BordereauUpdatedEventArgs)

	Private Sub OnBordereauUpdated(e As BordereauUpdatedEventArgs)
		RaiseEvent BordereauUpdated(Me, e)
	End Sub

	''' <summary>
	''' Raised synchronously between the status message and its reset, so the hourglass stays while
	''' the handler opens the requested view.
	''' </summary>
	Public Event BordereauActionRequested As EventHandler(Of BordereauEventArgs)

	Private Sub OnBordereauActionRequested(e As BordereauEventArgs)
		RaiseEvent BordereauActionRequested(Me, e)
	End Sub

#End Region

#Region "MISE A JOUR VISUELLE"

	Public Sub Reset()
		' Points the binding at the Bordereau type instead of an instance, so the bound fields
		' keep their layout with no record behind them.
		Me.dBindBordereau.DataSource = GetType(Bordereau)

		_Bordereau = Nothing

		MajCtl()
	End Sub

	Public Function LoadBordereau(bord As Bordereau) As Boolean

		If bord Is Nothing Then
			Throw New ArgumentNullException(NameOf(bord))
		End If

		' A bordereau without a TypeCotisation is refused with False, and whatever was loaded
		' before stays displayed unchanged.
		If bord.TypeCotisation Is Nothing Then
			Return False
		End If

		_Bordereau = bord
		Me.dBindBordereau.DataSource = _Bordereau

		Me.Lbl_IDBordereau.Text = "ID : {0}".ToFormatInvariant(_Bordereau.IdBordereau)
	
		MajCtl()

		Return True
	End Function

	Private Sub MajCtl()

		' For example, with HasEncaissementCompta True, Btn_Archiver is disabled,
		' Btn_OterArchivage is enabled, and the archive date and user fields are shown.
		Dim bDisplay As Boolean = _Bordereau IsNot Nothing

		Me.Btn_EffacerBord.Visible = bDisplay
		Me.Btn_ExporterMuse.Visible = bDisplay
		Me.Btn_MajTitres.Visible = bDisplay
		Me.Btn_ViewDetail.Visible = bDisplay
		Me.Btn_Archiver.Visible = bDisplay
		Me.Btn_OterArchivage.Visible = bDisplay

		Me.txtModePaiement.Visible = bDisplay
		Me.txtCampagne.Visible = bDisplay
		Me.txtEspece.Visible = bDisplay
		Me.txtTypeCotisation.Visible = bDisplay
		Me.txtAnneeComptable.Visible = bDisplay
		Me.txtNumOrdre.Visible = bDisplay
		Me.txtDtEmission.Visible = bDisplay
		Me.txtNbPaiements.Visible = bDisplay
		Me.txtDtValidation.Visible = bDisplay
		Me.txtSommeTotale.Visible = bDisplay
		Me.Lbl_IDBordereau.Visible = bDisplay
		Me.txtDtTransFichierCompta.Visible = bDisplay
		Me.txtUserTransFichierCompta.Visible = bDisplay

		If bDisplay Then

			Btn_Archiver.Enabled = Not _Bordereau.HasEncaissementCompta
			Btn_OterArchivage.Enabled = _Bordereau.HasEncaissementCompta

			Me.txtDtArchivage.Visible = _Bordereau.HasEncaissementCompta
			Me.txtUserArchivage.Visible = _Bordereau.HasEncaissementCompta
		Else
			Me.txtDtArchivage.Visible = False
			Me.txtUserArchivage.Visible = False
		End If

	End Sub

	''' <summary>
	''' Returns True without saving when the bordereau is already in the requested state, and False
	''' when nothing is loaded or the save fails.
	''' </summary>
	Private Function ArchivageBordereau(bArchiver As Boolean) As Boolean

		If _Bordereau Is Nothing Then
			Return False
		End If

		If _Bordereau.HasEncaissementCompta = bArchiver Then
			Return True
		End If

		' The previous stamp is kept so a failed save can put it back.
		Dim dtPrecedente = _Bordereau.DateEncaissementCompta
		Dim userPrecedent = _Bordereau.UserEncaissementCompta

		If bArchiver Then
			_Bordereau.DateEncaissementCompta = Date.Now
			_Bordereau.UserEncaissementCompta = CurrentUser.NomUtilisateur
		Else
			_Bordereau.DateEncaissementCompta = Date.MinValue
			_Bordereau.UserEncaissementCompta = String.Empty
		End If

		' BordereauUpdated is raised only when the save succeeded; otherwise the previous archive
		' stamp is put back and False returned.
		Dim bSaved = _Bordereau.SaveToDatabase()
		If Not bSaved Then
			_Bordereau.DateEncaissementCompta = dtPrecedente
			_Bordereau.UserEncaissementCompta = userPrecedent
			Return False
		End If
		OnBordereauUpdated(New BordereauUpdatedEventArgs(_Bordereau, ActionRealiseSurObjet.Modification))

		Return bSaved
	End Function

#End Region

#Region " CLICK "

	Private Sub Btn_EffacerBord_Click(sender As Object, e As EventArgs) Handles Btn_EffacerBord.Click

		Reset()

	End Sub

	Private Sub Btn_ExporterMuse_Click(sender As Object, e As EventArgs) Handles Btn_ExporterMuse.Click

		If _Bordereau Is Nothing Then
			Exit Sub
		End If

		' The chosen folder is written back into ImportMuseFolder, so it becomes the dialog's
		' starting folder next time.
		Dim export = New ExportMuse(_Bordereau)
		Dim setting = New FacturationUserSettings

		ParentCursorSetHourglass()
		ParentStatusSetInfo(FormIcons.Ouvrir, "Sélection du répertoire de destination de fichier d'export MUSE ...")

		dial_Folder.Description = "Sélectionner le répertoire d'extraction des fichiers MUSE"
		dial_Folder.SelectedPath = setting.ImportMuseFolder

		If dial_Folder.ShowDialog = DialogResult.OK AndAlso Not String.IsNullOrEmpty(dial_Folder.SelectedPath) Then

			setting.ImportMuseFolder = dial_Folder.SelectedPath

			ParentStatusSetInfo(FormIcons.Disquette, "Création des fichiers d'export MUSE ...")

			Dim files = export.ExporterInterfaceEncaissements(dial_Folder.SelectedPath)

			' The archive question is only asked when the export returned files; a cancelled
			' dialog skips both the export and the question.
			If files IsNot Nothing Then
				If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Archivage du bordereau",
						   "Voulez-vous archiver le bordereau {0} suite à la génération de ce fichier d'encaissement ?",
						   _Bordereau.LibelleNumeroBordereauComplet) = UserMessageResponse.Yes Then

					ArchivageBordereau(True)
				End If
			End If
		End If

		' Runs on every path past the first check, so an archive made just above is reflected in
		' the buttons.
		MajCtl()
		ParentResetAllStatusInfo()
		ParentCursorSetDefaut()
	End Sub

	Private Sub Btn_Archiver_Click(sender As Object, e As EventArgs) Handles Btn_Archiver.Click

		ArchivageBordereau(True)

		MajCtl()
	End Sub

	Private Sub Btn_OterArchivage_Click(sender As Object, e As EventArgs) Handles Btn_OterArchivage.Click

		ArchivageBordereau(False)

		MajCtl()
	End Sub

	Private Sub Btn_ViewDetail_Click(sender As Object, e As EventArgs) Handles Btn_ViewDetail.Click

		' Calls Reset rather than exiting quietly, so the buttons get hidden again.
		If _Bordereau Is Nothing Then
			Reset()
			Exit Sub
		End If

		ParentCursorSetHourglass()
		Dim loadText = "Chargement et ouverture du détail du bordereau {0} en cours ...".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet)
		ParentStatusSetInfo(FormIcons.Ouvrir, loadText)

		OnBordereauActionRequested(New BordereauEventArgs(_Bordereau, ControleBordereauAction.ShowDetail))

		ParentResetAllStatusInfo()
		ParentCursorSetDefaut()
	End Sub

	Private Sub Btn_MajTitres_Click(sender As Object, e As EventArgs) Handles Btn_MajTitres.Click

		If _Bordereau Is Nothing Then
			Reset()
			Exit Sub
		End If

		ParentCursorSetHourglass()
		Dim loadText = "Chargement et ouverture de la mise à jour des titres du bordereau {0} en cours ...".ToFormatInvariant(_Bordereau.LibelleNumeroBordereauComplet)
		ParentStatusSetInfo(FormIcons.Ouvrir, loadText)

		OnBordereauActionRequested(New BordereauEventArgs(_Bordereau, ControleBordereauAction.ShowDetailTitres))

		ParentResetAllStatusInfo()
		ParentCursorSetDefaut()

		' Unlike ShowDetail, the title update request empties the control afterwards.
		Reset()
	End Sub

#End Region

End Class
End Namespace
