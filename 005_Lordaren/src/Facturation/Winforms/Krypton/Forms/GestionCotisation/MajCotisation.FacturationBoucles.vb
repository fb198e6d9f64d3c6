' Keeps the current contribution record (_Cotisation) in step with figures taken from other data:
' a poultry crate count from the poultry detail lines, sheep and goat counts from a census record,
' and several ear-tag counts loaded over the previous campaign's dates. Each MajAffiche_ routine
' sets a section's title and which controls are editable; editing is allowed only while
' CotisationValidee is False. The click handlers reload figures, write them straight into
' _Cotisation, set the matching Avec flag, and then call dBindCotisation.ResetCurrentItem so the
' bound controls re-read the values. The Validated handlers go the other way, copying typed values
' into dBindCotisation.Current.
Imports Lordaren.Elevage.Objets.Belterex
Imports System.Text

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
  Partial Public NotInheritable Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers.IMajCotisationForm

#Region " Caisse 'Coup dur' volailles "

    ''' <summary>
    ''' Rebuilds the explanatory label that lists the poultry categories counted for this
    ''' contribution type. If there is no contribution, no type, or the type has no poultry species,
    ''' it returns without touching the label, so any earlier text stays.
    ''' </summary>
    Private Sub MajAffiche_CaisseCoupDurVolaille()

      If _Cotisation Is Nothing OrElse _Cotisation.TypeCotisation Is Nothing OrElse Not _Cotisation.TypeCotisation.HasEspeceVolailles Then Return

      ' Every line but the last is added with AppendLine, and the last with Append, so the label
      ' text does not end with a blank line.
      Dim lMessage As New System.Text.StringBuilder
      lMessage.AppendLine("La caisse ""Coup dur Volaille"" est calculée automatiquement à partir des mises en place de la période concernée par cette cotisation.")
      lMessage.AppendLine("Pour cette cotisation, les catégories prises en compte sont :")
      ' Adds one bullet per category detail, in collection order, so a label that appears twice in
      ' the details is listed twice.
      For Each lTypeVolaille As Facturation.Objets.TypeCotisationCoupDurVolailleDetail In _Cotisation.TypeCotisation.DetailsCoupDurVolaille
        lMessage.AppendLine("- {0}".ToFormatInvariant(lTypeVolaille.LibelleTypeVolaille))
      Next
      lMessage.Append("Si besoin, les valeurs servant de base de calcul peuvent être corrigées dans la rubrique ""CVO Volailles"".")

      Me.lblExplicationCaisseCoupDurVolailles.Text = lMessage.ToString

    End Sub

    ''' <summary>
    ''' Sums the placed-bird quantities whose type code belongs to the contribution type's
    ''' categories, then stores one crate per thousand birds. It also decides whether the crate line
    ''' is switched on.
    ''' </summary>
    Private Sub RecalculCaisseCoupDurVolaille()

      If _Cotisation Is Nothing Then Exit Sub

      ' The HashSet removes duplicate category codes, so a code listed twice does not count its
      ' poultry lines twice. The default string comparer makes the Contains test exact and
      ' case-sensitive.
      Dim lListeTypeVolaille As New HashSet(Of String)
      For Each lTypeVolaille As Facturation.Objets.TypeCotisationCoupDurVolailleDetail In _Cotisation.TypeCotisation.DetailsCoupDurVolaille
        lListeTypeVolaille.Add(lTypeVolaille.TypeVolaille)
      Next

      Dim lNbVolaillesEnPlace As Decimal = 0D
      ' Detail lines whose CodeTypeVolaille is not in the category set add nothing to the total.
      For Each lDetailVolaille As Facturation.Objets.DetailCotisationVolaille In _Cotisation.DetailVolailles
        If lListeTypeVolaille.Contains(lDetailVolaille.CodeTypeVolaille) Then
          lNbVolaillesEnPlace += lDetailVolaille.Quantite
        End If
      Next

      ' With no birds counted, both the count and the flag are cleared and the method leaves
      ' before the division. A previous non-zero count therefore does not survive an empty
      ' recalculation.
      If lNbVolaillesEnPlace = 0 Then
        _Cotisation.NombreCaisseCoupDurVolaille = 0D
        _Cotisation.AvecCaisseCoupDurVolaille = False
        Exit Sub
      ElseIf _Cotisation.NombreCaisseCoupDurVolaille = 0D Then
        _Cotisation.AvecCaisseCoupDurVolaille = True
      End If

      ' Decimal division with no rounding: 12,500 birds gives 12.5, and 730 birds gives 0.73.
      _Cotisation.NombreCaisseCoupDurVolaille = lNbVolaillesEnPlace / 1000D

    End Sub

#End Region

#Region " Recensement Ovins / caprins "

    Private Shared Sub MajAffiche_RecensementOC()
    End Sub

    ''' <summary>
    ''' Reloads the sheep/goat census for the contribution's herd and copies it into the
    ''' contribution. If Tiers yields no herd, a critical message quoting NumeroTiers is shown and
    ''' nothing is changed.
    ''' </summary>
    Private Sub btnRechargerRecensementOC_Click(sender As Object, e As EventArgs) Handles btnRechargerRecensementOC.Click

      If _Cotisation Is Nothing Then Exit Sub

      Dim lCheptel As Cheptel = _Cotisation.Tiers
      If lCheptel Is Nothing Then
        GallaTor.UI.Core.UserMessage.MessageCritical("CHEPTEL NON TROUVE", "Les données du cheptel 'FR {0}' n'ont pas pû être chargées.", _Cotisation.NumeroTiers)
        Exit Sub
      End If

      ' The record from RecensementOC.LoadMaxAnnee is passed on unchanged; a Nothing result is
      ' handled by MajRecensementOvinsCaprins, which then clears the figures.
      Dim lRecensement As RecensementOC = RecensementOC.LoadMaxAnnee(lCheptel)
      MajRecensementOvinsCaprins(lRecensement)

      ' The values were set directly on _Cotisation, so the binding source must be told to refresh
      ' its current item before the form shows them.
      dBindCotisation.ResetCurrentItem()

    End Sub

    ''' <summary>
    ''' Either clears or fills the ten sheep/goat counts and the two share flags, then always shows
    ''' an information message saying which happened.
    ''' </summary>
    Private Sub MajRecensementOvinsCaprins(ByVal rec As RecensementOC)

      Dim lAffMessage As String

      If rec Is Nothing Then

        ' Without a census, the year becomes Nothing and every count and both flags are reset. No
        ' figures from an earlier census remain to be invoiced.
        With _Cotisation
          .AnneeRecensementOC = Nothing
          .OvinsLaitReproducteurs = 0D
          .OvinsViandeReproducteurs = 0D
          .OvinsLaitNesAnneePassee = 0D
          .OvinsViandeNesAnneePassee = 0D
          .OvinsEngraissesAnneePassee = 0D
          .CaprinsLaitReproducteurs = 0D
          .CaprinsViandeReproducteurs = 0D
          .CaprinsLaitNesAnneePassee = 0D
          .CaprinsViandeNesAnneePassee = 0D
          .CaprinsEngraissesAnneePassee = 0D
          .AvecPartFmseOC = False
          .AvecPartGdsOC = False
        End With

        lAffMessage = "Aucun recensement n'a été trouvé."

      Else

        With _Cotisation
          .AnneeRecensementOC = rec.AnneeBdni
          .OvinsLaitReproducteurs = rec.OvinsLaitReproducteurs
          .OvinsViandeReproducteurs = rec.OvinsViandeReproducteurs
          ' The census fields named ...AnneePassee feed the contribution's ...NesAnneePassee
          ' properties; the names differ but the values map one to one.
          .OvinsLaitNesAnneePassee = rec.OvinsLaitAnneePassee
          .OvinsViandeNesAnneePassee = rec.OvinsViandeAnneePassee
          .OvinsEngraissesAnneePassee = rec.OvinsEngraissesAnneePassee
          .CaprinsLaitReproducteurs = rec.CaprinsLaitReproducteurs
          .CaprinsViandeReproducteurs = rec.CaprinsViandeReproducteurs
          .CaprinsLaitNesAnneePassee = rec.CaprinsLaitAnneePassee
          .CaprinsViandeNesAnneePassee = rec.CaprinsViandeAnneePassee
          .CaprinsEngraissesAnneePassee = rec.CaprinsEngraissesAnneePassee

          ' TotalReproducteurs is read back from the contribution after the counts above are set,
          ' so these two lines must stay after them. Both flags follow the same test: a herd with
          ' 0 breeders and 40 young born last year gets both flags False.
          .AvecPartFmseOC = (.TotalReproducteurs > 0D)
          .AvecPartGdsOC = (.TotalReproducteurs > 0D)
        End With

        ' The message names the census year through its four-digit notation.
        lAffMessage = "Cette prestation est désormais calculée sur la base recensement {0}.".ToFormatInvariant(rec.AnneeBdni.Notation4Chiffres)
      End If

      ' Shown in both branches, after _Cotisation has been updated. The binding refresh is left to
      ' the caller.
      GallaTor.UI.Core.UserMessage.MessageInformation("Mise à jour effectuée.", lAffMessage)

    End Sub

    ''' <summary>
    ''' Each Validated handler copies its numeric box into the matching property of the binding's
    ''' current item. It assigns only when the value differs, so an unchanged box does not run the
    ''' property setter.
    ''' </summary>
    Private Sub txtNum_OvinsLaitReproducteurs_Validated(sender As Object, e As EventArgs) Handles txtNum_OvinsLaitReproducteurs.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.OvinsLaitReproducteurs <> Me.txtNum_OvinsLaitReproducteurs.Value Then
        lCota.OvinsLaitReproducteurs = Me.txtNum_OvinsLaitReproducteurs.Value
      End If
    End Sub

    Private Sub txtNum_OvinsViandeReproducteurs_Validated(sender As Object, e As EventArgs) Handles txtNum_OvinsViandeReproducteurs.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.OvinsViandeReproducteurs <> Me.txtNum_OvinsViandeReproducteurs.Value Then
        lCota.OvinsViandeReproducteurs = Me.txtNum_OvinsViandeReproducteurs.Value
      End If
    End Sub

    Private Sub txtNum_CaprinsLaitReproducteurs_Validated(sender As Object, e As EventArgs) Handles txtNum_CaprinsLaitReproducteurs.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.CaprinsLaitReproducteurs <> Me.txtNum_CaprinsLaitReproducteurs.Value Then
        lCota.CaprinsLaitReproducteurs = Me.txtNum_CaprinsLaitReproducteurs.Value
      End If
    End Sub

    Private Sub txtNum_CaprinsViandeReproducteurs_Validated(sender As Object, e As EventArgs) Handles txtNum_CaprinsViandeReproducteurs.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.CaprinsViandeReproducteurs <> Me.txtNum_CaprinsViandeReproducteurs.Value Then
        lCota.CaprinsViandeReproducteurs = Me.txtNum_CaprinsViandeReproducteurs.Value
      End If
    End Sub

    ''' <summary>
    ''' The "AnneePasse" boxes write to the NesAnneePassee properties of the contribution.
    ''' </summary>
    Private Sub txtNum_OvinsLaitAnneePasse_Validated(sender As Object, e As EventArgs) Handles txtNum_OvinsLaitAnneePasse.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.OvinsLaitNesAnneePassee <> Me.txtNum_OvinsLaitAnneePasse.Value Then
        lCota.OvinsLaitNesAnneePassee = Me.txtNum_OvinsLaitAnneePasse.Value
      End If
    End Sub

    Private Sub txtNum_OvinsViandeAnneePasse_Validated(sender As Object, e As EventArgs) Handles txtNum_OvinsViandeAnneePasse.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.OvinsViandeNesAnneePassee <> Me.txtNum_OvinsViandeAnneePasse.Value Then
        lCota.OvinsViandeNesAnneePassee = Me.txtNum_OvinsViandeAnneePasse.Value
      End If
    End Sub

    Private Sub txtNum_CaprinsLaitAnneePasse_Validated(sender As Object, e As EventArgs) Handles txtNum_CaprinsLaitAnneePasse.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.CaprinsLaitNesAnneePassee <> Me.txtNum_CaprinsLaitAnneePasse.Value Then
        lCota.CaprinsLaitNesAnneePassee = Me.txtNum_CaprinsLaitAnneePasse.Value
      End If
    End Sub

    Private Sub txtNum_CaprinsViandeAnneePasse_Validated(sender As Object, e As EventArgs) Handles txtNum_CaprinsViandeAnneePasse.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.CaprinsViandeNesAnneePassee <> Me.txtNum_CaprinsViandeAnneePasse.Value Then
        lCota.CaprinsViandeNesAnneePassee = Me.txtNum_CaprinsViandeAnneePasse.Value
      End If
    End Sub

    ''' <summary>
    ''' The "Engraisse" boxes write to the EngraissesAnneePassee properties.
    ''' </summary>
    Private Sub txtNum_OvinsEngraisse_Validated(sender As Object, e As EventArgs) Handles txtNum_OvinsEngraisse.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.OvinsEngraissesAnneePassee <> Me.txtNum_OvinsEngraisse.Value Then
        lCota.OvinsEngraissesAnneePassee = Me.txtNum_OvinsEngraisse.Value
      End If
    End Sub

    ''' <summary>
    ''' Same pattern as the other handlers, applied to fattened goats.
    ''' </summary>
    Private Sub txtNum_CaprinsEngraisse_Validated(sender As Object, e As EventArgs) Handles txtNum_CaprinsEngraisse.Validated
      Dim lCota As Facturation.Objets.Cotisation = dBindCotisation.Current
      If lCota.CaprinsEngraissesAnneePassee <> Me.txtNum_CaprinsEngraisse.Value Then
        lCota.CaprinsEngraissesAnneePassee = Me.txtNum_CaprinsEngraisse.Value
      End If
    End Sub

#End Region

#Region " Facturation bouclage naissance bovin "

    ''' <summary>
    ''' Sets up the birth tag section. The N10 subtotal and overall total boxes are always
    ''' read-only. The HDX, FDX and N98 boxes and the reload button are editable only until the
    ''' contribution is validated.
    ''' </summary>
    Private Sub MajAffiche_FacturationBouclesNaisBovin()

      If _Cotisation Is Nothing OrElse _Article Is Nothing Then Exit Sub

      Me.txtNbFactBouclesN10_BNAI.TextEnabled = False
      Me.txtNbFactBouclesN10HDX_BNAI.TextEnabled = Not _Cotisation.CotisationValidee
      Me.txtNbFactBouclesN10FDX_BNAI.TextEnabled = Not _Cotisation.CotisationValidee
      Me.txtNbFactBouclesN98_BNAI.TextEnabled = Not _Cotisation.CotisationValidee
      Me.txtNbFactBoucles_BNAI.TextEnabled = False
      Me.btnReloadFacturationBouclesNaisBovin.Enabled = Not _Cotisation.CotisationValidee

      ' Campagne - 1 selects the previous campaign, the same range the reload handler queries, so
      ' the title matches the loaded counts. ToShortDateString formats the dates in the current
      ' culture.
      Me.lblTitFacturationBouclesNaisBovin.Text = "Facturation boucles N98/N10 - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString, (_Cotisation.Campagne - 1).DernierJour.ToShortDateString)

    End Sub

    ''' <summary>
    ''' Loads three tag lists for the herd over the previous campaign: conventional, and two
    ''' electronic kinds. It stores their sizes and sets the invoicing flag from their total.
    ''' </summary>
    Private Sub btnReloadFacturationBouclesNaisBovin_Click(sender As Object, e As EventArgs) Handles btnReloadFacturationBouclesNaisBovin.Click
      If _Cotisation Is Nothing OrElse _Cotisation.NumeroTiers Is Nothing Then Exit Sub

      Dim lDateDebutN98 As Date = (_Cotisation.Campagne - 1).PremierJour
      Dim lDateFinN98 As Date = (_Cotisation.Campagne - 1).DernierJour
      Dim lIdCheptel As New IdentifiantCheptel(_Cotisation.NumeroTiers)

      ' All three queries pass the same code "4". Conventional tags come from LoadConv, and
      ' electronic tags come from LoadElec with "HDX" or "FDX" as an extra filter.
      Dim lListeBouclesN98Conv As BoucleBovinCollection = BoucleBovinCollection.LoadConv(lIdCheptel, lDateDebutN98, lDateFinN98, "4")
      Dim lListeBouclesN10HDX As BoucleBovinCollection = BoucleBovinCollection.LoadElec(lIdCheptel, lDateDebutN98, lDateFinN98, "4", "HDX")
      Dim lListeBouclesN10FDX As BoucleBovinCollection = BoucleBovinCollection.LoadElec(lIdCheptel, lDateDebutN98, lDateFinN98, "4", "FDX")

      ' A Nothing collection counts as 0. CShort raises an OverflowException if a list holds more
      ' than 32,767 tags.
      _Cotisation.NombreBouclesN98 = If(lListeBouclesN98Conv IsNot Nothing, CShort(lListeBouclesN98Conv.Count), 0S)
      _Cotisation.NombreBouclesN10Hdx = If(lListeBouclesN10HDX IsNot Nothing, CShort(lListeBouclesN10HDX.Count), 0S)
      _Cotisation.NombreBouclesN10Fdx = If(lListeBouclesN10FDX IsNot Nothing, CShort(lListeBouclesN10FDX.Count), 0S)

      ' NombreBouclesNaissanceBovins is read after the three counts are set. The flag is
      ' overwritten on every reload, unlike the crate flag, so a manual choice is replaced.
      _Cotisation.AvecFactBouclesNaissanceBovins = (_Cotisation.NombreBouclesNaissanceBovins <> 0)

      Me.dBindCotisation.ResetCurrentItem()

    End Sub

#End Region

#Region " Facturation bouclage N98 "

    ''' <summary>
    ''' The N98 box and its reload button are editable only until validation; the title shows the
    ''' previous campaign's range.
    ''' </summary>
    Private Sub MajAffiche_FacturationBouclesN98()

      If _Cotisation Is Nothing OrElse _Article Is Nothing Then Exit Sub

      Me.txtNbFactBouclesN98_BN98.TextEnabled = Not _Cotisation.CotisationValidee
      Me.btnReloadFacturationBouclesN98.Enabled = Not _Cotisation.CotisationValidee

      Me.lblTitFacturationBouclesN98.Text = "Facturation boucles N98 - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString, (_Cotisation.Campagne - 1).DernierJour.ToShortDateString)

    End Sub

    ''' <summary>
    ''' Like the birth tag reload, but only the conventional "4" list is loaded. The N10 counts are
    ''' left untouched.
    ''' </summary>
    Private Sub btnReloadFacturationBouclesN98_Click(sender As Object, e As EventArgs) Handles btnReloadFacturationBouclesN98.Click
      If _Cotisation Is Nothing OrElse _Cotisation.NumeroTiers Is Nothing Then Exit Sub

      Dim lDateDebutN98 As Date = (_Cotisation.Campagne - 1).PremierJour
      Dim lDateFinN98 As Date = (_Cotisation.Campagne - 1).DernierJour
      Dim lIdCheptel As New IdentifiantCheptel(_Cotisation.NumeroTiers)

      Dim lListeBouclesN98Conv As BoucleBovinCollection = BoucleBovinCollection.LoadConv(lIdCheptel, lDateDebutN98, lDateFinN98, "4")

      _Cotisation.NombreBouclesN98 = If(lListeBouclesN98Conv IsNot Nothing, CShort(lListeBouclesN98Conv.Count), 0S)
      ' On this path the flag depends on the N98 count alone.
      _Cotisation.AvecFactBouclesN98 = (_Cotisation.NombreBouclesN98 <> 0)

      Me.dBindCotisation.ResetCurrentItem()

    End Sub

#End Region

#Region " Facturation bouclage N10 "

    ''' <summary>
    ''' Adapts the N10 section to the article's CodeModeDecompte. "BN10" shows both protocol boxes,
    ''' and its total box is editable before validation. "N10H" and "N10F" show only their own box
    ''' and lock the total. Any other code changes nothing, so the controls keep their earlier
    ''' state.
    ''' </summary>
    Private Sub MajAffiche_FacturationBouclesN10()
      If _Cotisation Is Nothing OrElse _Article Is Nothing Then Exit Sub

      Select Case _Article.CodeModeDecompte

        Case "BN10"
          Me.txtNbFactBouclesN10HDX_BN10.Visible = True
          Me.txtNbFactBouclesN10HDX_BN10.TextEnabled = Not _Cotisation.CotisationValidee
          Me.txtNbFactBouclesN10FDX_BN10.Visible = True
          Me.txtNbFactBouclesN10FDX_BN10.TextEnabled = Not _Cotisation.CotisationValidee
          Me.txtNbFactBouclesN10_BN10.TextEnabled = Not _Cotisation.CotisationValidee
          Me.btnReloadFacturationN10.Enabled = Not _Cotisation.CotisationValidee

          Me.lblTitFacturationBoucleN10.Text = "Facturation boucles N10 - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString, (_Cotisation.Campagne - 1).DernierJour.ToShortDateString)
        Case "N10H"
          Me.txtNbFactBouclesN10HDX_BN10.Visible = True
          Me.txtNbFactBouclesN10HDX_BN10.TextEnabled = Not _Cotisation.CotisationValidee
          Me.txtNbFactBouclesN10FDX_BN10.Visible = False
          Me.txtNbFactBouclesN10_BN10.TextEnabled = False
          Me.btnReloadFacturationN10.Enabled = Not _Cotisation.CotisationValidee

          Me.lblTitFacturationBoucleN10.Text = "Facturation boucles N10 HDX - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString, (_Cotisation.Campagne - 1).DernierJour.ToShortDateString)
        Case "N10F"
          Me.txtNbFactBouclesN10HDX_BN10.Visible = False
          Me.txtNbFactBouclesN10FDX_BN10.Visible = True
          Me.txtNbFactBouclesN10FDX_BN10.TextEnabled = Not _Cotisation.CotisationValidee
          Me.txtNbFactBouclesN10_BN10.TextEnabled = False
          Me.btnReloadFacturationN10.Enabled = Not _Cotisation.CotisationValidee

          Me.lblTitFacturationBoucleN10.Text = "Facturation boucles N10 FDX - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString, (_Cotisation.Campagne - 1).DernierJour.ToShortDateString)

        Case Else

      End Select

    End Sub

    ''' <summary>
    ''' Loads both electronic lists whatever the article's mode, so in "N10H" mode the hidden FDX
    ''' count is still refreshed.
    ''' </summary>
    Private Sub btnReloadFacturationN10_Click(sender As Object, e As EventArgs) Handles btnReloadFacturationN10.Click

      If _Cotisation Is Nothing OrElse _Cotisation.NumeroTiers Is Nothing Then Exit Sub

      Dim lDateDebutN10 As Date = (_Cotisation.Campagne - 1).PremierJour
      Dim lDateFinN10 As Date = (_Cotisation.Campagne - 1).DernierJour
      Dim lIdCheptel As New IdentifiantCheptel(_Cotisation.NumeroTiers)

      Dim lListeBouclesN10HDX As BoucleBovinCollection = BoucleBovinCollection.LoadElec(lIdCheptel, lDateDebutN10, lDateFinN10, "4", "HDX")
      Dim lListeBouclesN10FDX As BoucleBovinCollection = BoucleBovinCollection.LoadElec(lIdCheptel, lDateDebutN10, lDateFinN10, "4", "FDX")

      _Cotisation.NombreBouclesN10Hdx = If(lListeBouclesN10HDX IsNot Nothing, CShort(lListeBouclesN10HDX.Count), 0S)
      _Cotisation.NombreBouclesN10Fdx = If(lListeBouclesN10FDX IsNot Nothing, CShort(lListeBouclesN10FDX.Count), 0S)

      ' The flag follows NombreBouclesN10 as computed by the contribution from the HDX and FDX
      ' counts just set.
      _Cotisation.AvecFactBouclesN10 = (_Cotisation.NombreBouclesN10 <> 0)

      Me.dBindCotisation.ResetCurrentItem()

    End Sub

#End Region

#Region " Facturation boucles R2 (Conv + elec) "

    ''' <summary>
    ''' In the R2 section the electronic subtotal and the overall total are read-only. The HDX, FDX
    ''' and conventional boxes and the reload button are editable only until validation.
    ''' </summary>
    Private Sub MajAffiche_FacturationBouclesR2()

      If _Cotisation Is Nothing OrElse _Article Is Nothing Then Exit Sub

      Me.txtNbFactBouclesR2Elec_BREB.TextEnabled = False
      Me.txtNbFactBouclesR2HDX_BREB.TextEnabled = Not _Cotisation.CotisationValidee
      Me.txtNbFactBouclesR2FDX_BREB.TextEnabled = Not _Cotisation.CotisationValidee
      Me.txtNbFactBouclesR2Conv_BREB.TextEnabled = Not _Cotisation.CotisationValidee
      Me.txtNbFactBouclesR2_BREB.TextEnabled = False
      Me.btnReloadFacturationR2.Enabled = Not _Cotisation.CotisationValidee

      Me.lblTitFacturationBouclesR2.Text = "Facturation boucles R2 (Conv. + Elec.) - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString, (_Cotisation.Campagne - 1).DernierJour.ToShortDateString)

    End Sub

    ''' <summary>
    ''' Same three-list reload as the birth tags, but with code "8" and the R2 count properties.
    ''' </summary>
    Private Sub btnReloadFacturationR2_Click(sender As Object, e As EventArgs) Handles btnReloadFacturationR2.Click
      If _Cotisation Is Nothing OrElse _Cotisation.NumeroTiers Is Nothing Then Exit Sub

      Dim lDateDebutR2 As Date = (_Cotisation.Campagne - 1).PremierJour
      Dim lDateFinR2 As Date = (_Cotisation.Campagne - 1).DernierJour
      Dim lIdCheptel As New IdentifiantCheptel(_Cotisation.NumeroTiers)

      Dim lListeBouclesR2Conv As BoucleBovinCollection = BoucleBovinCollection.LoadConv(lIdCheptel, lDateDebutR2, lDateFinR2, "8")
      Dim lListeBouclesR2HDX As BoucleBovinCollection = BoucleBovinCollection.LoadElec(lIdCheptel, lDateDebutR2, lDateFinR2, "8", "HDX")
      Dim lListeBouclesR2FDX As BoucleBovinCollection = BoucleBovinCollection.LoadElec(lIdCheptel, lDateDebutR2, lDateFinR2, "8", "FDX")

      _Cotisation.NombreBouclesR2Conv = If(lListeBouclesR2Conv IsNot Nothing, CShort(lListeBouclesR2Conv.Count), 0S)
      _Cotisation.NombreBouclesR2Hdx = If(lListeBouclesR2HDX IsNot Nothing, CShort(lListeBouclesR2HDX.Count), 0S)
      _Cotisation.NombreBouclesR2Fdx = If(lListeBouclesR2FDX IsNot Nothing, CShort(lListeBouclesR2FDX.Count), 0S)

      ' NombreBouclesR2 is read after all three R2 counts have been set.
      _Cotisation.AvecFactBouclesR2 = (_Cotisation.NombreBouclesR2 <> 0)
      Me.dBindCotisation.ResetCurrentItem()

    End Sub

    ''' <summary>
    ''' The conventional-only R2 section follows the same editability rule and date title.
    ''' </summary>
    Private Sub MajAffiche_FacturationBouclesR2Conv()

      If _Cotisation Is Nothing OrElse _Article Is Nothing Then Exit Sub

      Me.txtNbFactBouclesR2Conv_BR2C.TextEnabled = Not _Cotisation.CotisationValidee
      Me.btnReloadFacturationR2Conv.Enabled = Not _Cotisation.CotisationValidee

      Me.lblTitFacturationBouclesR2Conv.Text = "Facturation boucles R2 conv. - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString, (_Cotisation.Campagne - 1).DernierJour.ToShortDateString)

    End Sub

    ''' <summary>
    ''' Refreshes only the conventional "8" count. The R2 HDX and FDX counts keep their previous
    ''' values.
    ''' </summary>
    Private Sub btnReloadFacturationR2Conv_Click(sender As Object, e As EventArgs) Handles btnReloadFacturationR2Conv.Click
      If _Cotisation Is Nothing OrElse _Cotisation.NumeroTiers Is Nothing Then Exit Sub

      Dim lDateDebutR2 As Date = (_Cotisation.Campagne - 1).PremierJour
      Dim lDateFinR2 As Date = (_Cotisation.Campagne - 1).DernierJour
      Dim lIdCheptel As New IdentifiantCheptel(_Cotisation.NumeroTiers)

      Dim lListeBouclesR2Conv As BoucleBovinCollection = BoucleBovinCollection.LoadConv(lIdCheptel, lDateDebutR2, lDateFinR2, "8")

      _Cotisation.NombreBouclesR2Conv = If(lListeBouclesR2Conv IsNot Nothing, CShort(lListeBouclesR2Conv.Count), 0S)

      ' The flag depends on the conventional R2 count alone, and the binding refresh that follows
      ' displays it.
      _Cotisation.AvecFactBouclesR2Conv = (_Cotisation.NombreBouclesR2Conv <> 0)
      Me.dBindCotisation.ResetCurrentItem()
    End Sub

#End Region

  End Class
End Namespace
