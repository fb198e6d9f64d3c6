' Declares the private types that describe the form's billing entries and panels, and runs the R2
' electronic tag billing panel. MajAffiche_FacturationBouclesR2Elec sets which HDX and FDX fields
' appear, whether they can be edited and the panel title, based on the article's counting-mode
' code and on whether the cotisation is validated. The reload button counts the tags again for the
' campaign before _Cotisation.Campagne and writes the counts into _Cotisation, then refreshes
' dBindCotisation so the form shows them. Dispose detaches the _Cotisation handlers before it
' releases components.
Imports System.ComponentModel
Imports Lordaren.Facturation.Objets
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Winforms.Krypton.Controls
Imports ComponentFactory.Krypton.Toolkit
Imports Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
Partial Public NotInheritable Class MajCotisation
  Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
  Implements IMajCotisationForm

#Region " Variables membres "
#End Region

#Region " Types "
  ''' <summary>
  ''' Holds the description of one entry: its counting-mode code, its list item kind, its label, its
  ''' flags and the panel that displays it.
  ''' </summary>
  Private Structure ItemInfo
    Public CodeModeDecompte As String
    Public Type As ListItemType
    Public Description As String
    Public AvecTarif As Boolean
    Public DisableFacturer As Boolean
    Public TypePanel As PanelType
    Public EstCVO As Boolean
  End Structure

  ''' <summary>
  ''' The members have no explicit values, so they take sequential integers from zero. Inserting a
  ''' member in the middle shifts the value of every member after it.
  ''' </summary>
  Private Enum ListItemType
    AdresseTiers
    Annulation
    Editions
    LB_NombreBovins
    LB_NombreBovinsHCL
    LB_NombreBovinsCL
    LB_NombreBovinsGdsPartAsda
    LB_NombreBovinsGdsPartGds
    LB_NombreBovinsGdsPartFdsea
    LB_NombreBovinsGdsPartCaisseSolidarite
    LB_ForPartAsda
    LB_ForPartGds
    LB_ForPartFdsea
    LB_ForPartCaisseSolidarite
    LB_ForPartEde
    LB_NombreBovinsRemiseNotifElec
    RemiseExceptionnelle
    RemboursementStockN98
    CvoBovins
    LB_ForIpg
    ForfaitElevageOC
    CvoForfaitOC
    CvoOvins
    CvoCaprins
    SQ_NombreBovins
    SQ_NombreBovinsRemiseNotifElec
    ForfaitNotifElectronique
    CotisationCPB
    NaissancesCPB
    SQ_ForIpg
    SQ_ForPartAsda
    SQ_ForPartGds
    SQ_ForPartFdsea
    SQ_ForPartCaisseSolidarite
    DocCircOC
    ForfaitElevageBovin
    ForfaitElevageBovinGDS
    ForfaitElevageVolaille
    CvoVolaille
    LB_NombreBovinsGdsPartCaisseSolidarite2
    SQ_NombreBovinsGdsPartAsda
    SQ_NombreBovinsGdsPartGds
    SQ_NombreBovinsGdsPartFdsea
    SQ_NombreBovinsGdsPartCaisseSolidarite
    SQ_NombreBovinsGdsPartCaisseSolidarite2
    SQ_NombreBovinsGdsPartGdsAsdaRecherche
    SQ_NombreBovinsGdsPartFMSE
    SQ_NombreBovinsGdsPartCaisseCoupDur
    ForfaitElevageOcGds
    OC_PartGds
    OC_PartFmse
    CvoForfait_2015
    SQ_NombreBovinsGdsPartAsdaVerte
    SQ_NombreBovinsGdsPartAsdaJaune
    SQ_NombreBovinsGdsPartAsdaVerteJaune
    VolailleCaisseCoupDur
    FactMouvements
    FactBouclesNaisBovin
    FactBouclesN98
    FactBouclesN10
    FactBouclesN10Hdx
    FactBouclesN10Fdx
    FactBouclesR2
    FactBouclesR2Conv
    FactBouclesR2Elec
    FactBouclesR2Hdx
    FactBouclesR2Fdx
    CieOvinsReproducteurs
    CieOvinsEngraisses
    CieCaprinsReproducteurs
    CieCaprinsEngraisses
  End Enum

  ''' <summary>
  ''' NonDefini is the first member, so it has the value zero. A PanelType field that has never been
  ''' set, such as one in a new ItemInfo, therefore reads as NonDefini.
  ''' </summary>
  Private Enum PanelType
    NonDefini
    LivreBovins
    StatNotifs
    Remise
    AdresseTiers
    RemboursementStockN98
    CvoBovins
    ForfaitElevageOC
    CvoOvins
    CvoCaprins
    CvoForfaitOC
    SuiviAPCA
    ForfaitNotifElectronique
    CotisationCPB
    NaissancesCPB
    Editions
    DocCirOC
    ForfaitElevageBovins
    ForfaitElevageVolailles
    CvoVolailles
    FactBouclesNaisBovin
    FactBouclesN98
    FactBouclesN10
    FactBouclesR2
    FactBouclesR2Conv
    FactBouclesR2Elec
    Annulation
    RecensementOC
    CvoForfait_2015
    CaisseCoupDurVolailles
  End Enum

#End Region

#Region " Méthodes "
  ''' <summary>
  ''' Does nothing unless both _Cotisation and _Article are set. A counting-mode code other than the
  ''' three below leaves the controls as they are. In every handled case the fields stay editable
  ''' only while the cotisation is not validated.
  ''' </summary>
  Private Sub MajAffiche_FacturationBouclesR2Elec()
    If _Cotisation IsNot Nothing AndAlso _Article IsNot Nothing Then
      Select Case _Article.CodeModeDecompte
        ' Shows both the HDX and FDX boxes. The R2 Elec total box can also be edited in this mode.
        Case "BR2E"
          txtNbFactBouclesR2HDX_BR2E.Visible = True
          txtNbFactBouclesR2HDX_BR2E.TextEnabled = Not _Cotisation.CotisationValidee
          txtNbFactBouclesR2FDX_BR2E.Visible = True
          txtNbFactBouclesR2FDX_BR2E.TextEnabled = Not _Cotisation.CotisationValidee
          txtNbFactBouclesR2Elec_BR2E.TextEnabled = Not _Cotisation.CotisationValidee
          btnReloadFacturationR2Elec.Enabled = Not _Cotisation.CotisationValidee
          ' The title shows the first and last day of the previous campaign, which is the same
          ' range the reload button queries.
          lblTitFacturationBouclesR2Elec.Text = "Facturation boucles R2 Elec. - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString(),
                                                                                                        (_Cotisation.Campagne - 1).DernierJour.ToShortDateString())
        ' Shows only the HDX box. The R2 Elec total box is locked in this mode whatever the
        ' validation state.
        Case "R2EH"
          txtNbFactBouclesR2HDX_BR2E.Visible = True
          txtNbFactBouclesR2HDX_BR2E.TextEnabled = Not _Cotisation.CotisationValidee
          txtNbFactBouclesR2FDX_BR2E.Visible = False
          txtNbFactBouclesR2Elec_BR2E.TextEnabled = False
          btnReloadFacturationR2Elec.Enabled = Not _Cotisation.CotisationValidee
          lblTitFacturationBouclesR2Elec.Text = "Facturation boucles R2 HDX - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString(),
                                                                                                        (_Cotisation.Campagne - 1).DernierJour.ToShortDateString())
        ' Mirrors R2EH: only the FDX box is shown, and the total box stays locked.
        Case "R2EF"
          txtNbFactBouclesR2HDX_BR2E.Visible = False
          txtNbFactBouclesR2FDX_BR2E.Visible = True
          txtNbFactBouclesR2FDX_BR2E.TextEnabled = Not _Cotisation.CotisationValidee
          txtNbFactBouclesR2Elec_BR2E.TextEnabled = False
          btnReloadFacturationR2Elec.Enabled = Not _Cotisation.CotisationValidee
          lblTitFacturationBouclesR2Elec.Text = "Facturation boucles R2 FDX - {0} au {1}".ToFormatInvariant((_Cotisation.Campagne - 1).PremierJour.ToShortDateString(),
                                                                                                        (_Cotisation.Campagne - 1).DernierJour.ToShortDateString())
      End Select
    End If
  End Sub

  ''' <summary>
  ''' Needs NumeroTiers to build the herd identifier. Without it the click changes nothing.
  ''' </summary>
  Private Sub btnReloadFacturationR2Elec_Click(sender As Object, e As EventArgs) Handles btnReloadFacturationR2Elec.Click
    If _Cotisation IsNot Nothing AndAlso _Cotisation.NumeroTiers IsNot Nothing Then
      Dim PremierJour = (_Cotisation.Campagne - 1).PremierJour
      Dim DernierJour = (_Cotisation.Campagne - 1).DernierJour
      Dim Identifiant = New Lordaren.Elevage.Objets.Belterex.IdentifiantCheptel(_Cotisation.NumeroTiers)
      ' Runs two separate loads that differ only in their last argument, one for HDX and one for
      ' FDX, both over the same date range.
      Dim caHdx = Lordaren.Elevage.Objets.Belterex.BoucleBovinCollection.LoadElec(Identifiant, PremierJour, DernierJour, "8", "HDX")
      Dim caFdx = Lordaren.Elevage.Objets.Belterex.BoucleBovinCollection.LoadElec(Identifiant, PremierJour, DernierJour, "8", "FDX")
      ' A load that returns Nothing counts as zero. CShort raises an OverflowException if a
      ' collection holds more than 32767 items.
      _Cotisation.NombreBouclesR2Hdx = If(caHdx Is Nothing, 0, CShort(caHdx.Count))
      _Cotisation.NombreBouclesR2Fdx = If(caFdx Is Nothing, 0, CShort(caFdx.Count))
      ' The flag is set after both counts are written, and it is true whenever NombreBouclesR2Elec
      ' is non-zero.
      _Cotisation.AvecFactBouclesR2Elec = _Cotisation.NombreBouclesR2Elec <> 0
      ' The counts were written straight to the object, so the binding source has to reset its
      ' current item for the bound controls to show them.
      dBindCotisation.ResetCurrentItem()
    End If
  End Sub

  ''' <summary>
  ''' The _Disposed guard makes any repeated call do nothing. The handlers are removed only on an
  ''' explicit dispose, not when the finalizer runs.
  ''' </summary>
  Protected Overrides Sub Dispose(disposing As Boolean)
    If Not _Disposed Then
      If disposing Then
        RemoveHandler _Cotisation.DataStateChanged, AddressOf _Cotisation_DataStateChanged
        RemoveHandler _Cotisation.PropertyChanged, AddressOf _Cotisation_PropertyChanged
        components?.Dispose()
      End If
      ' The flag is set before the base call, so a re-entrant call coming from the base disposal
      ' is ignored.
      _Disposed = True
      MyBase.Dispose(disposing)
    End If
  End Sub

#End Region

End Class
End Namespace
