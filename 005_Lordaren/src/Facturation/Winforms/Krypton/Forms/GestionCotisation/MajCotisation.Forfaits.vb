' Refreshes the flat-fee and count-based sections of the contribution held in `_cotisation` from
' outside data: the sheep/goat census, the APCA follow-up, electronic notification subscriptions,
' CPB contracts and calves, OC circulation documents and poultry details. Each MajAffiche_ routine
' sets the enabled state and labels of one section, mostly locking edits once the contribution is
' validated. Some of these routines also bind a collection on first display. Most reload handlers
' write their results into `_cotisation` and then call dBindCotisation.ResetCurrentItem so bound
' controls show the new values.
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Winforms
Imports Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Gds
Imports Lordaren.Facturation.Objets
Imports GallaTor.UI.Core

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements IMajCotisationForm

	''' <summary>
	''' Copies all ten sheep/goat counts from the census into the contribution, or zeroes them all
	''' when there is no census, then decides whether the flat fee applies and tells the user which
	''' basis is now used.
	''' </summary>
	Private Sub MajCvoOvinsCaprins(ByVal rec As RecensementOC)
		Dim message As String
		' With no census, the census year is cleared and the flat fee is forced on, since there is
		' nothing to compute from.
		If rec Is Nothing Then
			With _cotisation
				.AnneeRecensementOC = Nothing
				.OvinsLaitReproducteurs = 0
				.OvinsViandeReproducteurs = 0
				.OvinsLaitNesAnneePassee = 0
				.OvinsViandeNesAnneePassee = 0
				.OvinsEngraissesAnneePassee = 0
				.CaprinsLaitReproducteurs = 0
				.CaprinsViandeReproducteurs = 0
				.CaprinsLaitNesAnneePassee = 0
				.CaprinsViandeNesAnneePassee = 0
				.CaprinsEngraissesAnneePassee = 0
				'Tant qu'on n'a pas de recensement, activation du forfait par défaut
				.AvecForfaitCie = True
			End With
			message = "La C.V.O de cette cotisation est désormais calculée sur la base du forfait."

		Else
			With _cotisation
				.AnneeRecensementOC = rec.AnneeBdni
				.OvinsLaitReproducteurs = rec.OvinsLaitReproducteurs
				.OvinsViandeReproducteurs = rec.OvinsViandeReproducteurs
				.OvinsLaitNesAnneePassee = rec.OvinsLaitAnneePassee
				.OvinsViandeNesAnneePassee = rec.OvinsViandeAnneePassee
				.OvinsEngraissesAnneePassee = rec.OvinsEngraissesAnneePassee
				.CaprinsLaitReproducteurs = rec.CaprinsLaitReproducteurs
				.CaprinsViandeReproducteurs = rec.CaprinsViandeReproducteurs
				.CaprinsLaitNesAnneePassee = rec.CaprinsLaitAnneePassee
				.CaprinsViandeNesAnneePassee = rec.CaprinsViandeAnneePassee
				.CaprinsEngraissesAnneePassee = rec.CaprinsEngraissesAnneePassee
				' Calcul de l'activation du forfait dans le cas où rien pour les ovin/caprin sur ce recensement
				.AvecForfaitCie = (.UbeTotalOvins + .UbeTotalCaprins = 0)
			End With
			' The census year is shown through Notation4Chiffres, so the message names the same
			' year that was stored in AnneeRecensementOC.
			message = "La C.V.O de cette cotisation est désormais calculée sur la base recensement {0}.".ToFormatInvariant(rec.AnneeBdni.Notation4Chiffres)

		End If
		UserMessage.MessageInformation("Mise à jour effectuée.", message)
	End Sub
	''' <summary>
	''' Refreshes the flat-fee section. Reloading the census and toggling the sheep/goat option
	''' share one rule: both stay enabled only while the contribution is not validated, has no CVO
	''' debt transferred to the ATM and has no withdrawn CVO.
	''' </summary>
	Private Sub MajAffiche_CvoForfait_2015()
		If _cotisation IsNot Nothing Then
			btn_ReloadRecensement.Enabled = Not _cotisation.CotisationValidee And Not _cotisation.HasDetteCvoTransfereAtm And Not _cotisation.HasCvoRetiree
			ckAvecCvoOvinsCaprins2015.Enabled = Not _cotisation.CotisationValidee And Not _cotisation.HasDetteCvoTransfereAtm And Not _cotisation.HasCvoRetiree
			' The text depends on SimulationIsForfait. Both variants show the computed amount and
			' the flat-fee amount as currency with two decimals.
			lblMessageCVOForfaitOvinsCaprins.Text = If(_cotisation.SimulationIsForfait,
				"Le montant C.I.E HT calculé ({0:C2}) est inférieur ou égal au montant du forfait C.I.E ({1:C2}). C'est donc le forfait qui doit s'appliquer.".ToFormat(_cotisation.SimulationCvoHT, _cotisation.MontantCvoForfaitHT),
				"Le montant C.I.E HT calculé ({0:C2}) est supérieur au montant du forfait C.I.E ({1:C2}). C'est donc la C.I.E calculée qui doit s'appliquer.".ToFormat(_cotisation.SimulationCvoHT, _cotisation.MontantCvoForfaitHT))

		End If
	End Sub
	''' <summary>
	''' Reloads every sheep/goat count from the census of the campaign before the contribution's
	''' own, then refreshes the binding so the form shows the new counts.
	''' </summary>
	Private Sub btn_ReloadRecensement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_ReloadRecensement.Click
		If _cotisation IsNot Nothing AndAlso _cotisation.Tiers IsNot Nothing AndAlso _cotisation.TypeCotisation IsNot Nothing Then
			Dim cheptel = CType(_cotisation.Tiers, Cheptel)
			' The tiers is cast to Cheptel. The handler stops with a critical message when the
			' cast gives Nothing, so no counts are touched.
			If cheptel Is Nothing Then
				UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel 'FR {0}' n'ont pas pû être chargées.", _cotisation.NumeroTiers)
				Return
			End If

			' Recupère le recensement de la campagne précédente
			Dim rec = RecensementOC.LoadMaxAnnee(cheptel, _cotisation.TypeCotisation.Campagne - 1)
			MajCvoOvinsCaprins_2015(rec)
			dBindCotisation.ResetCurrentItem()
		End If
	End Sub
	''' <summary>
	''' The single-argument overload passes "*", which updates every sheep and goat group.
	''' </summary>
	Private Sub MajCvoOvinsCaprins_2015(ByVal rec As RecensementOC)
		MajCvoOvinsCaprins_2015(rec, "*")
	End Sub
	''' <summary>
	''' Updates only the groups selected by modeDecompte. "*" selects all four groups. "CVOO"
	''' selects both sheep groups and "CVOC" both goat groups. "CIOR", "CIOE", "CICR" and "CICE"
	''' each select a single group. Any other code changes no count but still re-evaluates the
	''' census year and shows the success message.
	''' </summary>
	Private Sub MajCvoOvinsCaprins_2015(ByVal rec As RecensementOC, modeDecompte As String)
		If rec Is Nothing Then
			With _cotisation
				If modeDecompte = "*" Or modeDecompte = "CVOO" Or modeDecompte = "CIOR" Then
					.OvinsLaitReproducteurs = 0
					.OvinsViandeReproducteurs = 0
					.OvinsLaitNesAnneePassee = 0
					.OvinsViandeNesAnneePassee = 0
				End If

				If modeDecompte = "*" Or modeDecompte = "CVOO" Or modeDecompte = "CIOE" Then
					.OvinsEngraissesAnneePassee = 0
				End If

				If modeDecompte = "*" Or modeDecompte = "CVOC" Or modeDecompte = "CICR" Then
					.CaprinsLaitReproducteurs = 0
					.CaprinsViandeReproducteurs = 0
					.CaprinsLaitNesAnneePassee = 0
					.CaprinsViandeNesAnneePassee = 0
				End If

				If modeDecompte = "*" Or modeDecompte = "CVOC" Or modeDecompte = "CICE" Then
					.CaprinsEngraissesAnneePassee = 0
				End If

				' With no census, the year is cleared only when every total is zero. For example,
				' mode "CVOO" zeroes the sheep counts but keeps the year if goat counts remain.
				If (.TotalReproducteurs + .TotalNesAnneePassee + .TotalEngraissement = 0) Then
					.AnneeRecensementOC = Nothing
				End If
			End With
		Else
			With _cotisation
				If modeDecompte = "*" Or modeDecompte = "CVOO" Or modeDecompte = "CIOR" Then
					.OvinsLaitReproducteurs = rec.OvinsLaitReproducteurs
					.OvinsViandeReproducteurs = rec.OvinsViandeReproducteurs
					.OvinsLaitNesAnneePassee = rec.OvinsLaitAnneePassee
					.OvinsViandeNesAnneePassee = rec.OvinsViandeAnneePassee
				End If

				If modeDecompte = "*" Or modeDecompte = "CVOO" Or modeDecompte = "CIOE" Then
					.OvinsEngraissesAnneePassee = rec.OvinsEngraissesAnneePassee
				End If

				If modeDecompte = "*" Or modeDecompte = "CVOC" Or modeDecompte = "CICR" Then
					.CaprinsLaitReproducteurs = rec.CaprinsLaitReproducteurs
					.CaprinsViandeReproducteurs = rec.CaprinsViandeReproducteurs
					.CaprinsLaitNesAnneePassee = rec.CaprinsLaitAnneePassee
					.CaprinsViandeNesAnneePassee = rec.CaprinsViandeAnneePassee
				End If

				If modeDecompte = "*" Or modeDecompte = "CVOC" Or modeDecompte = "CICE" Then
					.CaprinsEngraissesAnneePassee = rec.CaprinsEngraissesAnneePassee
				End If


				' The census year is recorded only when the resulting totals are positive. A
				' census that contributes nothing leaves the contribution with no census year.
				If (.TotalReproducteurs + .TotalNesAnneePassee + .TotalEngraissement > 0) Then
					.AnneeRecensementOC = rec.AnneeBdni
				Else
					.AnneeRecensementOC = Nothing
				End If

			End With
		End If
		UserMessage.MessageInformation("Mise à jour effectuée.", "Les données du recensement ont été mises à jour avec succès.")
	End Sub
	''' <summary>
	''' The APCA follow-up count and its reload button lock once the contribution is validated. The
	''' rounding label follows the contribution type's NombreBovinsArrondi flag.
	''' </summary>
	Private Sub MajAffiche_SuiviAPCA()
		If _cotisation IsNot Nothing Then
			txtNbBovinSuiviAPCA.TextEnabled = Not _cotisation.CotisationValidee
			lblSuiviNombreArrondi.Visible = _cotisation.TypeCotisation.NombreBovinsArrondi
			btnRechargerSuiviAPCA.Enabled = Not _cotisation.CotisationValidee
		End If
	End Sub
	''' <summary>
	''' Reloads the bovine count from the APCA follow-up value "TBE003" for the contribution's
	''' follow-up period, rounding it when the contribution type asks for it.
	''' </summary>
	Private Sub btnRechargerSuiviAPCA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechargerSuiviAPCA.Click
		If _cotisation IsNot Nothing AndAlso _cotisation.TypeCotisation IsNot Nothing Then
			CursorSetHourglass()
			Dim suivi = SuiviApca.Load(New IdentifiantCheptel(_cotisation.NumeroTiers), _cotisation.PeriodeSuiviApca, "TBE003")
			Dim typeCotisation = _cotisation.TypeCotisation
			' The cursor is restored before the result is checked, so the error message below
			' appears with the normal cursor.
			CursorSetDefaut()
			If suivi IsNot Nothing Then
				' With rounding on, a value of 12.6 is stored as 13. With rounding off, it is
				' stored as 12.6.
				_cotisation.NombreBovins = If(typeCotisation.NombreBovinsArrondi, suivi.Valeur.Arrondi(0), suivi.Valeur)
				If _Article IsNot Nothing Then
					' Si cotisation part Asda en pourcent
					Select Case _Article.CodeModeDecompte
						' For these three counting modes, the ASDA parts are recomputed from the
						' herd's ASDA record at the value date.
						Case "SQAV", "SQAJ", "SQAX"
							' Il faut verifier quelles parts asda sont présente chez le cheptel
							Dim asda = CheptelAsda.Load(New IdentifiantCheptel(_cotisation.NumeroTiers), _cotisation.DateValeur)
							' The three flags follow this pattern. With no record, only green is
							' set. With green alone, only green is set. With yellow alone, only
							' yellow is set. With both colours, green and green-yellow are set and
							' yellow is not.
							_cotisation.AvecPartAsdaVerte = asda Is Nothing OrElse asda.AsdaVerte
							_cotisation.AvecPartAsdaJaune = asda IsNot Nothing AndAlso (asda.AsdaJaune And Not asda.AsdaVerte)
							_cotisation.AvecPartAsdaVerteJaune = asda IsNot Nothing AndAlso (asda.AsdaVerte And asda.AsdaJaune)
					End Select
				End If
			Else
				UserMessage.MessageCritical("SUIVI APCA NON TROUVEE", "Aucune valeur 'TBE003' n'a pû être chargée pour la periode '{0}' pour le cheptel '{1}'.", _cotisation.PeriodeSuiviApca, _cotisation.NumeroTiers.ToString())
				' The binding is not reset here, because nothing was changed.
				Exit Sub
			End If

			dBindCotisation.ResetCurrentItem()
		End If
	End Sub
    ''' <summary>
    ''' Sets the electronic notification section. The bovine and ovine checkboxes are enabled
    ''' according to the species code ("BO", "OC" or "MI") and locked once the contribution is
    ''' validated. Any other code leaves the checkboxes as they were. The section then binds the
    ''' subscription list.
    ''' </summary>
    Private Sub MajAffiche_ForfaitNotifElect()
        If (_cotisation IsNot Nothing) Then

            ' Shows the last day of the campaign before the contribution's own.
            lblDtAboInternet.Value = (_cotisation.Campagne - 1).DernierJour

            Select Case _cotisation.CodeEspece
                Case "BO"

                    ckEstElevageBovin.Enabled = Not _cotisation.CotisationValidee
                    ckEstElevageOvin.Enabled = False

                    ckSiteNeutreBovin.Enabled = Not _cotisation.CotisationValidee
                    ckSiteNeutreOvin.Enabled = False

                    ckLogicielFTP.Enabled = Not _cotisation.CotisationValidee

                Case "OC"

                    ckEstElevageBovin.Enabled = False
                    ckEstElevageOvin.Enabled = Not _cotisation.CotisationValidee

                    ckSiteNeutreBovin.Enabled = False
                    ckSiteNeutreOvin.Enabled = Not _cotisation.CotisationValidee

                    ckLogicielFTP.Enabled = Not _cotisation.CotisationValidee

                Case "MI"

                    ckEstElevageBovin.Enabled = Not _cotisation.CotisationValidee
                    ckEstElevageOvin.Enabled = Not _cotisation.CotisationValidee

                    ckSiteNeutreBovin.Enabled = Not _cotisation.CotisationValidee
                    ckSiteNeutreOvin.Enabled = Not _cotisation.CotisationValidee

                    ckLogicielFTP.Enabled = Not _cotisation.CotisationValidee

            End Select

            btnRechargerForfaitNotifElect.Enabled = Not _cotisation.CotisationValidee

            LoadServiceNotifElec()
        End If

    End Sub
	''' <summary>
	''' Loads and binds the herd's notification subscriptions only once per form. The flag is set
	''' only after a successful bind, so a missing herd means the next display tries again.
	''' </summary>
	Private Sub LoadServiceNotifElec()
		If Not _loadedAbosNotifElec Then
			If _cotisation IsNot Nothing AndAlso _cotisation.Tiers IsNot Nothing Then
				Dim cheptel = CType(_cotisation.Tiers, Cheptel)
				If cheptel IsNot Nothing Then
					_abosNotifElec = AboNotifElecCollection.Load(cheptel)
					dBindServiceNotifElec.DataSource = _abosNotifElec
					_loadedAbosNotifElec = True
				End If

			End If
		End If
	End Sub
	''' <summary>
	''' Copies the herd's current subscription flags into the contribution, then sets the overall
	''' subscription flag according to the species.
	''' </summary>
	Private Sub btnRechargerForfaitNotifElect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechargerForfaitNotifElect.Click
		If _cotisation IsNot Nothing AndAlso _cotisation.Tiers IsNot Nothing AndAlso _cotisation.TypeCotisation IsNot Nothing Then


			Dim cheptel = CType(_cotisation.Tiers, Cheptel)

			CursorSetHourglass()
			If cheptel Is Nothing Then
				UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel 'FR {0}' n'ont pas pû être chargées.", _cotisation.NumeroTiers)
			Else

				Dim notifElec = AboNotifElecCollection.Load(cheptel)
				If notifElec IsNot Nothing Then
					With _cotisation
						.EstAbonneEstElevageBovin = notifElec.EstAbonneEstElevageBovin
						.EstAbonneEstElevageOvin = notifElec.EstAbonneEstElevageOvin
						.EstAbonneSiteNeutreBovin = notifElec.EstAbonneSiteNeutreBovin
						.EstAbonneSiteNeutreOvin = notifElec.EstAbonneSiteNeutreOvin
						.EstAbonneFtp = notifElec.EstAbonneFtp

						Select Case _cotisation.CodeEspece
							Case "BO"

								' For bovines, the herd counts as subscribed when it holds a
								' bovine subscription or an FTP subscription.
								.AvecAbonnementNotifElectronique = (notifElec.EstAbonneBovins Or notifElec.EstAbonneFtp)

							Case "OC"

								.AvecAbonnementNotifElectronique = notifElec.EstAbonneOvins
								' For sheep/goats from campaign 2012 on, a bovine subscription
								' cancels the ovine one. For example, in 2013 a herd subscribed to
								' both ends up with False.
								If .TypeCotisation.Campagne >= 2012 And .AvecAbonnementNotifElectronique Then
									If notifElec.EstAbonneBovins Then
										.AvecAbonnementNotifElectronique = False
									End If
								End If

						End Select

					End With

				End If
			End If

			CursorSetDefaut()
		End If
	End Sub
	''' <summary>
	''' Locks the CPB bovine count and the APCA reload button after validation, then binds the CPB
	''' contracts through the same load-once pattern as the subscriptions.
	''' </summary>
	Private Sub MajAffiche_CotisationCPB()
		If (_cotisation IsNot Nothing) Then
			txtNbBovins.TextEnabled = Not _cotisation.CotisationValidee
			btnRechargerSuiviAPCA.Enabled = Not _cotisation.CotisationValidee

			LoadContratCpb()
		End If
	End Sub
	''' <summary>
	''' Loads and binds the herd's CPB contracts once. `_loadedContratCpb` is set only after a
	''' successful bind.
	''' </summary>
	Private Sub LoadContratCpb()
		If Not _loadedContratCpb Then
			If _cotisation IsNot Nothing AndAlso _cotisation.Tiers IsNot Nothing Then
				Dim cheptel = CType(_cotisation.Tiers, Cheptel)
				If cheptel IsNot Nothing Then
					_contratsCpb = ContratCpbCollection.Load(cheptel)
					dBindContratCpb.DataSource = _contratsCpb
					_loadedContratCpb = True
				End If

			End If
		End If
	End Sub
	''' <summary>
	''' The title gives the first and last day of the previous campaign as the period of the billed
	''' CPB calves.
	''' </summary>
	Private Sub MajAffiche_NaissancesCpb()
		If (_cotisation IsNot Nothing) Then
			txtNbFactVeauxCPB.TextEnabled = Not _cotisation.CotisationValidee
			btnReloadVeauxCPB.Enabled = Not _cotisation.CotisationValidee
			lblTitFacturationVeauxCPB.Text = "Facturation des veaux nés en CPB - {0} au {1}".ToFormatInvariant((_cotisation.Campagne - 1).PremierJour.ToShortDateString(), (_cotisation.Campagne - 1).DernierJour.ToShortDateString())
		End If
	End Sub
	''' <summary>
	''' Counts the CPB calves of the previous campaign. Billing is switched on only when at least
	''' one calf is found, and no result counts as zero.
	''' </summary>
	Private Sub btnReloadVeauxCPB_Click(sender As Object, e As EventArgs) Handles btnReloadVeauxCPB.Click
		If _cotisation  IsNot Nothing AndAlso _cotisation.NumeroTiers IsNot Nothing Then
			Dim veaux = BovinCollection.LoadVeauxCBP(New IdentifiantCheptel(_cotisation.NumeroTiers), _cotisation.Campagne - 1)
			_cotisation.NombreVeauxCPB = If(veaux IsNot Nothing, CShort(veaux.Count), 0)
			_cotisation.AvecFactVeauxCPB = _cotisation.NombreVeauxCPB > 0
			dBindCotisation.ResetCurrentItem()
		End If
	End Sub

	''' <summary>
	''' Locks the OC document count and its reload button after validation.
	''' </summary>
	Private Sub MajAffiche_DocCircOC()
		If (_cotisation IsNot Nothing) Then
			txtNbDocCircOC.TextEnabled = Not _cotisation.CotisationValidee
			btnRechargeDocCircOC.Enabled = Not _cotisation.CotisationValidee

			LoadContratCpb()
		End If
	End Sub
	''' <summary>
	''' Counts the herd's OC circulation documents between the two dates entered on the form,
	''' passing "P" as given. No list or an empty list gives a count of 0 and the flag off.
	''' </summary>
	Private Sub btnRechargeDocCircOC_Click(sender As Object, e As EventArgs) Handles btnRechargeDocCircOC.Click
		If _cotisation IsNot Nothing Then
			CursorSetHourglass()
			Dim _listeDoc = DocumentCircOCCollection.Load(New IdentifiantCheptel(_cotisation.NumeroTiers), dtxtDebDocCircOC.Value, dtxtFinDocCircOC.Value, "P")
			If _listeDoc Is Nothing Then
				_cotisation.AvecDocumentCirculationOC = False
				_cotisation.NombreDocumentCirculationOC = 0
			Else
				_cotisation.AvecDocumentCirculationOC = _listeDoc.Count > 0
				_cotisation.NombreDocumentCirculationOC = _listeDoc.Count
			End If

			dBindCotisation.ResetCurrentItem()
			CursorSetDefaut()

		End If
	End Sub

    ''' <summary>
    ''' The explanation names the day before the contribution type's campaign starts as the date on
    ''' which bovine holders must be active.
    ''' </summary>
    Private Sub MajAffiche_ForfaitELevageBovin()
        If _cotisation IsNot Nothing AndAlso _cotisation.TypeCotisation IsNot Nothing AndAlso _cotisation.TypeCotisation.HasEspeceBovins Then
            KryptonWrapLabel8.Text = "Le forfait élevage est dû pour tous les détenteurs de bovins actifs au {0} et encore actifs au moment de la génération de cette cotisation.".ToFormat(_cotisation.TypeCotisation.Campagne.PremierJour.AddDays(-1).ToShortDateString())
        End If
    End Sub
	''' <summary>
	''' Sets the poultry flat-fee explanation only when the contribution type includes poultry.
	''' </summary>
	Private Sub MajAffiche_ForfaitElevageVolaille()

		If _cotisation IsNot Nothing AndAlso _cotisation.TypeCotisation IsNot Nothing AndAlso _cotisation.TypeCotisation.HasEspeceVolailles Then
			lblExplicationForfaitElevageVolailles.Text = "Le forfait élevage est dû pour tous les producteurs de volailles qui cotisent à l'A.T.M Avicole. Elle sert à couvrir les frais de gestion."
		End If
	End Sub
	''' <summary>
	''' Cancelling the failing operation keeps an invalid value from being committed. Handling the
	''' event also stops the grid's default error dialog.
	''' </summary>
	Private Sub dGridVolailles_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles dGridVolailles.DataError
		e.Cancel = True
	End Sub

	''' <summary>
	''' Double-clicking a poultry row loads the current row of dBindDetailVolaille into the detail
	''' control for editing.
	''' </summary>
	Private Sub dGridVolailles_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dGridVolailles.DoubleClick
		If _cotisation IsNot Nothing Then
			' Charge la cotisation volaille dans le fenetre du détail
			Dim detail = CType(dBindDetailVolaille.Current, DetailCotisationVolaille)
			If detail IsNot Nothing Then
				ctlDetailVolaille.LoadDetailCotisationVolaille(detail)
			End If
		End If
	End Sub
	''' <summary>
	''' Applies an edit made in the detail control to the contribution's poultry details. The
	''' emergency-fund count and the articles are recomputed only when some action was taken.
	''' </summary>
	Private Sub ctlDetailVolaille_DetailCotisationVolailleUpdated(ByVal sender As Object, ByVal e As DetailCotisationVolailleUpdatedEventArgs) Handles ctlDetailVolaille.DetailCotisationVolailleUpdated
		Try
			' Mise à jour des volailles
			e.CurrentDetailCotisationVolaille.CodeCotisation = _cotisation.IdComplementCotisation
			If e.Action <> ActionRealiseSurObjet.Aucune Then
				Dim detailsVolailles = _cotisation.DetailVolailles
				' Forcage delete pour les elements manquant
				Dim oldDeleteOnListRemove = detailsVolailles.DeleteOnListRemove
				' The flag is forced on so that elements removed from the list are deleted. The
				' Finally block restores the previous value even if UpdateElement throws.
				detailsVolailles.DeleteOnListRemove = True
				Try
					detailsVolailles.UpdateElement(e.CurrentDetailCotisationVolaille, e.Action)
				Finally
					detailsVolailles.DeleteOnListRemove = oldDeleteOnListRemove
				End Try

				' Mise à jour du nombre de casse coup dur sur la cotisation
				RecalculCaisseCoupDurVolaille()
				' Rafraichissement des articles
				_cotisation.RegenererArticles()
			End If
			dBindDetailVolaille.ResetCurrentItem()
		Catch ex As ArgumentNullException
			UserMessage.MessageException(ex)
		Catch ex As UpdateEntityCollectionException(Of DetailCotisationVolaille)

			UserMessage.MessageException(ex)
		End Try
	End Sub
	''' <summary>
	''' Replaces all poultry details with lines rebuilt from the herd's poultry list over the
	''' campaign dates, then recomputes the emergency-fund quantity and regenerates the articles.
	''' </summary>
	Private Sub btnRechargerDetailVolailles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRechargerDetailVolailles.Click
		If _cotisation IsNot Nothing Then
			' Recupère les données
			CursorSetHourglass()

			Dim campagne = _cotisation.TypeCotisation.Campagne
			Dim listeVolaillesT9 = CvoListeVolailleCollection.LoadCheptel(campagne.PremierJour, campagne.DernierJour, _cotisation.NumeroTiers)

			' Supprime tous les détails
			Dim details = _cotisation.DetailVolailles
			' The existing details must be deleted and saved before the new lines are added. If
			' either step fails, nothing is added.
			If details.DeleteAll() AndAlso details.SaveToDatabase() Then
				' Génération des détails volailles
				Dim detailsT9 = listeVolaillesT9.ToDetailCotisationVolailleCollection(_cotisation.TypeCotisation)

				' Ajout des lignes dans la cotisation
				For Each d In detailsT9
					d.CodeCotisation = _cotisation.IdComplementCotisation
					details.Add(d)
				Next

				' Recalcul du nombre de casse coup dur
				If detailsT9.QuantiteCaisseCoupDur = 0 Then
					_cotisation.NombreCaisseCoupDurVolaille = 0
					_cotisation.AvecCaisseCoupDurVolaille = False
				Else
					' The quantity is stored in thousands: 3000 gives 3.
					_cotisation.NombreCaisseCoupDurVolaille = (detailsT9.QuantiteCaisseCoupDur/1000)
					_cotisation.AvecCaisseCoupDurVolaille = True
				End If
			

				' La sauvegarde va entrainer la regeneration des articles.
				If details.SaveToDatabase() Then
					_cotisation.RegenererArticles()
					

				End If
			End If
			CursorSetDefaut()
		End If
	End Sub
	''' <summary>
	''' Points the detail control at this contribution and its campaign, and locks it and the reload
	''' button after validation. Reset is called after the properties are set, so the control starts
	''' from the new values.
	''' </summary>
	Private Sub MajAffiche_CvoVolailles()
		If _cotisation IsNot Nothing Then
			ctlDetailVolaille.Disabled = _cotisation.CotisationValidee
			ctlDetailVolaille.CodeCotisation = _cotisation.IdComplementCotisation
			ctlDetailVolaille.CampagneCotisation = _cotisation.TypeCotisation.Campagne
			ctlDetailVolaille.Reset()

			btnRechargerDetailVolailles.Enabled = Not _cotisation.CotisationValidee
		End If
	End Sub


End Class
End Namespace
