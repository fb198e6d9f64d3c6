' Builds and refreshes the order entry area of the MajCommande form. It creates one group box for
' each article group of the current order form (_Bon) and one row per article. BuildControls
' creates the controls and names them after the group and article ranks. It then calls
' ReconnectControls, which finds the controls by those names and fills them from _Commande, adding
' an order line for each article the order does not yet contain. The Tag of hgr_Articles holds the
' OrganismeUniqueId the controls were built for, so ReconnectControls can tell whether to refresh
' them in place or rebuild them. The event handlers for invoice type, entry date, third party,
' holder and year changes update _Commande and the display, guarded by the _IsProcessing_Reset and
' _DetenteurChangedRunning flags.
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers
Imports Lordaren.InterServices.Objets
Imports Lordaren.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms

Namespace Forms.Commandes


    '-------------------------------------------------
    ' MajCommande
    ' Saisie d'une commande
    ' Destinée au télésecrétariat
    ' Affiche une zone par article possible.
    '-------------------------------------------------
    Partial Public NotInheritable Class MajCommande
        Inherits BaseForm
        Implements IMajCommandeForm

#Region " Propriétés "

        '--------------------------------------------------------------------
        ' Visibilité du form : l'information de fermeture est décallée 
        ' sur CloseClicked.
        '--------------------------------------------------------------------
        Private Enum AfterValidateAction
            ''' <summary>
            ''' The values start at 1, so the default zero value of this enum matches none of the
            ''' actions.
            ''' </summary>
            CloseForm = 1
            NewCommande = 2
            LoadForModif = 3
        End Enum

        ' Consts utilisés sur la création des contróles : dans MajCommande.vb

#End Region

#Region " Methodes "

        '--------------------------------------------------------------------
        ' Construction de l'écran
        '--------------------------------------------------------------------
        Private Sub BuildControls()
            ' Layout is suspended for the whole build and resumed on both exit paths, so the many
            ' control additions lead to a single layout pass.
            SuspendLayout()

            LoadCombos()

            ' Every build starts from an empty panel. The names given below are what
            ' ReconnectControls and the display code use to find each control again.
            hgr_Articles.Panel.Controls.Clear()

            ' Cas des BC inconnus : maj des bornes pour la date de saisie
            If _Bon Is Nothing Then
                ' Without an order form there is no article grid, and a message label replaces it.
                ' The Tag is emptied so that a later ReconnectControls call, once a form is set,
                ' rebuilds instead of reusing stale controls.
                Lbl_PasDeBC.Visible = True
                Tbl_Total.Visible = False
                hgr_Articles.Visible = False
                hgr_Articles.Tag = String.Empty

                ' The picker gets a wide fixed range and the entry date is clamped into it. A
                ' future date is pulled back to the current time, and a date before the lower
                ' bound is raised to it.
                lblDateValeur.MinDate = New Date(1900, 1, 1)
                lblDateValeur.MaxDate = New Date(2999, 12, 31)
                If _Commande.DateValeur > Date.Now Then _Commande.DateValeur = Date.Now
                If _Commande.DateValeur < lblDateValeur.MinDate Then _Commande.DateValeur = lblDateValeur.MinDate

                ResumeLayout(True)

                Exit Sub
            End If

            ' Cas des BC connus : création des zones de saisie
            Tbl_Total.Visible = True
            hgr_Articles.Visible = True
            hgr_Articles.ValuesPrimary.Heading = _Bon.Titre
            ' The Tag records which organisation's order form these controls belong to, and
            ' ReconnectControls compares it with _Bon.OrganismeUniqueId.
            hgr_Articles.Tag = _Bon.OrganismeUniqueId

            ' Running vertical offset of the next group box inside the panel.
            Dim CurrentTop As Int32 = 0

            For Each GroupeArticle As BonGroupeArticle In _Bon.Groupes.Values
                Dim GrpBox As New GroupBoxPanel
                With GrpBox
                    .Name = "GrpBox_" & GroupeArticle.Rang.ToNumberInvariantString()
                    .Top = CurrentTop
                    .Left = 5
                    ' The box keeps a 5-pixel margin on each side. Its height is 20 for the
                    ' caption, 24 per article, 24 more per article with an observations row and 4
                    ' of margin, plus 24 for a totals row when either group total is shown. For
                    ' example, 3 articles, one with details, with a total gives 20 + 72 + 24 + 4 +
                    ' 24 = 144.
                    .Width = hgr_Articles.Panel.Width - 10
                    ' Titre groupe + ligne totaux + nb articles + nb articles avec détail + marge
                    .Height = If(
                        GroupeArticle.AvecTotalPrix Or GroupeArticle.AvecTotalArticles,
                        20 + GroupeArticle.Articles.Count * 24 + GroupeArticle.NombreArticlesAvecDetail * 24 + 4 + 24, ' Avec total (prix ou articles)
                        20 + GroupeArticle.Articles.Count * 24 + GroupeArticle.NombreArticlesAvecDetail * 24 + 4 ' Sans total (prix ou articles)
                    )

                    .Text = GroupeArticle.Titre
                    .BackStyleType = BackStyleType.Transparent
                    .CaptionStyle = LabelStyle.TitlePanel
                    ' Boxes are stacked with a 4-pixel gap, so in the example above the next box
                    ' starts 148 pixels lower.
                    CurrentTop += .Height + 4
                End With
                ' Rows start 2 pixels under the box's inner top, and each row adds 24.
                Dim CurrentInnerTop As Int32 = 2

                For Each Article As BonArticle In GroupeArticle.Articles.Values
                    ' Quantité
                    Dim U_Txt_Nb = New DecimalTextBox
                    Dim L_Article As New KryptonLabel
                    Dim L_PrxUnit As New KryptonLabel
                    Dim L_Egal As New KryptonLabel
                    Dim L_Total As New KryptonLabel
                    With U_Txt_Nb
                        ' Every control of the row ends with RangControleSuffix. Lookups by name
                        ' return the first control with that name, so each article of a group
                        ' needs its own suffix.
                        .Name = "Txt_Nb" & Article.RangControleSuffix
                        .Width = _L_TxtNb
                        .Height = 20
                        .Top = CurrentInnerTop
                        .Left = 6
                        .TextAlign = HorizontalAlignment.Center
                        .ShowZero = False
                        ' The box is created disabled and with an empty Tag. ReconnectControls
                        ' stores the article's ObjectId in the Tag and enables the box only when a
                        ' tariff is found.
                        .TextEnabled = False
                        .TabStop = False
                        .Tag = String.Empty
                        ' At most six characters can be typed as a quantity.
                        .MaxLength = 6
                        .ShowZero = False
                    End With

                    ' Libellé de l'article
                    With L_Article
                        .Name = "Lbl_Article" & Article.RangControleSuffix
                        .AutoSize = False
                        .Height = 20
                        .Padding = New Padding(3, 0, 0, 0)
                        .Top = CurrentInnerTop
                        .Left = 6 + _L_TxtNb
                        With .StateCommon.ShortText
                            .TextH = PaletteRelativeAlign.Near
                            .TextV = PaletteRelativeAlign.Center
                            .Trim = PaletteTextTrim.EllipsisCharacter
                        End With
                        .Anchor = AnchorStyles.Right Or AnchorStyles.Left
                        ' The label takes the width left after the quantity box and the unit
                        ' price, "=" and total columns. The right edge of the total column
                        ' therefore lands at GrpBox.Width - 10, the same edge the group total
                        ' label uses.
                        .Width = (GrpBox.Width - 10) _
                                - 6 - _L_TxtNb - _L_LblPU - _L_LblEgal - _L_LblTot
                        ' Placeholder text, replaced by ReconnectControls with the tariff label or
                        ' an error message.
                        .Text = "#Libellé article#"
                    End With

                    ' Prix unitaire
                    With L_PrxUnit
                        .Name = "Lbl_PrxUnit" & Article.RangControleSuffix
                        .AutoSize = False
                        .Width = _L_LblPU
                        .Height = 20
                        .Top = CurrentInnerTop
                        .Padding = New Padding(0, 0, 0, 0)
                        .Anchor = AnchorStyles.Right
                        ' The price, "=" and total columns follow the label from left to right.
                        ' They are anchored right while the label is anchored on both sides, so
                        ' when the box widens the label stretches and the columns stay at the
                        ' right edge.
                        .Left = (6 + _L_TxtNb) + L_Article.Width
                        With .StateCommon.ShortText
                            .TextH = PaletteRelativeAlign.Far
                            .TextV = PaletteRelativeAlign.Center
                        End With
                        ' Placeholder amounts, overwritten by ReconnectControls with the article's
                        ' tariff values.
                        .Text = "x 0,00 € HT"
                        .Visible = True
                    End With

                    ' Equal
                    With L_Egal
                        .Name = "Lbl_Egal" & Article.RangControleSuffix
                        .AutoSize = False
                        .Width = _L_LblEgal
                        .Height = 20
                        .Padding = New Padding(0, 0, 0, 0)
                        .Top = CurrentInnerTop
                        .Anchor = AnchorStyles.Right
                        .Left = (6 + _L_TxtNb) + L_Article.Width + _L_LblPU
                        With .StateCommon.ShortText
                            .TextH = PaletteRelativeAlign.Center
                            .TextV = PaletteRelativeAlign.Center
                        End With
                        .Text = "="
                        .Visible = True
                    End With

                    ' Total HT
                    With L_Total
                        .Name = "Lbl_Total" & Article.RangControleSuffix
                        .AutoSize = False
                        .Width = _L_LblTot
                        .Padding = New Padding(0, 0, 0, 0)
                        .Height = 20
                        .Top = CurrentInnerTop
                        .Anchor = AnchorStyles.Right
                        .Left = (6 + _L_TxtNb) + L_Article.Width + _L_LblPU + _L_LblEgal
                        With .StateCommon.ShortText
                            .TextH = PaletteRelativeAlign.Far
                            .TextV = PaletteRelativeAlign.Center
                        End With
                        .Text = "0,00 € HT"
                        .Visible = True
                    End With

                    ' Ajout aux controles
                    With GrpBox.Panel.Controls
                        .Add(L_PrxUnit)
                        .Add(L_Egal)
                        .Add(L_Total)
                        .Add(U_Txt_Nb)
                        .Add(L_Article)
                    End With

                    ' Demande de totaux pour les articles
                    With U_Txt_Nb
                        ' Quantity changes go to NombreElementValueChanged. ReconnectControls
                        ' detaches and reattaches this handler around writing Value, so its own
                        ' writes don't raise it and the handler stays subscribed once.
                        AddHandler .ValueChanged, AddressOf NombreElementValueChanged
                    End With

                    ' Observations de l'article
                    Dim Txt_Detail As New KryptonTextBox
                    Dim L_Detail As New KryptonLabel

                    ' An article with details gets a second row. The top moves down 24 here and
                    ' again at the end of the loop, which matches the NombreArticlesAvecDetail
                    ' term in the box height.
                    If Article.AvecDetail Then
                        CurrentInnerTop += 24

                        ' "Observations"
                        With L_Detail
                            .Name = "Lbl_Det" & Article.RangControleSuffix
                            .AutoSize = False
                            .Width = _L_LblDet
                            .Height = 20
                            .Padding = New Padding(0, 0, 0, 0)
                            .Top = CurrentInnerTop
                            .Left = 6
                            With .StateCommon.ShortText
                                .TextH = PaletteRelativeAlign.Near
                                .TextV = PaletteRelativeAlign.Center
                            End With
                            .Text = "Observations"
                        End With
                        With Txt_Detail
                            .Name = "Txt_Det" & Article.RangControleSuffix
                            .Width = (GrpBox.Width - 10) _
                                - 6 - _L_LblDet
                            .Height = 20
                            .Top = CurrentInnerTop
                            .Left = 6 + _L_LblDet
                            .TextAlign = HorizontalAlignment.Left
                            .Anchor = AnchorStyles.Right Or AnchorStyles.Left
                            ' Left disabled here. ReconnectControls enables it only for an article
                            ' with a tariff, a non-zero quantity, not read-only, on an order that
                            ' isn't validated.
                            .Enabled = False
                            .TabStop = False
                            .Tag = String.Empty
                            .MaxLength = 255
                        End With

                        With GrpBox.Panel.Controls
                            .Add(L_Detail)
                            .Add(Txt_Detail)
                        End With

                        ' Modif des observations : enregistrement immédiat
                        AddHandler Txt_Detail.TextChanged, AddressOf ObservationsValidated
                    End If

                    CurrentInnerTop += 24
                Next
                ' The totals row uses the CurrentInnerTop reached after the last article, which is
                ' the extra 24 pixels reserved in the box height.
                If GroupeArticle.AvecTotalArticles Then
                    ' Total NB complet du groupe
                    Dim U_GrpTotal As New DecimalTextBox
                    With U_GrpTotal
                        ' Named after the group rank, so one total box per group can be found by
                        ' name.
                        .Name = "Txt_GrpTotalArt_" & GroupeArticle.Rang.ToNumberInvariantString()
                        .AutoSize = False
                        .Width = _L_TxtNb
                        .Height = 20
                        .Top = CurrentInnerTop
                        .Left = 6
                        .TextAlign = HorizontalAlignment.Center
                        .TextEnabled = False
                    End With
                    GrpBox.Panel.Controls.Add(U_GrpTotal)
                End If

                If GroupeArticle.AvecTotalPrix Then
                    ' Total HT complet du groupe
                    Dim L_TotalGrp As New KryptonLabel
                    With L_TotalGrp
                        .Name = "Lbl_GrpTotal_" & GroupeArticle.Rang.ToNumberInvariantString()
                        .AutoSize = False
                        .Width = _L_LblTot
                        .Height = 20
                        .Top = CurrentInnerTop
                        ' Placed so that its right edge matches the per-article total column above
                        ' it.
                        .Left = (GrpBox.Width - 10) - _L_LblTot
                        .Anchor = AnchorStyles.Right
                        With .StateCommon.ShortText
                            .TextH = PaletteRelativeAlign.Far
                            .TextV = PaletteRelativeAlign.Center
                        End With
                        .Text = "0,00 € HT"
                    End With
                    GrpBox.Panel.Controls.Add(L_TotalGrp)
                End If

                ' Ajout du groupe
                hgr_Articles.Panel.Controls.Add(GrpBox)

            Next

            ' The Tag now holds the current organisation, so ReconnectControls fills these new
            ' controls instead of calling back into BuildControls.
            ReconnectControls()

            hgr_Articles.Panel.Visible = True

            ResumeLayout(True)

            ' Pending window messages are processed here so the layout is applied before the
            ' anchors change below.
            Application.DoEvents()

            ' Left and right anchoring is set only after the boxes have been laid out with their
            ' computed widths. From then on they stretch with the panel.
            For Each Ctl As Control In hgr_Articles.Panel.Controls
                Dim grpBox As GroupBoxPanel = TryCast(Ctl, GroupBoxPanel)
                If grpBox IsNot Nothing Then
                    grpBox.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right
                End If
            Next

        End Sub

        '--------------------------------------------------------------------
        ' Reconstruction de l'écran
        '--------------------------------------------------------------------
        Private Sub ReconnectControls()

            ' Uniquement pour la raz d'un bc
            If _Bon Is Nothing _
                OrElse String.IsNullOrEmpty(hgr_Articles.Tag.ToString) _
                OrElse hgr_Articles.Tag.ToString <> _Bon.OrganismeUniqueId Then

                ' Controls missing or built for another organisation's form lead to a full
                ' rebuild. BuildControls calls back here once the new controls exist, or shows the
                ' no-form message when _Bon is Nothing.
                BuildControls()
                Exit Sub
            End If

            ' Min et max en dehors des bornes : on aligne la date de saisie sur un jour possible
            lblDateValeur.MinDate = New Date(1900, 1, 1)
            ' The picker is first opened to a wide range so that the form's own bounds can then be
            ' applied whatever the previous bounds were. In between, the entry date is clamped
            ' into the form's range: a date after _Bon.MaxDate becomes MaxDate, and one before
            ' MinDate becomes MinDate.
            lblDateValeur.MaxDate = New Date(2999, 12, 31)
            If _Commande.DateValeur > _Bon.MaxDate Then _Commande.DateValeur = _Bon.MaxDate
            If _Commande.DateValeur < _Bon.MinDate Then _Commande.DateValeur = _Bon.MinDate
            lblDateValeur.MinDate = _Bon.MinDate
            lblDateValeur.MaxDate = _Bon.MaxDate


            For Each GroupeArticle As BonGroupeArticle In _Bon.Groupes.Values
                ' The box is found by the name BuildControls gave it from the same group rank.
                Dim GrpBox As GroupBoxPanel = CType(hgr_Articles.Panel.Controls("GrpBox_" & GroupeArticle.Rang.ToNumberInvariantString()), GroupBoxPanel)
                For Each Article As BonArticle In GroupeArticle.Articles.Values

                    ' ====================================================================
                    ' Recherche la position du tarif dans le bon
                    ' C'est via le Rang de la position dans le Bon de commande
                    ' que l'on sait si on doit ajouter un tarif à la commande.
                    ' ====================================================================
                    Dim NewObjet As New CdeArticle
                    ' The group and article ranks tie the order line to its position on the order
                    ' form. A tariff is then loaded from the entry date, the organisation and the
                    ' article's category and reference.
                    NewObjet.RangGroupe = GroupeArticle.Rang
                    NewObjet.RangArticle = Article.Rang

                    ' ====================================================================
                    ' Chargement forcé du tarif 
                    ' ====================================================================
                    NewObjet.TarifArticle = TarifArticle.Load(_Commande.DateValeur, _Commande.CodeOrganisme, Article.CodeCategorieArticle, Article.CodeReferenceArticle)

                    ' ====================================================================
                    ' Recherche si l'article est déjà dans la commande
                    ' (Par la comparaison des code tarifs article
                    ' ====================================================================
                    NewObjet.CodeCommande = If(_Commande.IdCommande = 0, -1, _Commande.IdCommande)
                    ' -1 marks "not in the order" and is overwritten with the quantity of a
                    ' matching line. CodeCommande is set to -1 above when the order has no id yet
                    ' (IdCommande = 0).
                    Dim NB_QuantiteArticle As Decimal = -1

                    For Each DejaPresent As CdeArticle In _Commande.Articles
                        ' Lines are matched on CodeTarifArticle. A match keeps its own object,
                        ' quantity and tariff, and only its ranks are realigned with the form. The
                        ' freshly loaded tariff only serves for the comparison.
                        If DejaPresent.CodeTarifArticle = NewObjet.CodeTarifArticle Then
                            ' Article déjà dans la liste : on update les rangs et on mémorise le nombre de produit pour signifier sa présence
                            DejaPresent.RangArticle = NewObjet.RangArticle
                            DejaPresent.RangGroupe = NewObjet.RangGroupe
                            NB_QuantiteArticle = DejaPresent.NombreElement
                            ' Le nouvel objet doit rejoindre l'existant pour la suite du traitement
                            NewObjet = DejaPresent
                            Exit For
                        End If
                    Next

                    ' ====================================================================
                    ' Quantité < 0 : signifie que l'article n'est pas dans la liste
                    ' ====================================================================
                    If NB_QuantiteArticle = -1 Then
                        ' Article non trouvé : ajout dans la collection 
                        Dim LockId As Guid = _Commande.Articles.LockListChangedEvent()
                        ' ListChanged notifications are locked around the Add with the returned
                        ' Guid, so adding lines while filling the screen doesn't trigger the
                        ' list's change handling.
                        _Commande.Articles.Add(NewObjet)
                        _Commande.Articles.UnlockListChangedEvent(LockId)
                    End If

                    Dim U_Nb As DecimalTextBox = CType(GrpBox.Panel.Controls("Txt_Nb" & NewObjet.RangControleSuffix), DecimalTextBox)
                    ' The handler is detached while Value is written so that filling the box is
                    ' not treated as a user edit.
                    RemoveHandler U_Nb.ValueChanged, AddressOf NombreElementValueChanged

                    With U_Nb
                        ' The ObjectId in the Tag links the box to its order line.
                        .Tag = NewObjet.ObjectId
                        .Value = NewObjet.NombreElement
                        ' Without a tariff nothing can be typed. With a tariff, typing needs an
                        ' article that isn't read-only on an order that isn't validated, while
                        ' TabStop depends on the read-only flag only.
                        If NewObjet.TarifArticle Is Nothing Then
                            .TextEnabled = False
                            .TabStop = False
                        Else
                            .TextEnabled = Not Article.ReadOnly And Not _Commande.CommandeValidee
                            .TabStop = Not Article.ReadOnly
                        End If
                        .Refresh()
                    End With
                    AddHandler U_Nb.ValueChanged, AddressOf NombreElementValueChanged

                    ' Personnalisation du libellé de l'article si prix inconnu
                    Dim U_Lbl As KryptonLabel = CType(GrpBox.Panel.Controls("Lbl_Article" & NewObjet.RangControleSuffix), KryptonLabel)
                    ' With no tariff the price, "=" and total columns are hidden, and the label
                    ' widens over them to show the error in red.
                    If NewObjet.TarifArticle Is Nothing Then
                        U_Lbl.Width = (GrpBox.Width - 10) - 6 - _L_TxtNb
                        U_Lbl.Text = "# ERREUR # - Ref. <" & Article.CodeReferenceArticle & "> inconnue pour la catégorie <" & Article.CodeCategorieArticle & ">."
                        U_Lbl.ForeColor = Color.Red
                    Else
                        ' The width is set again because the same label may have been widened for
                        ' an error on an earlier pass.
                        U_Lbl.Width = (GrpBox.Width - 10) _
                            - 6 - _L_TxtNb - _L_LblPU - _L_LblEgal - _L_LblTot
                        U_Lbl.Text = NewObjet.TarifArticleLibelle
                    End If

                    ' Mise à jour du prix unitaire
                    Dim U_PrixUnit As KryptonLabel = CType(GrpBox.Panel.Controls("Lbl_PrxUnit" & NewObjet.RangControleSuffix), KryptonLabel)
                    U_PrixUnit.Visible = NewObjet.TarifArticle IsNot Nothing
                    ' The unit price shows three decimals when a discount rate applies and two
                    ' otherwise.
                    U_PrixUnit.Text = If(NewObjet.TauxRemise = 0,
                                         "x {0:C2} HT".ToFormat(NewObjet.MontantUnitTotalHT),
                                         "x {0:C3} HT".ToFormat(NewObjet.MontantUnitTotalHT))

                    Dim U_Egal As KryptonLabel = CType(GrpBox.Panel.Controls("Lbl_Egal" & NewObjet.RangControleSuffix), KryptonLabel)
                    U_Egal.Visible = NewObjet.TarifArticle IsNot Nothing

                    ' Mise à jour du montant HT
                    Dim U_Total As KryptonLabel = CType(GrpBox.Panel.Controls("Lbl_Total" & NewObjet.RangControleSuffix), KryptonLabel)
                    U_Total.Visible = NewObjet.TarifArticle IsNot Nothing
                    ' The row total is the line's net amount before tax, shown with two decimals.
                    U_Total.Text = "{0:C2} HT".ToFormat(NewObjet.Net.HT)

                    If Article.AvecDetail Then
                        ' Mise à jour des observations
                        Dim U_Obs As KryptonTextBox = CType(GrpBox.Panel.Controls("Txt_Det" & NewObjet.RangControleSuffix), KryptonTextBox)
                        ' Same detach and reattach as for the quantity, so setting Text doesn't
                        ' call ObservationsValidated.
                        RemoveHandler U_Obs.TextChanged, AddressOf ObservationsValidated
                        With U_Obs
                            .Tag = NewObjet.ObjectId
                            .Text = NewObjet.Observations
                            If NewObjet.TarifArticle Is Nothing Then
                                .Enabled = False
                                .TabStop = False
                            Else
                                ' Observations are also locked while the quantity is zero.
                                .Enabled = Not Article.ReadOnly And Not _Commande.CommandeValidee _
                                    And NewObjet.NombreElement <> 0
                                .TabStop = Not Article.ReadOnly
                            End If
                        End With
                        AddHandler U_Obs.TextChanged, AddressOf ObservationsValidated
                    End If
                Next

            Next


        End Sub

#End Region

#Region " Evènements "

        '--------------------------------------------------------------------
        ' Le choix du type de facture impacte l'affichage des zones,
        ' le lblTotalHT et la liste des poss sur le bon de commande.
        '--------------------------------------------------------------------
        Private Sub cmbTypeFacture_ValueChanged(sender As Object, e As EventArgs) _
            Handles cmbTypeFacture.ValueChanged

            ' The display is adapted first. EndEdit then commits pending edits of the bound
            ' controls into _Commande, so the totals are recomputed and all tariffs updated from
            ' current values.
            MajAfficheTypeFacture()

            dBindCommande.EndEdit()
            If _Commande IsNot Nothing Then

                ' Recalcul du total et du solde
                _Commande.RecalculTotaux()
            End If

            ' MAJ de tous les tarifs
            MajToutTarifs()

        End Sub

        ' Sauvegarde temporaire de l'ancienne date
        Private Sub lblDateSaisie_Enter(sender As Object, e As EventArgs) Handles lblDateValeur.Enter
            ' The value on entry is kept so that Validated can tell whether the date really
            ' changed.
            _OldDate = lblDateValeur.Value
        End Sub

        '--------------------------------------------------------------------
        ' Validation de la date
        ' SI date de la saisie modifiée alors :
        '  - Code de facturation carto
        '  - Recalcul des tarifs
        ' End si
        '--------------------------------------------------------------------

        Private Sub lblDateSaisie_Validated(sender As Object, e As System.EventArgs) _
            Handles lblDateValeur.Validated

            If _Commande Is Nothing Then Exit Sub

            ' Leaving the picker without changing the date does nothing.
            If Object.Equals(_OldDate, lblDateValeur.Value) Then Exit Sub

            ' A changed date goes through Reset with the new value and False, whereas the year
            ' change passes Date.MinValue and True.
            Reset(lblDateValeur.Value, False)
        End Sub

        '--------------------------------------------------------------------
        ' Evènement de sélection / saisie tiers
        '--------------------------------------------------------------------
        Private Sub SelectTiers_Events(sender As Object,
                                      e As TiersEventArgs) Handles SelectTiers.TiersErased, SelectTiers.TiersLoaded
            ' Handles both loading and erasing a third party. Nothing happens without an order or
            ' while a reset is running.
            If _Commande Is Nothing Then Exit Sub
            If _IsProcessing_Reset Then Exit Sub

            ' On revalide le tiers sélectionné
            _Commande.NumeroTiers = SelectTiers.NumeroTiers
            ctlDetenteur.BaseTiers = SelectTiers.Tiers
            ' The active holder at the order date is chosen automatically only when creating an
            ' order.
            If _Mode = ModeMajObjet.Creation Then ctlDetenteur.SelectDetenteurActif(_Commande.DateValeur)

            ' Afficher si nécessaire le détenteur
            ctlDetenteur.Visible = _Commande.NumeroTiers.TypeTiers = TypeTiersEnum.Cheptel

        End Sub

        '--------------------------------------------------------------------
        ' Recharge des totaux par groupe
        '--------------------------------------------------------------------
        Private Sub ctlDetenteur_DetenteurChanged(sender As Object, e As EventArgs) _
            Handles ctlDetenteur.DetenteurChanged

            ' Skipped during a reset, and re-entrant calls return at once thanks to
            ' _DetenteurChangedRunning, which is cleared only at the end of the handler.
            If _Commande Is Nothing Then Exit Sub
            If _IsProcessing_Reset Then Exit Sub

            ' Sortie si traitement encore en cours
            If _DetenteurChangedRunning Then Exit Sub

            _DetenteurChangedRunning = True

            ' On revalide le tiers sélectionné
            _Commande.NumeroTiers = ctlDetenteur.SelectedTiers?.NumeroTiers

            dBindCommande.EndEdit() ' Pour déclancher la mise à jour du total dans _Commande.Total

            ' Si ce détenteur est associé à une prestation, on la récupère sur le bon de commande
            If _Commande.Prestation IsNot Nothing _
                And _Bon IsNot Nothing _
                And _Commande.Tiers IsNot Nothing Then

                ' The order form is asked to update its specific article only when the order has a
                ' service, a form and a third party.
                _Bon.MajArticleSpecifique(_Commande)
            End If

            ' MAJ des sous-totaux pour chaque groupe
            If _Bon IsNot Nothing Then
                ' Only groups that show a price or article total need their subtotal refreshed.
                For Each GroupeArticle As BonGroupeArticle In _Bon.Groupes.Values
                    If GroupeArticle.AvecTotalPrix Or GroupeArticle.AvecTotalArticles Then
                        MajAfficheSousTotalGroupe(GroupeArticle)
                    End If
                Next
            End If

            ' Maj des commandes
            dBindCommande.ResetBindings(False)

            _DetenteurChangedRunning = False

        End Sub

        Private Sub _GroupeBons_RequireArticleMaj(sender As Object, e As CdeArticleEventArgs) _
             Handles _Bon.RequireArticleMaj
            ' Events without an article are ignored; otherwise only that article's display is
            ' refreshed.
            If e.Article IsNot Nothing Then
                MajAfficheArticle(e.Article)
            End If
        End Sub

        Private Sub _GroupeBons_RequireGlobalMaj(sender As Object, e As EventArgs) _
            Handles _Bon.RequireGlobalMaj
            ' A global request from the order form redraws the whole display.
            MajAffiche()
        End Sub

        '--------------------------------------------------------------------
        ' Changement d'annee : il faut resetter le _bon car les articles 
        ' ne sont plus les memes et DVG non plus
        '               13/02/2023
        '--------------------------------------------------------------------
        Private Sub CtlAnnee_AnneeChanged(sender As Object, e As EventArgs) _
            Handles ctlAnnee.AnneeChanged

            ' Clearing _Bon also detaches its Handles-based event handlers, so nothing from the
            ' previous year's form stays connected before Reset runs with Date.MinValue and True.
            _Bon = Nothing
            Reset(Date.MinValue, True)
        End Sub

#End Region

    End Class

End Namespace
