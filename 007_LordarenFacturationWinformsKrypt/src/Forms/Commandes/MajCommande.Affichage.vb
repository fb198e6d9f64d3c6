' Refreshes the order-editing form from the current order (_Commande) and its order form template
' (_Bon). A quantity edit goes from NombreElementValueChanged to UpdateNombreElement, which
' recalculates the order totals. It then redraws the article row with MajAfficheArticle, redraws
' the group subtotals with MajAfficheSousTotalGroupe and resets dBindCommande. Controls are found
' by names built from a group rank or an article suffix, so the panels must have been created with
' matching names. MajAffiche sets enabled and visible states from the mode and validation status,
' while ChargeBonDeCommande chooses the _Bon that the display methods read.
Imports ComponentFactory.Krypton.Toolkit
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DAL
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers
Imports Lordaren.Interservices.Objets
Imports GallaTor.Config
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Extensions

Namespace Forms.Commandes
Partial Public NotInheritable Class MajCommande
    Inherits Global.GallaTor.Winforms.Krypton.Forms.BaseForm

    '** Controles-Evenements **'

    Private Sub NombreElementValueChanged(sender As Object, e As EventArgs)
        ' Only DecimalTextBox senders are handled. Their Tag is expected to hold the guid of the
        ' article they edit.
        If (TypeOf sender Is DecimalTextBox) Then
            Dim src As DecimalTextBox = CType(sender, DecimalTextBox)
            UpdateNombreElement(src.Value, src.Tag)
        End If
    End Sub

#Disable Warning IDE0051 ' Supprimer les membres privés inutilisés
    ''' <summary>
    ''' The order is updated before anything is redrawn: the quantity is stored, totals are
    ''' recalculated, then the display is refreshed. This way every label reads figures that already
    ''' include the new value.
    ''' </summary>
    Private Sub UpdateNombreElement(newValue As Decimal, tag As Object)
#Enable Warning IDE0051 ' Supprimer les membres privés inutilisés
        Dim art As CdeArticle
        If (_Commande Is Nothing) Then Exit Sub
        ' The Tag text is the article guid. If no order is loaded or no article matches, nothing
        ' is changed.
        art = _Commande.Articles.FindObjectByGuid(tag.ToString, False)
        If (art Is Nothing) Then Exit Sub

        art.NombreElement = newValue
        _Commande.RecalculTotaux()
        MajAfficheArticle(art)
        ' While the order has a service and is not yet validated, the template refreshes its
        ' specific article from the order, so it follows the quantity change.
        If (_Commande.Prestation IsNot Nothing And Not _Commande.CommandeValidee) Then
            _Bon.MajArticleSpecifique(_Commande)
        End If
        ' Only groups that show an article count or a price total are redrawn, since other groups
        ' have no subtotal controls.
        For Each gr As BonGroupeArticle In _Bon.Groupes.Values
            If (gr.AvecTotalPrix Or gr.AvecTotalArticles) Then
                MajAfficheSousTotalGroupe(gr)
            End If
        Next gr
        ' Resetting with False refreshes the values shown by controls bound to the order without
        ' treating the binding schema as changed.
        dBindCommande.ResetBindings(False)

    End Sub

    ''' <summary>
    ''' Copies a text box's text into the Observations of the article whose guid is in its Tag. It
    ''' runs as a Validated handler and is also called directly by MajAfficheArticle.
    ''' </summary>
    Private Sub ObservationsValidated(sender As Object, e As EventArgs)
        Dim src As KryptonTextBox = TryCast(sender, KryptonTextBox)
        If (src IsNot Nothing) Then
            Dim art As BaseArticle = _Commande.Articles.FindObjectByGuid(src.Tag.ToString, False)
            If (art IsNot Nothing) Then
                art.Observations = src.Text
            End If
        End If
    End Sub

    '** Méthodes **'

    Private Sub MajAfficheSousTotalGroupe(gr As BonGroupeArticle)

        ' Sums net HT and element counts over the articles whose group rank matches. For example,
        ' two rank-1 articles with 2 and 3 elements and net HT 10 and 15 give a count of 5 and a
        ' total of 25.
        Dim Total As Decimal = 0
        Dim TotalNombreArticle As Decimal = 0

        For Each art As CdeArticle In _Commande.Articles
            If (art.RangGroupe = gr.Rang) Then
                Total += art.Net.HT
                TotalNombreArticle += art.NombreElement
            End If
        Next art

        Dim GrpBox As GroupBoxPanel
        Dim Txt_TotalArticle As DecimalTextBox
        Dim lbl_TotalPrix As ComponentFactory.Krypton.Toolkit.KryptonLabel
        ' The group box name uses the rank in invariant number format. A missing box means the
        ' group has no panel, so nothing is written.
        GrpBox = DirectCast(hgr_Articles.Panel.Controls.Item("GrpBox_" & gr.Rang.ToNumberInvariantString), GroupBoxPanel)
        If (GrpBox Is Nothing) Then Exit Sub
        If (gr.AvecTotalArticles) Then
            ' The count and price controls are only looked up when the group has the matching
            ' total flag, and each is skipped if absent.
            Txt_TotalArticle = DirectCast(GrpBox.Panel.Controls.Item("Txt_GrpTotalArt_" & gr.Rang.ToNumberInvariantString), DecimalTextBox)
            If (Txt_TotalArticle IsNot Nothing) Then
                Txt_TotalArticle.Value = TotalNombreArticle
            End If
        End If
        If (gr.AvecTotalPrix) Then
            lbl_TotalPrix = DirectCast(GrpBox.Panel.Controls.Item("Lbl_GrpTotal_" & gr.Rang.ToNumberInvariantString), ComponentFactory.Krypton.Toolkit.KryptonLabel)
            If (lbl_TotalPrix IsNot Nothing) Then
                lbl_TotalPrix.Text = Total.ToCurrencyString(2) & " HT"
            End If
        End If

    End Sub

    ''' <summary>
    ''' With no invoice type selected, the type list is disabled and every payment, receipt and
    ''' discount-info control is hidden.
    ''' </summary>
    Private Sub MajAfficheTypeFacture()
        Dim typFact As RefFacturationDivers = TryCast(cmbTypeFacture.SelectedModel, RefFacturationDivers)
        If (typFact Is Nothing) Then
            cmbTypeFacture.ListeEnabled = False
            cmbTypePaiement.Visible = False
            txtDetailPaiement.Visible = False
            Me.Btn_ImprimerRecu.Visible = False
            Me.lblDateRecu.Visible = False
            Me.Btn_PrintAnomalieCheque.Visible = False
            Me.lblDtLettreAnomalie.Visible = False
            Me.lbl_InfoRemise.Visible = False
        Else
            ' Payment type, payment detail, receipt and cheque-anomaly controls are shown only
            ' when the selected type's ValRef is "R".
            cmbTypePaiement.Visible = (typFact.ValRef = "R")
            cmbTypePaiement.ResetBindings()
            txtDetailPaiement.Visible = (typFact.ValRef = "R")
            Me.Btn_ImprimerRecu.Visible = (typFact.ValRef = "R")
            Me.lblDateRecu.Visible = (typFact.ValRef = "R")
            Me.Btn_PrintAnomalieCheque.Visible = (typFact.ValRef = "R")
            Me.lblDtLettreAnomalie.Visible = (typFact.ValRef = "R")
            ' The discount line applies only to type "P" with a service. The rate is shown as a
            ' percentage with two decimals and hidden when it is zero.
            If (_Commande Is Nothing OrElse _Commande.Prestation is Nothing OrElse typFact.ValRef <> "P") Then
                lbl_InfoRemise.Visible = False
            Else
                lbl_InfoRemise.Text = "Avec une remise de {0:P2}".ToFormat(_Commande.Prestation.TauxRemisePrelAuto)
                lbl_InfoRemise.Visible = (_Commande.Prestation.TauxRemisePrelAuto <> 0D)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws one article's row inside its group box, using control names built from
    ''' RangControleSuffix. Layout is suspended until all labels are set.
    ''' </summary>
    Private Sub MajAfficheArticle(art As CdeArticle)

        Dim GrpBox As GroupBoxPanel
        Dim Lbl_PrxUnit As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim Lbl_Total As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim Txt_Nb As DecimalTextBox
        Dim Txt_Det As ComponentFactory.Krypton.Toolkit.KryptonTextBox

        GrpBox = DirectCast(hgr_Articles.Panel.Controls.Item("GrpBox_" & art.RangGroupe.ToNumberInvariantString), GroupBoxPanel)
        If (GrpBox Is Nothing) Then Exit Sub
        With (GrpBox)
            .SuspendLayout()
            Lbl_PrxUnit = DirectCast(.Panel.Controls.Item("Lbl_PrxUnit" & art.RangControleSuffix), ComponentFactory.Krypton.Toolkit.KryptonLabel)
            If (Lbl_PrxUnit IsNot Nothing) Then
                ' The unit price is shown with two decimals when the article has no discount rate,
                ' and with three when it has one.
                If (art.TauxRemise = CDec(0)) Then
                    Lbl_PrxUnit.Text = "x {0:C2} HT".ToFormat(art.MontantUnitTotalHT)
                Else
                    Lbl_PrxUnit.Text = "x {0:C3} HT".ToFormat(art.MontantUnitTotalHT)
                End If
            End If
            Lbl_Total = DirectCast(.Panel.Controls.Item("Lbl_Total" & art.RangControleSuffix), ComponentFactory.Krypton.Toolkit.KryptonLabel)
            If (Lbl_Total IsNot Nothing) Then
                Lbl_Total.Text = "{0:C2} HT".ToFormat(art.Net.HT)
            End If
            Txt_Nb = DirectCast(.Panel.Controls.Item("Txt_Nb" & art.RangControleSuffix), DecimalTextBox)
            ' The quantity box is written back only when its text is not enabled, so a value being
            ' typed is not overwritten.
            If (Txt_Nb IsNot Nothing) AndAlso (Not Txt_Nb.TextEnabled) Then
                Txt_Nb.Value = If(art.NombreElement = 0, 0, art.NombreElement)
            End If
            Txt_Det = DirectCast(.Panel.Controls.Item("Txt_Det" & art.RangControleSuffix), ComponentFactory.Krypton.Toolkit.KryptonTextBox)
            If (Txt_Det IsNot Nothing) Then
                ' An article with zero elements gets an empty, disabled detail box outside the tab
                ' order. Otherwise the box stays editable until the order is validated.
                If (art.NombreElement = 0) Then
                    Txt_Det.Text = String.Empty
                    Txt_Det.Enabled = False
                    Txt_Det.TabStop = False
                Else
                    Txt_Det.Enabled = Not _Commande.CommandeValidee
                    Txt_Det.TabStop = Not _Commande.CommandeValidee
                End If
                ' Pushing the detail text into the article keeps Observations in step with the
                ' box, so a zero-quantity article ends with empty observations.
                ObservationsValidated(Txt_Det, EventArgs.Empty)
            End If
            .ResumeLayout()
        End With

    End Sub

    ''' <summary>
    ''' Recomputes every article's discount rate, then redraws each article and every group
    ''' subtotal, with the articles panel layout suspended during the loop.
    ''' </summary>
    Private Sub MajToutTarifs()

        ' Met a jour le total de l'article 
        If (_Commande Is Nothing OrElse _Commande.Prestation Is Nothing) Then Exit Sub
        hgr_Articles.SuspendLayout()
        For Each art As CdeArticle In _Commande.Articles
            ' A discountable article on a "P" invoice adds the service's auto-debit rate to the
            ' order rate (0.03 + 0.02 gives 0.05). Any other article takes the order rate alone.
            art.TauxRemise = If(art.TarifArticleRemisable And _Commande.TypeFacture = "P", _Commande.Prestation.TauxRemisePrelAuto + _Commande.TauxRemise, _Commande.TauxRemise)
            MajAfficheArticle(art)
        Next
        If (_Bon IsNot Nothing) Then
            For Each gr As BonGroupeArticle In _Bon.Groupes.Values
                MajAfficheSousTotalGroupe(gr)
            Next gr
        End If
        hgr_Articles.ResumeLayout(True)

    End Sub

    Private Sub MajAffiche()

        If (_Commande Is Nothing) Then Exit Sub

        Dim Facture As Global.Lordaren.Facturation.Objets.Facture = _Commande.Facture
        Dim SaisieValide As Boolean = _Commande.CommandeValidee
        Dim lblId As String

        ' In creation mode the year stays selectable only when no initial year was given, and
        ' validate-new is allowed only before validation and outside read-only mode.
        If (_Mode = ModeMajObjet.Creation) Then
            lblId = "ID : N/A"
            ctlAnnee.ListeEnabled = (_InitAnnee Is Nothing)
            lblDateValeur.DateEnabled = True
            SelectTiers.NumTiersEnabled = True
            Btn_ValiderNew.Enabled = Not SaisieValide And Not LectureSeule
            btnVoirFacture.Visible = False
        Else
            lblId = If(_Commande Is Nothing, "ID : #ERROR#", "ID : {0}".ToFormatInvariant(_Commande.IdCommande))
            ctlAnnee.ListeEnabled = False
            lblDateValeur.DateEnabled = False
            SelectTiers.NumTiersEnabled = False
            Btn_ValiderNew.Enabled = False
            btnVoirFacture.Visible = True
        End If

        hgr_ParamGeneraux.ValuesPrimary.Description = lblId

        ' A set edition date switches each print button to its reprint label.
        Me.Btn_ImprimerRecu.Text = If(_Commande.DateEditionRecu <> Nothing, "Réimprimer reçu", "Imprimer reçu")
        Me.Btn_ImprimerCdeFabricant.Text = If(_Commande.DateEditionBonFabricant <> Nothing, "Réimprimer le bon de commande fabricant", "Imprimer le bon de commande fabricant")

        ' The holder selector appears only for a third party of type EntrepriseBellemex.
        ctlDetenteur.Visible = (_Commande.NumeroTiers IsNot Nothing AndAlso _Commande.NumeroTiers.TypeTiers = TypeTiersEnum.EntrepriseBellemex)
        ctlDetenteur.ListeEnabled = Not SaisieValide
        ctlPeriode.ListeEnabled = Not SaisieValide
        txtSecteurCL.TextEnabled = Not SaisieValide
        Txt_Commentaire.Enabled = Not SaisieValide
        Lbl_AvertNonModifiable.Visible = SaisieValide

        btn_Reinitialiser.Enabled = ComponentFactory.Krypton.Toolkit.ButtonEnabled.True
        cmbTypeFacture.ListeEnabled = Not SaisieValide
        txtNumRemiseExceptionnelle.TextEnabled = Not SaisieValide
        cmbTypePaiement.ListeEnabled = Not SaisieValide
        txtDetailPaiement.TextEnabled = Not SaisieValide
        Btn_Valider.Visible = True
        Btn_Valider.Enabled = Not LectureSeule
        Btn_ValiderNew.Visible = Not SaisieValide
        ' Cancellation is allowed only for an existing invoice that either has no payments without
        ' reductions or has a payment incident.
        Ck_Annule.Enabled = If(Facture IsNot Nothing AndAlso (Not Facture.HasPaiementsWithoutDiminutions Or Facture.HasIncidentPaiement), True, False)

        txtDtAnnulation.Visible = _Commande.FactureAnnule
        txtUserAnnulation.Visible = _Commande.FactureAnnule
        txtMotifAnnulation.Visible = _Commande.FactureAnnule

        If (_Bon Is Nothing) Then
            ' Si le bon de commande n'est pas défini ou détecté
            hgr_CommandeFabricant.Visible = False
            txtSecteurCL.Visible = False
            ctlPeriode.TypePeriode = TypePeriodeFacturation.NoPeriode
            ctlPeriode.Visible = False
            LblDateRealisationPrestation.Visible = False
            txtNumRemiseExceptionnelle.Visible = False
        Else
            ' Si le bon de commande est défini ou détecté            
            If (ctlPeriode.DataBindings.Count = 0) Then
                ' The guard above adds the period binding only once, so repeated calls do not
                ' stack duplicate bindings on the same property.
                ctlPeriode.DataBindings.Add(New System.Windows.Forms.Binding("Periode", dBindCommande, "MoisCL", True))
            End If
            ' The period control takes its type and value from the template and is hidden when the
            ' template has no period.
            ctlPeriode.Visible = _Bon.TypePeriode <> TypePeriodeFacturation.NoPeriode
            ctlPeriode.TypePeriode = _Bon.TypePeriode
            ctlPeriode.Periode = _Commande.MoisCL
            ' The manufacturer section needs both a template that uses a manufacturer and a
            ' non-empty manufacturer code on the order.
            hgr_CommandeFabricant.Visible = (_Bon.AvecFabricant And Not String.IsNullOrEmpty(_Commande.CodeFabricant))
            txtSecteurCL.Visible = _Bon.AvecSecteurCL
            LblDateRealisationPrestation.Visible = _Bon.AvecDateRealisation
            txtNumRemiseExceptionnelle.Visible = _Bon.AvecRemiseExceptionnelle
            If (ApplicationContext.ModeTest) Then
                StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Bon ID : {0}", _Bon.OrganismeUniqueId)
            End If
        End If

        txtNumLotCommande.Visible = Not String.IsNullOrEmpty(_Commande.LibelleNumLotCommandes)

        ' Runs last, so that when no invoice type is selected its disabling of the type list
        ' overrides the setting made above.
        MajAfficheTypeFacture()

    End Sub

    ''' <summary>
    ''' Chooses _Bon from the templates the catalogue returns for the order's service. Without a
    ''' year or a service it returns early and leaves the previous _Bon in place.
    ''' </summary>
    Private Sub ChargeBonDeCommande()
        Dim cde As BonCommandeCollection
        If (_Commande Is Nothing) Then Exit Sub
        If (_Commande.Annee Is Nothing) OrElse (_Commande.Prestation Is Nothing) Then Exit Sub
        ' _Bon is cleared before the lookup, so it stays Nothing when the catalogue returns no
        ' collection.
        _Bon = Nothing
        cde = CatalogueBonCommande.NewInstance.GetBons(_Commande.Prestation)
        If (cde Is Nothing) Then Exit Sub
        ' An initial template is kept only if the catalogue holds a template with the same
        ' OrganismeUniqueId. Otherwise _Bon remains Nothing.
        If (_InitBon IsNot Nothing) Then
            For Each bon As BonCommande In cde
                If (bon.OrganismeUniqueId = _InitBon.OrganismeUniqueId) Then
                    _Bon = _InitBon
                End If
            Next
        Else
            ' Pending binding edits are committed to the order before its template is read, so the
            ' template reflects the current entry.
            dBindCommande.EndEdit()
            _Bon = _Commande.ModeleBonCommande
            GiveCommandeInitiale()
        End If
    End Sub

End Class
End Namespace
