' Drives the editions tab and the data tabs of the cotisation update form. Each MajAffiche_
' routine sets which controls are enabled or visible, and their captions, from the state of the
' current cotisation. Most of these routines lock input once CotisationValidee is true. Each
' reload button reads figures for the previous campaign, writes them into the cotisation, then
' calls dBindCotisation.ResetCurrentItem so the bound controls show the new values. The editions
' region prints a title detail through the cotisation's mailing model, then regenerates the
' invoice and refreshes both bindings and the edition buttons. All routines share the form fields
' _Cotisation and _Article, and each one exits early when a field it needs is Nothing.
Imports GallaTor
Imports GallaTor.Extensions
Imports GallaTor.Krypton.Curseurs
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Belterex.Statistiques
Imports Lordaren.Elevage.Objets.GestionCheptel
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCotisation
Imports Lordaren.InterServices.Objets

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
    Partial Public NotInheritable Class MajCotisation
        Inherits BaseForm

#Region "Onglet Edition Titre - Editions"

        ''' <summary>
        ''' Prints the title detail at most once per invoice. Unsaved edits are handled first, so
        ''' the guard on EditionCopieTitre reads the invoice as saved or as reloaded. After the
        ''' print, the refreshes below make HasEditionCopieTitre disable this button through
        ''' MajBoutons_Editions.
        ''' </summary>
        Private Sub btnImprDetailTitre_Click(sender As System.Object, e As System.EventArgs) Handles btnImprDetailTitre.Click

            ' Without a cotisation or an invoice there is nothing to print, and the handler exits
            ' without a message.
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Facture Is Nothing Then Exit Sub
            ' Cancel abandons the print. Yes saves first. Any other answer reloads the invoice, so
            ' the print is built from the invoice as stored and not from unsaved edits.
            Dim Resultat As UserMessageResponse = Me.CheckSaveState()
            If Resultat = UserMessageResponse.Cancel Then Exit Sub
            If Resultat = UserMessageResponse.Yes Then
                Me.Save()
            Else
                Me._Cotisation.Facture.Reload()
            End If

            Dim MyFact As Facture = Me._Cotisation.Facture
            ' An existing copy-of-title edition stops a second print. This check runs after Save
            ' or Reload, so it sees the stored state.
            If MyFact.EditionCopieTitre IsNot Nothing Then Exit Sub

            ' CType yields Nothing when the model is Nothing. It throws InvalidCastException when
            ' the model is of another type.
            Dim MyModele As PublipostageBonCotisation = CType(Me._Cotisation.ModeleBonCotisation, PublipostageBonCotisation)
            If MyModele Is Nothing Then Exit Sub

            ' The print is abandoned silently when loading leaves Publipostage as Nothing, and the
            ' form events are then never connected.
            MyModele.LoadPublipostageDetailTitre(MyFact)
            If MyModele.Publipostage Is Nothing Then Exit Sub

            ' The form's events are connected only around AjouterElement and Print. If Print
            ' throws, the disconnect and ResetPublipostage below still run.
            MyBase.ConnectBaseFormEvents(MyModele.Publipostage)
            Try
                MyModele.AjouterElement(MyFact)
                MyModele.Print()
            Finally
                MyBase.DisconnectBaseFormEvents(MyModele.Publipostage)
                MyModele.ResetPublipostage()
            End Try

            ' This runs after the print whether or not AjouterElement added anything. The
            ' invoice's related editions are invalidated before the cotisation regenerates its
            ' invoice.
            MyFact.InvalidateRelatedEditions()
            Me._Cotisation.RegenererFacture()
            ' ResetBindings(False) makes bound controls re-read their values without reporting a
            ' change of property schema.
            Me.dBindCotisation.ResetBindings(False)

            Me.dBindEditions.ResetBindings(False)
            ' Button states are recomputed last, after both bindings are reset, so they reflect
            ' the regenerated invoice.
            Me.MajBoutons_Editions()

        End Sub

        ''' <summary>
        ''' ListChanged fires on adds, removes and resets, including the ResetBindings call in the
        ''' print handler, so the count in the caption stays current. For example, three editions
        ''' give "(Nb: 3)".
        ''' </summary>
        Private Sub dBindEditions_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles dBindEditions.ListChanged
            Me.lblTitGridEditions.Text = "Liste des éditions rattachées à cette cotisation (Nb: {0})".ToFormatInvariant(Me.dBindEditions.Count)
        End Sub

        ''' <summary>
        ''' When the selected edition changes, the edition buttons are recomputed, because delete,
        ''' reprint and reminder depend on the current row.
        ''' </summary>
        Private Sub dBindEditions_CurrentChanged(sender As Object, e As System.EventArgs) Handles dBindEditions.CurrentChanged
            Me.MajBoutons_Editions()
        End Sub

        ''' <summary>
        ''' Uses the same guard as MajBoutons_Editions, so a cotisation without an invoice leaves
        ''' the buttons untouched.
        ''' </summary>
        Private Sub MajAffiche_Editions()
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Facture Is Nothing Then Exit Sub
            Me.MajBoutons_Editions()
        End Sub

        ''' <summary>
        ''' Invoice-level buttons are set first, so they are updated even when no edition row is
        ''' usable. The edition-level buttons are then set from the grid's current row.
        ''' </summary>
        Private Sub MajBoutons_Editions()
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Facture Is Nothing Then Exit Sub

            Dim MyFacture As Facture
            MyFacture = Me._Cotisation.Facture

            ' The cheque anomaly letter is offered for every organisme code except "GDS67".
            Me.btnPrintLettreAnomalieCheque.Enabled = (MyFacture.CodeOrganisme <> "GDS67")

            ' Uses the same condition as the guard in the print handler: the invoice has a title
            ' and no copy-of-title edition yet. And evaluates both operands.
            Me.btnImprDetailTitre.Enabled = (MyFacture.HasTitre And Not MyFacture.HasEditionCopieTitre)

            ' Current is Nothing when the edition list is empty, which disables all three edition
            ' buttons below.
            Dim MyEdition As EditHistoViewFact = CType(Me.dBindEditions.Current, EditHistoViewFact)
            ' A row without a defined follow-up (IsDefinedSuivi false) gets no delete, reprint or
            ' reminder action.
            If MyEdition Is Nothing OrElse Not MyEdition.IsDefinedSuivi Then
                Me.btnSupprimerEdition.Enabled = False
                Me.btnReeditionEdition.Enabled = False
                Me.btnEditionRelance.Enabled = False
                Exit Sub
            End If

            ' A reminder needs at least one edition, adding allowed on the selected edition, and
            ' an amount left to pay above zero. For example, RestePayer = 0 disables it even when
            ' adding is allowed.
            Me.btnEditionRelance.Enabled = (Me.dBindEditions.Count > 0 And MyEdition.IsAllowedAjout And MyFacture.RestePayer > 0)
            ' Only the edition of the last rank can be deleted, and only when it allows deletion.
            Me.btnSupprimerEdition.Enabled = (MyEdition.EstDernierRang And MyEdition.IsAllowedSuppression)
            Me.btnReeditionEdition.Enabled = MyEdition.Modele.HasReedition

        End Sub

#End Region

#Region "Onglet Données (Livre des bovins)"

        ''' <summary>
        ''' Sets the state of the livre des bovins tab. The veal checkbox is assigned directly here
        ''' rather than through a binding.
        ''' </summary>
        Private Sub MajAffiche_LivreBovins()
            If Me._Cotisation Is Nothing Then Exit Sub

            Dim IsElevageVeauxBoucherie As Boolean
            ' Only Cheptel tiers are tested for the complement "FAIP_VXBOU"/"CRAEL", evaluated at
            ' the cotisation's DateValeur. A missing NumeroTiers or any other tiers type gives
            ' False.
            If Me._Cotisation.NumeroTiers IsNot Nothing AndAlso Me._Cotisation.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel Then
                Dim MyTypeComplement As TypeComplementCheptel = TypeComplementCheptel.Load("FAIP_VXBOU", "CRAEL")
                IsElevageVeauxBoucherie = MyTypeComplement.IsComplementActif(CType(Me._Cotisation.Tiers, Cheptel), Me._Cotisation.DateValeur)
            Else
                IsElevageVeauxBoucherie = False
            End If

            ' Once the cotisation is validated, the date, count and page fields and the refresh
            ' button are all locked together.
            Me.txtDtEditLivreBovin.DateEnabled = Not Me._Cotisation.CotisationValidee
            Me.txtNbBovins.TextEnabled = Not Me._Cotisation.CotisationValidee
            ' The label marking the count as rounded follows the same NombreBovinsArrondi flag
            ' that decides rounding in the refresh handler.
            Me.lblLivreBovinsNombreArrondi.Visible = Me._Cotisation.TypeCotisation.NombreBovinsArrondi
            Me.txtNbPages.TextEnabled = Not Me._Cotisation.CotisationValidee
            Me.Btn_Actualiser_LivreBovin.Enabled = Not Me._Cotisation.CotisationValidee

            Me.chkElevageVeauxBoucherie.Checked = IsElevageVeauxBoucherie
            ' For organisme GDS67 the panel is hidden, but the checkbox value above is still
            ' computed.
            Me.panElevageVeauxBoucherie.Visible = Me._Cotisation.CodeOrganisme <> "GDS67"
        End Sub

        ''' <summary>
        ''' Fills the edition date, bovine count and page count from the last livre des bovins
        ''' edition of the previous campaign. For example, a cotisation for Annee 2024 reads
        ''' campaign 2023.
        ''' </summary>
        Private Sub Btn_Actualiser_LivreBovin_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Actualiser_LivreBovin.Click
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Tiers Is Nothing OrElse Me._Cotisation.TypeCotisation Is Nothing Then Exit Sub

            Dim MyCheptel As Cheptel = CType(Me._Cotisation.Tiers, Cheptel)
            Dim MyTypeCotisation As TypeCotisation = Me._Cotisation.TypeCotisation

            If MyCheptel Is Nothing Then
                UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel '{0}' n'ont pas pû être chargées.", Me._Cotisation.NumeroTiers)
                Exit Sub
            End If

            Dim MyEditionBelterex As HistoBelterexEdit = MyCheptel.EditionsBelterex.GetLastEditionLivreBovin(Me._Cotisation.Annee - 1, False)
            ' When no edition is found, the user is told and the cotisation fields keep their
            ' current values.
            If MyEditionBelterex Is Nothing Then
                UserMessage.MessageCritical("EDITION NON TROUVEE", "Aucune édition de livre des bovins n'a pû être chargée pour la campagne '{0}'.", (Me._Cotisation.Annee - 1).Notation4Chiffres)
                Exit Sub
            End If

            Me._Cotisation.DateEditionLivreBovin = MyEditionBelterex.DateHeureEdition
            ' When the type sets NombreBovinsArrondi, the valid count is rounded to 0 decimals by
            ' Arrondi. Otherwise it is stored as the decimal conversion of the value as is.
            Me._Cotisation.NombreBovins = If(MyTypeCotisation.NombreBovinsArrondi, CDec(MyEditionBelterex.NombreBovinsValide).Arrondi(0), CDec(MyEditionBelterex.NombreBovinsValide))
            ' CByte accepts only 0 to 255, so a page count above 255 raises OverflowException
            ' before the binding reset.
            Me._Cotisation.NombrePagesLivreBovins = CByte(MyEditionBelterex.NombrePages)

            ' ResetCurrentItem makes the bound controls re-read the current cotisation after its
            ' properties were written directly.
            Me.dBindCotisation.ResetCurrentItem()
        End Sub

#End Region

#Region "Onglet Données (Notifications)"

        ''' <summary>
        ''' The three movement counts and their refresh button lock together once the cotisation is
        ''' validated.
        ''' </summary>
        Private Sub MajAffiche_StatNotifs()
            If Me._Cotisation Is Nothing Then Exit Sub

            Me.Txt_NbMvtPapier.Enabled = Not Me._Cotisation.CotisationValidee
            Me.txt_NbMvtElectronique.Enabled = Not Me._Cotisation.CotisationValidee
            Me.Txt_NbMvtIgnore.Enabled = Not Me._Cotisation.CotisationValidee
            Me.Btn_Actualiser_NotifMvt.Enabled = Not Me._Cotisation.CotisationValidee


            ' The caption names the previous campaign. For example, Annee 2024 shows campagne 2023
            ' in four-digit form.
            Me.lblTitreStatNotifs.Text = "Etat des notifications pour la campagne {0}".ToFormatInvariant((Me._Cotisation.Annee - 1).Notation4Chiffres)
        End Sub

        Private Sub Btn_Actualiser_NotifMvt_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Actualiser_NotifMvt.Click
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Tiers Is Nothing Then Exit Sub

            Dim MyCheptel As Cheptel = CType(Me._Cotisation.Tiers, Cheptel)
            If MyCheptel Is Nothing Then
                UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel '{0}' n'ont pas pû être chargées.", Me._Cotisation.NumeroTiers)
                Exit Sub
            End If

            ' Statistics are read for Annee - 1. When none exist, the message is shown and the
            ' counts stay unchanged.
            Dim MyStatNotif As StatTypeNotif = MyCheptel.StatsTypeNotification.GetStatistiqueAnnee(Me._Cotisation.Annee - 1)
            If MyStatNotif Is Nothing Then
                UserMessage.MessageCritical("STATISTIQUE NON TROUVEE", "Aucune statistique de notification n'a pû être chargée pour la campagne '{0}'.", (Me._Cotisation.Annee - 1).Notation4Chiffres)
                Exit Sub
            End If

            ' The paper, electronic and ignored counts are copied together, and only after a
            ' statistic was found.
            Me._Cotisation.NombreMouvementPapier = MyStatNotif.NombrePapier
            Me._Cotisation.NombreMouvementElectronique = MyStatNotif.NombreElectronique
            Me._Cotisation.NombreMouvementIgnore = MyStatNotif.NombreIgnore

            Me.dBindCotisation.ResetCurrentItem()
        End Sub

#End Region

#Region "Onglet Données (Remise)"

        Private Sub MajAffiche_Remise()
            If Me._Cotisation Is Nothing Then Exit Sub
            ' This is the only control of the discount tab that depends on the cotisation's state.
            Me.txtQuantiteRemise.TextEnabled = Not Me._Cotisation.CotisationValidee
        End Sub

#End Region

#Region "Onglet Données (Remise/Franchise Stock N98 2009)"

        ''' <summary>
        ''' Only the stock field and its reload button are editable, and only before validation. The
        ''' franchise and reimbursed fields are always read-only here.
        ''' </summary>
        Private Sub MajAffiche_RemiseStockN98()
            If Me._Cotisation Is Nothing Then Exit Sub

            Me.dtxtStockN98.TextEnabled = Not Me._Cotisation.CotisationValidee
            Me.dtxtFranchise.TextEnabled = False
            Me.dtxtStockN98Rembourse.TextEnabled = False
            Me.btnRechargerStockN98.Enabled = Not Me._Cotisation.CotisationValidee

            ' Both parts of the caption use the previous year. The second part is the date
            ' DernierJour gives for that year, shown with ToShortDateString in the current
            ' culture.
            Me.lblStockN98.Text = "Stock N98 livré en {0} et non utilisé au {1}".ToFormatInvariant((Me._Cotisation.Annee - 1).Notation4Chiffres, (Me._Cotisation.Annee - 1).DernierJour.ToShortDateString)
        End Sub

        Private Sub btnRechargerStockN98_Click(sender As System.Object, e As System.EventArgs) Handles btnRechargerStockN98.Click
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Tiers Is Nothing Then Exit Sub
            Dim MyCheptel As Cheptel
            MyCheptel = CType(Me._Cotisation.Tiers, Cheptel)
            If MyCheptel Is Nothing Then
                UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel '{0}' n'ont pas pû être chargées.", Me._Cotisation.NumeroTiers)
            Else
                Dim MyStockN98 As BoucleNaissBovinCollection
                ' Loads the N98 tags of the cheptel between PremierJour and DernierJour of year
                ' Annee - 1.
                MyStockN98 = BoucleNaissBovinCollection.Load(MyCheptel, (Me._Cotisation.Annee - 1).PremierJour, (Me._Cotisation.Annee - 1).DernierJour)

                If MyStockN98 Is Nothing Then
                    UserMessage.MessageCritical("STOCK N98 NON CHARGE", "Aucun stock de boucles N98 n'a pû être chargé pour la campagne '{0}'.", (Me._Cotisation.Annee - 1).Notation4Chiffres)
                    Exit Sub
                End If

                ' Only the number of loaded items is kept, as a Decimal. An empty collection
                ' stores 0.
                Me._Cotisation.NombreTotalN98 = CDec(MyStockN98.Count)

                Me.dBindCotisation.ResetCurrentItem()
            End If
        End Sub

#End Region

#Region "Onglet Données CVO Bovins"

        ''' <summary>
        ''' Three controls share one lock condition: the cotisation is validated, its CVO debt was
        ''' transferred, its CVO was withdrawn, or its invoice was cancelled. The total UBE field is
        ''' always read-only. This routine also runs from the ValueChanged handlers of both UBE
        ''' fields.
        ''' </summary>
        Private Sub MajAffiche_CvoBovins()
            If Me._Cotisation Is Nothing Then Exit Sub

            Me.dtxtUbeVache.TextEnabled = Not Me._Cotisation.CotisationValidee And Not Me._Cotisation.HasDetteCvoTransfereAtm And Not Me._Cotisation.HasCvoRetiree And Not Me._Cotisation.FactureAnnule
            Me.dtxtUbeAutresBovins.TextEnabled = Not Me._Cotisation.CotisationValidee And Not Me._Cotisation.HasDetteCvoTransfereAtm And Not Me._Cotisation.HasCvoRetiree And Not Me._Cotisation.FactureAnnule
            Me.dtxtUbeBovins.TextEnabled = False
            Me.btnRechargerCvoBovins.Enabled = Not Me._Cotisation.CotisationValidee And Not Me._Cotisation.HasDetteCvoTransfereAtm And Not Me._Cotisation.HasCvoRetiree And Not Me._Cotisation.FactureAnnule

            Me.lblTitreCvoBovins.Text = "C.I.E Bovins - Calcul des UBE pour la campagne {0}".ToFormatInvariant((Me._Cotisation.Annee - 1).Notation4Chiffres)


            Dim MyArticleCvo As CotisationArticle = Nothing

            If Me._Cotisation.ArticlesTous.ContainsKey("CVOB") Then
                MyArticleCvo = Me._Cotisation.ArticlesTous("CVOB")
            End If

            If MyArticleCvo IsNot Nothing Then
                Dim MyMontantCvo = MyArticleCvo.Net.HT
            End If


        End Sub

        ''' <summary>
        ''' Writes the cow UBE and the other-bovine UBE computed by CalculUbe for Annee - 1. The
        ''' total field is not written here.
        ''' </summary>
        Private Sub btnRechargerCvoBovins_Click(sender As System.Object, e As System.EventArgs) Handles btnRechargerCvoBovins.Click
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Tiers Is Nothing Then Exit Sub

            Dim MyCheptel As Cheptel = CType(Me._Cotisation.Tiers, Cheptel)
            If MyCheptel Is Nothing Then
                UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel '{0}' n'ont pas pû être chargées.", Me._Cotisation.NumeroTiers)
                Exit Sub
            End If

            ' When no calculation is found for the previous campaign, the message is shown and
            ' both UBE values stay as they were.
            Dim MyCalculUbeCvo As CalculUbe = CalculUbe.Load(MyCheptel, Me._Cotisation.Annee - 1)
            If MyCalculUbeCvo Is Nothing Then
                UserMessage.MessageCritical("DONNEES C.V.O NON TROUVEE", "Aucune donnée de calcul C.V.O Bovins n'a pû être chargée pour la campagne '{0}'.", (Me._Cotisation.Annee - 1).Notation4Chiffres)
                Exit Sub
            End If

            Me._Cotisation.UbeVache = MyCalculUbeCvo.UbeVache
            Me._Cotisation.UbeAutreBovins = MyCalculUbeCvo.UbeAutresBovins

            Me.dBindCotisation.ResetCurrentItem()
        End Sub

        ''' <summary>
        ''' MajAffiche_CvoBovins only sets enabled states and a caption and writes no values back,
        ''' so this handler cannot retrigger itself.
        ''' </summary>
        Private Sub dtxtUbeVache_TextValueChanged(sender As System.Object, e As System.EventArgs) Handles dtxtUbeVache.ValueChanged
            Me.MajAffiche_CvoBovins()
        End Sub

        Private Sub dtxtUbeAutresBovins_TextValueChanged(sender As System.Object, e As System.EventArgs) Handles dtxtUbeAutresBovins.ValueChanged
            Me.MajAffiche_CvoBovins()
        End Sub

#End Region

#Region "Onglet Données Forfait Bovin"

        Private Shared Sub MajAffiche_CvoForfaitBovin()
        End Sub


#End Region

#Region "Onglet Données ELevage Ovin Caprin"

        ''' <summary>
        ''' Applies only to cotisation types with ovine or caprine species. Otherwise the
        ''' explanation label keeps its previous text.
        ''' </summary>
        Private Sub MajAffiche_ForfaitELevageOC()
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.TypeCotisation Is Nothing Then Exit Sub
            If Not Me._Cotisation.TypeCotisation.HasEspeceOvinsCaprins Then Exit Sub

            Dim MyText As String = "Le forfait élevage est dû pour tous les détenteurs d'ovins et/ou caprins actifs au {0}"

            ' With OnlyActifsDateJourTraitement, the sentence adds the requirement that the holder
            ' is still active at generation time. Otherwise it ends after the date.
            If Me._Cotisation.TypeCotisation.OnlyActifsDateJourTraitement Then
                MyText &= " et encore actifs au moment de la génération de cette cotisation."
            Else
                MyText &= "."
            End If

            ' {0} receives DateRechercheActifOC as a short date.
            Me.lblExplicationForfaitOC.Text = MyText.ToFormat(Me._Cotisation.TypeCotisation.DateRechercheActifOC.ToShortDateString)
        End Sub

#End Region

#Region "Onglet Données C.V.O Ovins"

        ''' <summary>
        ''' Both buttons lock when the cotisation is validated, its CVO debt was transferred, or its
        ''' CVO was withdrawn. The rows shown then depend on the article's counting mode.
        ''' </summary>
        Private Sub MajAffiche_CvoOvins()
            If Me._Cotisation Is Nothing OrElse Me._Article Is Nothing Then Exit Sub

            Dim ControlesModifiables As Boolean
            ControlesModifiables = Not Me._Cotisation.CotisationValidee And Not Me._Cotisation.HasDetteCvoTransfereAtm And Not Me._Cotisation.HasCvoRetiree
            Me.btnCvoOvinsReloadRecensement.Enabled = ControlesModifiables
            Me.btnRazCieOvins.Enabled = ControlesModifiables

            ' N2 shows two decimals, so a value of 0.1 appears as "x 0.10".
            Me.lblValeurUBEOvinRepro.Text = "x {0:N2}".ToFormat(Me._Cotisation.ValeurUbeOvinRepro)
            Me.lblValeurUBEOvinEngr.Text = "x {0:N2}".ToFormat(Me._Cotisation.ValeurUbeOvinEngrais)

            ' CVOO shows both the reproducer and fattened groups, CIOR only reproducers, and CIOE
            ' only fattened animals. Any other code leaves the caption and visibility from the
            ' previous call unchanged.
            Select Case Me._Article.CodeModeDecompte
                Case "CVOO" 'C.V.O Ovins Classique
                    Me.lblCvoOvins.Text = "C.V.O Ovins"

                    Me.lblTitreOvinsRepro.Visible = True
                    Me.txtOvinReproLait.Visible = True
                    Me.txtOvinReproViande.Visible = True
                    Me.txtTotalOvinRepro.Visible = True
                    Me.lblValeurUBEOvinRepro.Visible = True
                    Me.txtUbeOvinRepro.Visible = True


                    Me.lblTitreOvinsEngr.Visible = True
                    Me.txtOvinsEngr.Visible = True
                    Me.txtTotalOvinsEngr.Visible = True
                    Me.lblValeurUBEOvinEngr.Visible = True
                    Me.txtUbeOvinsEngr.Visible = True
                Case "CIOR"
                    Me.lblCvoOvins.Text = "C.V.O Ovins Reproducteurs"

                    Me.lblTitreOvinsRepro.Visible = True
                    Me.txtOvinReproLait.Visible = True
                    Me.txtOvinReproViande.Visible = True
                    Me.txtTotalOvinRepro.Visible = True
                    Me.lblValeurUBEOvinRepro.Visible = True
                    Me.txtUbeOvinRepro.Visible = True

                    Me.lblTitreOvinsEngr.Visible = False
                    Me.txtOvinsEngr.Visible = False
                    Me.txtTotalOvinsEngr.Visible = False
                    Me.lblValeurUBEOvinEngr.Visible = False
                    Me.txtUbeOvinsEngr.Visible = False
                Case "CIOE"
                    Me.lblCvoOvins.Text = "C.V.O Ovins Engraissés"

                    Me.lblTitreOvinsRepro.Visible = False
                    Me.txtOvinReproLait.Visible = False
                    Me.txtOvinReproViande.Visible = False
                    Me.txtTotalOvinRepro.Visible = False
                    Me.lblValeurUBEOvinRepro.Visible = False
                    Me.txtUbeOvinRepro.Visible = False

                    Me.lblTitreOvinsEngr.Visible = True
                    Me.txtOvinsEngr.Visible = True
                    Me.txtTotalOvinsEngr.Visible = True
                    Me.lblValeurUBEOvinEngr.Visible = True
                    Me.txtUbeOvinsEngr.Visible = True
            End Select

        End Sub
        ''' <summary>
        ''' The census is passed to MajCvoOvinsCaprins_2015 even when LoadMaxAnnee returns Nothing,
        ''' and no message is shown in that case.
        ''' </summary>
        Private Sub btnCvoOvinsReloadRecensement_Click(sender As System.Object, e As System.EventArgs) Handles btnCvoOvinsReloadRecensement.Click
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Tiers Is Nothing OrElse Me._Cotisation.TypeCotisation Is Nothing Then Exit Sub

            Dim MyCheptel As Cheptel = CType(Me._Cotisation.Tiers, Cheptel)
            If MyCheptel Is Nothing Then
                UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel 'FR {0}' n'ont pas pû être chargées.", Me._Cotisation.NumeroTiers)
                Exit Sub
            End If

            ' The year comes from TypeCotisation.Campagne - 1, not from the cotisation's Annee - 1
            ' used by the other tabs.
            Dim MyRecensement As RecensementOC = RecensementOC.LoadMaxAnnee(MyCheptel, Me._Cotisation.TypeCotisation.Campagne - 1)

            Me.MajCvoOvinsCaprins_2015(MyRecensement)

            Me.dBindCotisation.ResetCurrentItem()
        End Sub

        ''' <summary>
        ''' The reset passes no census, together with the current article's CodeModeDecompte, unlike
        ''' the reload handler, which passes only a census.
        ''' </summary>
        Private Sub btnRazCieOvins_Click(sender As System.Object, e As System.EventArgs) Handles btnRazCieOvins.Click
            If Me._Cotisation Is Nothing OrElse Me._Article Is Nothing Then Exit Sub

            Me.MajCvoOvinsCaprins_2015(Nothing, Me._Article.CodeModeDecompte)

            Me.dBindCotisation.ResetCurrentItem()
        End Sub
#End Region

#Region "Onglet Données C.V.O Caprins"

        ''' <summary>
        ''' Mirrors the ovine tab with the caprine codes CVOC, CICR and CICE, and uses the same
        ''' three-part lock on both buttons.
        ''' </summary>
        Private Sub MajAffiche_CvoCaprins()
            If Me._Cotisation Is Nothing OrElse Me._Article Is Nothing Then Exit Sub

            Dim ControlesModifiables As Boolean
            ControlesModifiables = Not Me._Cotisation.CotisationValidee And Not Me._Cotisation.HasDetteCvoTransfereAtm And Not Me._Cotisation.HasCvoRetiree
            Me.btnCvoCaprinsReloadRecensement.Enabled = ControlesModifiables
            Me.btnRazCieCaprins.Enabled = ControlesModifiables

            Me.lblValeurUBECaprinRepro.Text = "x {0:N2}".ToFormat(Me._Cotisation.ValeurUbeCaprinRepro)
            Me.lblValeurUBECaprinEngr.Text = "x {0:N2}".ToFormat(Me._Cotisation.ValeurUbeCaprinEngrais)

            ' Codes other than the three listed leave the caprine caption and visibility from the
            ' previous call unchanged.
            Select Case Me._Article.CodeModeDecompte
                Case "CVOC" 'C.V.O Caprins Classique
                    Me.lblCvoCaprins.Text = "C.V.O Caprins"

                    Me.lblTitreCaprinsRepro.Visible = True
                    Me.txtCaprinReproLait.Visible = True
                    Me.txtCaprinReproViande.Visible = True
                    Me.txtTotalCaprinRepro.Visible = True
                    Me.lblValeurUBECaprinRepro.Visible = True
                    Me.txtUbeCaprinRepro.Visible = True

                    Me.lblTitreCaprinsEngr.Visible = True
                    Me.txtCaprinsEngr.Visible = True
                    Me.txtTotalCaprinsEngr.Visible = True
                    Me.lblValeurUBECaprinEngr.Visible = True
                    Me.txtUbeCaprinsEngr.Visible = True
                Case "CICR"
                    Me.lblCvoCaprins.Text = "C.V.O Caprins Reproducteurs"

                    Me.lblTitreCaprinsRepro.Visible = True
                    Me.txtCaprinReproLait.Visible = True
                    Me.txtCaprinReproViande.Visible = True
                    Me.txtTotalCaprinRepro.Visible = True
                    Me.lblValeurUBECaprinRepro.Visible = True
                    Me.txtUbeCaprinRepro.Visible = True

                    Me.lblTitreCaprinsEngr.Visible = False
                    Me.txtCaprinsEngr.Visible = False
                    Me.txtTotalCaprinsEngr.Visible = False
                    Me.lblValeurUBECaprinEngr.Visible = False
                    Me.txtUbeCaprinsEngr.Visible = False
                Case "CICE"
                    Me.lblCvoCaprins.Text = "C.V.O Caprins Engraissés"

                    Me.lblTitreCaprinsRepro.Visible = False
                    Me.txtCaprinReproLait.Visible = False
                    Me.txtCaprinReproViande.Visible = False
                    Me.txtTotalCaprinRepro.Visible = False
                    Me.lblValeurUBECaprinRepro.Visible = False
                    Me.txtUbeCaprinRepro.Visible = False

                    Me.lblTitreCaprinsEngr.Visible = True
                    Me.txtCaprinsEngr.Visible = True
                    Me.txtTotalCaprinsEngr.Visible = True
                    Me.lblValeurUBECaprinEngr.Visible = True
                    Me.txtUbeCaprinsEngr.Visible = True
            End Select

        End Sub

        ''' <summary>
        ''' Loads the same ovine/caprine census as the ovine reload button, and both species go
        ''' through the same MajCvoOvinsCaprins_2015 call.
        ''' </summary>
        Private Sub btnCvoCaprinsReloadRecensement_Click(sender As System.Object, e As System.EventArgs) Handles btnCvoCaprinsReloadRecensement.Click
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Tiers Is Nothing OrElse Me._Cotisation.TypeCotisation Is Nothing Then Exit Sub

            Dim MyCheptel As Cheptel = CType(Me._Cotisation.Tiers, Cheptel)
            If MyCheptel Is Nothing Then
                UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel 'FR {0}' n'ont pas pû être chargées.", Me._Cotisation.NumeroTiers)
                Exit Sub
            End If

            Dim MyRecensement As RecensementOC = RecensementOC.LoadMaxAnnee(MyCheptel, Me._Cotisation.TypeCotisation.Campagne - 1)

            Me.MajCvoOvinsCaprins_2015(MyRecensement)

            Me.dBindCotisation.ResetCurrentItem()
        End Sub

        ''' <summary>
        ''' The caprine reset differs from the ovine one only in the button that triggers it. The
        ''' mode code of the current article decides what is reset.
        ''' </summary>
        Private Sub btnRazCieCaprins_Click(sender As System.Object, e As System.EventArgs) Handles btnRazCieCaprins.Click
            If Me._Cotisation Is Nothing OrElse Me._Article Is Nothing Then Exit Sub

            Me.MajCvoOvinsCaprins_2015(Nothing, Me._Article.CodeModeDecompte)

            Me.dBindCotisation.ResetCurrentItem()
        End Sub
#End Region

#Region "Onglet Données C.V.O Forfait Ovins/Caprins"

        ''' <summary>
        ''' The reload button, the apply button and the checkbox all share the same lock condition.
        ''' </summary>
        Private Sub MajAffiche_CvoForfaitOC()
            If Me._Cotisation Is Nothing Then Exit Sub

            Me.btnRechargerCvoOC.Enabled = Not Me._Cotisation.CotisationValidee And Not Me._Cotisation.HasDetteCvoTransfereAtm And Not Me._Cotisation.HasCvoRetiree
            Me.btnAppliquerCvoForfaitOC.Enabled = Not Me._Cotisation.CotisationValidee And Not Me._Cotisation.HasDetteCvoTransfereAtm And Not Me._Cotisation.HasCvoRetiree

            Me.ckAvecCvoOvinsCaprins.Enabled = Not Me._Cotisation.CotisationValidee And Not Me._Cotisation.HasDetteCvoTransfereAtm And Not Me._Cotisation.HasCvoRetiree

        End Sub

        ''' <summary>
        ''' The flat-rate tab uses MajCvoOvinsCaprins rather than the _2015 routine called by the
        ''' per-species tabs.
        ''' </summary>
        Private Sub btnRechargerCvoOC_Click(sender As System.Object, e As System.EventArgs) Handles btnRechargerCvoOC.Click
            If Me._Cotisation Is Nothing OrElse Me._Cotisation.Tiers Is Nothing OrElse Me._Cotisation.TypeCotisation Is Nothing Then Exit Sub

            Dim MyCheptel As Cheptel = CType(Me._Cotisation.Tiers, Cheptel)
            If MyCheptel Is Nothing Then
                UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel 'FR {0}' n'ont pas pû être chargées.", Me._Cotisation.NumeroTiers)
                Exit Sub
            End If

            Dim MyRecensement As RecensementOC = RecensementOC.LoadMaxAnnee(MyCheptel, Me._Cotisation.TypeCotisation.Campagne - 1)
            MajCvoOvinsCaprins(MyRecensement)

            Me.dBindCotisation.ResetCurrentItem()
        End Sub

        ''' <summary>
        ''' Applies the flat rate with no census. No cheptel is needed, so only _Cotisation is
        ''' checked.
        ''' </summary>
        Private Sub btnAppliquerCvoForfaitOC_Click(sender As System.Object, e As System.EventArgs) Handles btnAppliquerCvoForfaitOC.Click
            If Me._Cotisation Is Nothing Then Exit Sub

            MajCvoOvinsCaprins(Nothing)

            Me.dBindCotisation.ResetCurrentItem()
        End Sub

#End Region


    End Class
End Namespace
