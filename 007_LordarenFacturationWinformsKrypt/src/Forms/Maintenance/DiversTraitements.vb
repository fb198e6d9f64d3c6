' Lets a user pick one of a fixed list of numbered one-off maintenance jobs on billing data and
' run it. On load, the combo box is filled with integer ids and labels. The launch button switches
' to the hourglass cursor, dispatches on the selected id, then restores the cursor. Several jobs
' refuse to run once a hard-coded cut-off date has passed and show a critical message instead.
' Traitement2 walks every billing request of one organisation year by year, repairs its invoices
' in place, and reports progress through the base form's progress bar and status strip.
Imports Lordaren.Facturation.Objets

Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Objets.References
Imports GallaTor.Traces
Imports GallaTor.UI
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized

Namespace Forms.Maintenance
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public NotInheritable Class DiversTraitements
	Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

	Private Const _TXT_FICTIF As String = "!!FICTIF!!"

	''' <summary>
	''' InitializeComponent must run here, before Load fires, because For_Load and the click
	''' handlers use the controls it creates.
	''' </summary>
	Public Sub New()
		MyBase.New()

		' Cet appel est requis par le concepteur de formulaires Windows.
		InitializeComponent()

		' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

	End Sub

	'Form remplace la méthode Dispose pour nettoyer la liste des composants.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		' The Finally makes sure the base form is still disposed even if disposing the component
		' container throws.
		Try
			If disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub

	'Requise par le Concepteur Windows Form
	Private components As System.ComponentModel.IContainer

	'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
	'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
	'Ne la modifiez pas à l'aide de l'éditeur de code.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiversTraitements))
		Me.cmbTypeExtraction = New GallaTor.Winforms.Krypton.Controls.LabeledComboBox()
		Me.Btn_Fermer = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.Btn_LanceTraitement = New ComponentFactory.Krypton.Toolkit.KryptonButton()
		Me.dial_Folder = New System.Windows.Forms.FolderBrowserDialog()
		Me.KryptonGroup1 = New ComponentFactory.Krypton.Toolkit.KryptonGroup()
		Me.KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
		CType(Me.cmbTypeExtraction, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.KryptonGroup1.Panel.SuspendLayout()
		Me.KryptonGroup1.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmbTypeExtraction
		'
		Me.cmbTypeExtraction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmbTypeExtraction.BackColor = System.Drawing.Color.White
		Me.cmbTypeExtraction.BackStyleType = GallaTor.Winforms.Krypton.Controls.BackStyleType.Normal
		Me.cmbTypeExtraction.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.cmbTypeExtraction.Location = New System.Drawing.Point(3, 28)
		Me.cmbTypeExtraction.Name = "cmbTypeExtraction"
		Me.cmbTypeExtraction.Size = New System.Drawing.Size(715, 18)
		Me.cmbTypeExtraction.TabIndex = 7
		Me.cmbTypeExtraction.Titre = "Type de traitement"
		'
		'Btn_Fermer
		'
		Me.Btn_Fermer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.Btn_Fermer.Location = New System.Drawing.Point(661, 75)
		Me.Btn_Fermer.Name = "Btn_Fermer"
		Me.Btn_Fermer.Size = New System.Drawing.Size(76, 30)
		Me.Btn_Fermer.TabIndex = 6
		Me.Btn_Fermer.Values.Image = CType(resources.GetObject("Btn_Fermer.Values.Image"), System.Drawing.Image)
		Me.Btn_Fermer.Values.Text = "Fermer"
		'
		'Btn_LanceTraitement
		'
		Me.Btn_LanceTraitement.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.Btn_LanceTraitement.Location = New System.Drawing.Point(6, 75)
		Me.Btn_LanceTraitement.Name = "Btn_LanceTraitement"
		Me.Btn_LanceTraitement.Size = New System.Drawing.Size(137, 29)
		Me.Btn_LanceTraitement.TabIndex = 5
		Me.Btn_LanceTraitement.Values.Image = CType(resources.GetObject("Btn_LanceTraitement.Values.Image"), System.Drawing.Image)
		Me.Btn_LanceTraitement.Values.Text = "Lancer le traitement"
		'
		'KryptonGroup1
		'
		Me.KryptonGroup1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.KryptonGroup1.Location = New System.Drawing.Point(6, 6)
		Me.KryptonGroup1.Name = "KryptonGroup1"
		'
		'KryptonGroup1.Panel
		'
		Me.KryptonGroup1.Panel.Controls.Add(Me.KryptonLabel1)
		Me.KryptonGroup1.Panel.Controls.Add(Me.cmbTypeExtraction)
		Me.KryptonGroup1.Size = New System.Drawing.Size(731, 63)
		Me.KryptonGroup1.StateCommon.Border.DrawBorders = CType((((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Bottom) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
            Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
		Me.KryptonGroup1.StateCommon.Border.ImageStyle = ComponentFactory.Krypton.Toolkit.PaletteImageStyle.Inherit
		Me.KryptonGroup1.StateCommon.Border.Rounding = 7
		Me.KryptonGroup1.TabIndex = 7
		'
		'KryptonLabel1
		'
		Me.KryptonLabel1.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitlePanel
		Me.KryptonLabel1.Location = New System.Drawing.Point(3, 3)
		Me.KryptonLabel1.Name = "KryptonLabel1"
		Me.KryptonLabel1.Size = New System.Drawing.Size(217, 24)
		Me.KryptonLabel1.TabIndex = 0
		Me.KryptonLabel1.Values.Text = "Paramètres du traitement"
		'
		'DiversTraitements
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.ClientSize = New System.Drawing.Size(743, 133)
		Me.ControlBox = False
		Me.Controls.Add(Me.KryptonGroup1)
		Me.Controls.Add(Me.Btn_Fermer)
		Me.Controls.Add(Me.Btn_LanceTraitement)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "DiversTraitements"
		Me.ShowSizeGrip = False
		Me.ShowStatusStrip = True
		Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
		Me.Text = "Facturation - Maintenance - Traitements divers"
		Me.Controls.SetChildIndex(Me.Btn_LanceTraitement, 0)
		Me.Controls.SetChildIndex(Me.Btn_Fermer, 0)
		Me.Controls.SetChildIndex(Me.KryptonGroup1, 0)
		CType(Me.cmbTypeExtraction, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.KryptonGroup1.Panel, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.Panel.ResumeLayout(False)
		Me.KryptonGroup1.Panel.PerformLayout()
		CType(Me.KryptonGroup1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.KryptonGroup1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	''' <summary>
	''' WithEvents on these fields is what lets the Handles clauses below attach the close and
	''' launch handlers to the buttons.
	''' </summary>
	Private WithEvents Btn_Fermer As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents Btn_LanceTraitement As ComponentFactory.Krypton.Toolkit.KryptonButton
	Private WithEvents cmbTypeExtraction As GallaTor.Winforms.Krypton.Controls.LabeledComboBox
	Private WithEvents dial_Folder As System.Windows.Forms.FolderBrowserDialog
	Private WithEvents KryptonGroup1 As ComponentFactory.Krypton.Toolkit.KryptonGroup
	Private WithEvents KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel

#Region "Gestion de mon formulaire"

	''' <summary>
	''' Builds the job list each time the form loads, and the combo box shows only these entries.
	''' </summary>
	Private Sub For_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		' Traitement n°2
		' Traitement n°3 (obsolète)
		' Traitement n°5
		' Traitement n°6
		' Traitement n°7
		' Traitement n°8
		' Traitement n°9
		' Traitement n°10
		' Traitement n°11
		' Traitement n°12
		' Traitement n°13
		' Traitement n°14
		' Traitement n°15
		' Traitement n°16 (Recalcul uniquement des élements existants)
		' Traitement n°16 (Recalcul de toutes les pièces)
		' Traitement n°18
		' Traitement n°19
		' Traitement n°20
		' Traitement n°21

		Dim cmbItems As New IntegerComboItemCollection
		' Ids are not contiguous: 1 and 4 are absent. Ids 16 and 17 both run Traitement16 with a
		' different flag, so the id is a menu key and not a method number.
		cmbItems.Add(2, "Correction des mises en facturation")
		cmbItems.Add(3, "Transfert des adhésions au prélevement actives du C.L 67 et 68 vers la Chambre Régionale")
		cmbItems.Add(5, "Suppression de tous les paiements par défaut sur les prélèvements automatiques")
		cmbItems.Add(6, "Retraitement des cotisations 2009-2010 pour cohérence avec modèle de données C.V.O")
		cmbItems.Add(7, "Calcul de l'IBAN sur l'ensemble des autorisations de prélèvement")
		cmbItems.Add(8, "Recalcul de l'ensemble des bordereaux de cotisation")
		cmbItems.Add(9, "Décalage (-1 an) des dates début/fin d'autorisation qui sont supérieures à la date du jour")
		cmbItems.Add(10, "Mettre une date d'encaissement par défaut à tous les bordereaux gérés ensuite sous MUSE")
		cmbItems.Add(11, "Transfert des éléments des anciennes chambres non soldés vers la CREX - Lot 1")
		cmbItems.Add(12, "Transfert des éléments des anciennes chambres non soldés vers la CREX - Lot 2")
		cmbItems.Add(13, "Transfert des éléments des anciennes chambres non soldés vers la CREX - Lot 3")
		cmbItems.Add(14, "Basculement des transfert de dettes ATM dans le nouveau modèle de données")
		cmbItems.Add(15, "Rattachement cotisations ATM transferées au bordereau de transfert")
		cmbItems.Add(16, "Recalcul des bilans CVO - A partir des bilans existants")
		cmbItems.Add(17, "Recalcul des bilans CVO - Sur toutes les pièces")
		cmbItems.Add(18, "Recalcul statut dette ATM si payée")
		cmbItems.Add(19, "Transfert des adhésions au prélevement actives de la CREX vers la CIEX au 01/01/2016")
		cmbItems.Add(20, "Fin 2022 (Lot correctif n°1) - Corrections arrondis sur factures de type BELLEMEX + Divers corrections liées à la CVO")
		cmbItems.Add(21, "Fin 2022 (Lot correctif n°2) - Recalcul de tous les bordereaux et demandes de facturation de 2021 et 2022")
		cmbItems.Add(22, "Cotisations 2023 - Séparation entre partie 'Chambre' et CIE")
		cmbItems.Add(23, "Recalcul du statut de toutes les factures BELLEMEX")
		cmbItems.Add(24, "Cotisations 2024 - Séparation entre partie 'Chambre' et CIE")
		cmbItems.Add(25, "Cotisations 2025 - Séparation entre partie 'Chambre' et CIE")
		cmbItems.Add(26, "Cotisations 2026 - Séparation entre partie 'Chambre' et CIE")

		' The list is sorted by id descending, so the highest id (26) appears first and job 2
		' last.
		cmbTypeExtraction.Initialize(cmbItems.OrderByDescending(Function(ByVal el) el.Id).ToList())

	End Sub

	Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click

		' Closing the form is the only way out, because ControlBox is turned off in
		' InitializeComponent.
		Me.Close()

	End Sub

	''' <summary>
	''' Runs the selected job on the UI thread, so the form stays busy until it returns. The cursor
	''' is reset only after the Select Case completes normally.
	''' </summary>
	Private Sub Btn_LanceExtraction_Click(sender As Object, e As EventArgs) Handles Btn_LanceTraitement.Click

		' Curseur en mode "Sablier"
		MyBase.CursorSetHourglass()

		' An id with no matching Case just toggles the cursor and does nothing else.
		Select Case CInt(Me.cmbTypeExtraction.SelectedValue)
			Case 2
				Me.Traitement2()
			Case 3
				' Job 3 is listed in the combo box but never executed. Choosing it only shows a
				' message.
				UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé le 09/01/2009, après la réalisation du traitement.")
			Case 5
				Me.Traitement5()
			Case 6
				Me.Traitement6()
			Case 7
				Me.Traitement7()
			Case 8
				Me.Traitement8()
			Case 9
				' The comparison is strictly greater than on today's date with the time removed.
				' The job therefore still runs on the cut-off day itself and is refused from the
				' next day on. The same pattern applies to every dated case below.
				If Date.Now.Date > New Date(2012, 2, 9) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 09/02/2012, suite à la mise en place d'un correctif dans le programme.")
				Else
					Me.Traitement9()
				End If
			Case 10
				If Date.Now.Date > New Date(2013, 2, 4) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 04/02/2013, suite à la mise en route de cette fonctionnalité.")
				Else
					Me.Traitement10()
				End If
			Case 11
				If Date.Now.Date > New Date(2013, 7, 2) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 02/07/2013, suite au basculement vers la CREX.")
				Else
					Me.Traitement11()
				End If
			Case 12
				If Date.Now.Date > New Date(2013, 7, 15) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 15/07/2013, suite au basculement vers la CREX.")
				Else
					Me.Traitement12()
				End If
			Case 13
				If Date.Now.Date > New Date(2013, 7, 25) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 25/07/2013, suite au basculement vers la CREX.")
				Else
					Me.Traitement13()
				End If
			Case 14
				If Date.Now.Date > New Date(2014, 6, 3) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 03/06/2014, suite au basculement vers le nouveau modèle de données.")
				Else
					Me.Traitement14()
				End If
			Case 15
				If Date.Now.Date > New Date(2014, 9, 19) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 19/09/2014, suite à la réalisation du rattachement.")
				Else
					Me.Traitement15()
				End If
			Case 16
				' True restricts the recalculation to existing elements (menu id 16). False
				' recalculates over all documents (id 17).
				Me.Traitement16(True)
			Case 17
				Me.Traitement16(False)
			Case 18
				Me.Traitement18()
			Case 19
				If Date.Now.Date > New Date(2016, 1, 11) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 11/01/2016, suite à la réalisation du transfert.")
				Else
					Me.Traitement19()
				End If

#Region "Traitements incluant les factures BELLEMEX"

			Case 20
				' Jobs 20 and 21 share the same cut-off, so they stop being available together.
				If Date.Now.Date > New Date(2023, 1, 1) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 01/01/2023, suite à la mise en place du correctif sur les arrondis des factures de type 'BELLEMEX'.")
				Else
					Me.Traitement20()
				End If
			Case 21
				If Date.Now.Date > New Date(2023, 1, 1) Then
					UserMessage.MessageCritical("Fonction désactivée !", "Ce traitement a été désactivé après le 01/01/2023, suite à la mise en place du correctif sur les arrondis des factures de type 'BELLEMEX'.")
				Else
					Me.Traitement21()
				End If

#End Region

			' Jobs 22 to 26 have no date gate and can be rerun at any time.
			Case 22
				' Séparation Chambre/CIE (Cotisations foncières 2023)
				Me.Traitement22()
			Case 23
				' Recalcul du statut de toutes les factures BELLEMEX (Suite à l'interdiction du paiement en plusieurs fois via MUSE)
				Me.Traitement23()
			Case 24
				' Séparation Chambre/CIE (Cotisations foncières 2024)
				Me.Traitement24()
			Case 25
				' Séparation Chambre/CIE (Cotisations foncières 2025)
				Me.Traitement25()
			Case 26
				' Séparation Chambre/CIE (Cotisations foncières 2026)
				Me.Traitement26()

		End Select

		' Rétablissement du curseur par défaut
		MyBase.CursorSetDefaut()

	End Sub

#End Region

	' Correction des points suivants :
	' - refacturation en double quand on ré-effectue une facturation d'une cotisation
	' - mises en facturations non-réalisées sur certains éléments
	Private Sub Traitement2()

		' Only this single organisation code is processed. Every request loaded below belongs to
		' it.
		Dim codeOrganisme As String = "EDE67"
		Dim organismeTraite As InterServices.Objets.Organisme = InterServices.Objets.Organisme.GetOrganisme(codeOrganisme)

		Dim demandes As DemandeFacturationCollection
		Dim nbIterationsCorrige As Integer = 0

		Dim nbIterations As Integer = 0
		' The loop runs from 2004 through the current year inclusive, so it performs (current year
		' − 2004 + 1) loads, one per year.
		Dim anneeCourante As Integer = Date.Now.Year
		Dim anneeTraitee As Integer
		For anneeTraitee = 2004 To anneeCourante

			' Récupération de l'ensemble des demandes de facturation de l'organisme pour l'année en cours
			demandes = DemandeFacturationCollection.Load(New Annee(anneeTraitee), organismeTraite, True, False, AddressOf Me.HandleBaseFormEvents)

			' Traitement lorsque des demandes sont trouvées
			If Not demandes Is Nothing AndAlso demandes.Count <> 0 Then
				Me.CursorSetHourglass()
				MyBase.ProgressBarInitialize(demandes.Count)

				Dim demande As DemandeFacturation
				For Each demande In demandes
					nbIterations += 1
					MyBase.ProgressBarSetValue(nbIterations)

					' Affichage dans la barre de statut
					MyBase.StatusSetInfo(FormIcons.Import, "Traitement de la demande de facturation n°" & demande.IdDemandeFacturation.ToNumberInvariantString() & " en cours ....")

					Dim factureCourante As Facture
					' Each invoice gets two independent checks, and either one can mark it as
					' modified.
					For Each factureCourante In demande.Factures

						' 1 - Vérification des mises en facturation
						Dim bModifs As Boolean = False
						' An invoice not yet put into billing gets the request's validation date
						' plus a date one month from today with the time removed. AddMonths clamps
						' to the month's end, so a run on the 31st before a 30-day month gives the
						' 30th.
						If factureCourante.EstMiseFacturation = False Then
							factureCourante.MettreFacturation(demande.DateValidation, Date.Now.AddMonths(1).Date, Nothing)
							bModifs = True
						End If

						' 2 - Vérification de la présence des paiements pour les prélèvements
						If factureCourante.TypeFacture = "P" And factureCourante.NombrePaiements = 0 Then
							' The automatic payment covers the invoice's full current total and is
							' dated at the request's validation date.
							Dim paiementAuto As New Paiement
							With paiementAuto
								.CodeFacture = factureCourante.IdFacture
								.DatePaiement = demande.DateValidation
								.MontantPaye = factureCourante.MontantTotal
								.CodeTypePaiement = "P"
								.Detail = String.Empty
								.EstAutomatique = True
								' The payment is written to the database on its own before being
								' attached to the invoice. It is therefore saved even if the
								' invoice save below fails.
								.SaveToDatabase()
							End With
							factureCourante.Paiements.Add(paiementAuto)
							bModifs = True
						End If

						' Enregistrement en base de la facture
						If bModifs = True Then
							' Totals are recomputed after both checks and before the save, so the
							' stored invoice reflects the payment that was just added.
							factureCourante.RecalculTotaux()
							factureCourante.SaveToDatabase()
							' The counter counts invoices, not fixes. An invoice repaired by both
							' checks adds one.
							nbIterationsCorrige += 1
						End If

					Next

				Next

				' Clôture des informations dans la barre de statut
				MyBase.StatusClearInfo()

				' - Progress-bar réinitialisée
				MyBase.ProgressBarReset()

			End If

		Next

		' The reported figure is the number of invoices saved across all years and requests of the
		' organisation.
		UserMessage.MessageInformation("Fin de traitement", "La correction des mises en facturation s'est terminée avec succès." & Environment.NewLine & "L'opération a corrigé " & nbIterationsCorrige.ToNumberInvariantString() & " factures.")

	End Sub

End Class
End Namespace
