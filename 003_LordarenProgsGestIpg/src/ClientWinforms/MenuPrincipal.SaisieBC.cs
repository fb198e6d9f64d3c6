/*
 * Each handler opens a MajCommande form filled with the services of one menu entry. Every handler
 * takes the same path. It resolves the organisations through Organisme.GetOrganisme and checks
 * each required Prestation code with PrestationExists, returning silently when any check fails. It
 * then fetches the Prestation objects and loads a new MajCommandeInitDictionary with Annee ranges
 * in ascending order, each range mapped to one prestation. Some ranges are added only when
 * CurrentUser.IsGallebexCalnovel is true. The dictionary and the shared _factureUIWorker field are
 * passed to a MajCommande, which is shown centred as an MDI child of this form.
 */
#nullable disable
using System;
using Microsoft.Extensions.DependencyInjection;

using GallaTor;
using GallaTor.Objets.References;
using Lordaren.InterServices.Objets;
using Lordaren.Elevage;
using Lordaren.Facturation.Winforms.Krypton.Forms.Commandes;
using Lordaren.Facturation.Objets;
using Lordaren.Facturation.UIWorkers;
using static Lordaren.Elevage.DalteRioGlobals;
using static Lordaren.Elevage.QuareliaGlobals;
using static Lordaren.Elevage.FenbeLorGlobals;
using static Lordaren.Elevage.GaldeNiaGlobals;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
  /// <summary>
  ///   Facturation > Gestion de matériel
  /// </summary>
  partial class MenuPrincipal
  {
    #region Facturation > Gestion de matériel > Saisie des bons de commande
    /// <summary>
    /// Checks APTECHPORC on the 67 organisation and GTE_PORCS on Cara and Caia. All three checks
    /// run before any GetPrestation call. If any organisation lacks its code, the handler ends with
    /// no form and no message.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech_Click(object sender, EventArgs e)
    {
      Organisme org67 = Organisme.GetOrganisme(ServiceElevage67);
      Organisme orgCara = Organisme.GetOrganisme(ServiceElevageCara);
      Organisme orgCaia = Organisme.GetOrganisme(ServiceElevageCaia);
      if (!Prestation.PrestationExists(org67, "APTECHPORC"))
        return;
      if (!Prestation.PrestationExists(orgCara, "GTE_PORCS"))
        return;
      if (!Prestation.PrestationExists(orgCaia, "GTE_PORCS"))
        return;
      // Each fetch asks for a code that the checks above have just confirmed for that same
      // organisation.
      Prestation prest67 = Prestation.GetPrestation(org67, "APTECHPORC");
      Prestation prestCara = Prestation.GetPrestation(orgCara, "GTE_PORCS");
      Prestation prestCaia = Prestation.GetPrestation(orgCaia, "GTE_PORCS");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      // Only users flagged IsGallebexCalnovel get the oldest range. Other users see a dictionary
      // that starts at 2012.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2009), new Annee(2011), prest67);
      // Worked trace: a user without the flag gets Annee 2012–2015 mapped to the Cara prestation
      // and 2016–2017 to the Caia one. A flagged user also gets 2009–2011 for the 67 prestation,
      // added first.
      dico.Fill(new Annee(2012), new Annee(2015), prestCara);
      dico.Fill(new Annee(2016), new Annee(2017), prestCaia);
      // MdiParent makes the form a child window of this main menu. Every handler here passes the
      // same _factureUIWorker instance to its form.
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }

    /// <summary>
    /// Follows the same flow as Mnu_Fact_GestMat_SaisieBC_Porcins_AppuiTech_Click, but uses one
    /// code, PLAN_PORCS, across four organisations instead of three.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_Porcins_Plannings_Click(object sender, EventArgs e)
    {
      Organisme org67 = Organisme.GetOrganisme(ServiceElevage67);
      Organisme orgQuarelia = Organisme.GetOrganisme(ServiceElevageQuarelia);
      Organisme orgCara = Organisme.GetOrganisme(ServiceElevageCara);
      Organisme orgCaia = Organisme.GetOrganisme(ServiceElevageCaia);
      // The form opens only if all four organisations define PLAN_PORCS. The check still covers
      // the two organisations whose ranges are loaded only for IsGallebexCalnovel users.
      if (!Prestation.PrestationExists(org67, "PLAN_PORCS"))
        return;
      if (!Prestation.PrestationExists(orgQuarelia, "PLAN_PORCS"))
        return;
      if (!Prestation.PrestationExists(orgCara, "PLAN_PORCS"))
        return;
      if (!Prestation.PrestationExists(orgCaia, "PLAN_PORCS"))
        return;
      Prestation prest67 = Prestation.GetPrestation(org67, "PLAN_PORCS");
      Prestation prestQuarelia = Prestation.GetPrestation(orgQuarelia, "PLAN_PORCS");
      Prestation prestCara = Prestation.GetPrestation(orgCara, "PLAN_PORCS");
      Prestation prestCaia = Prestation.GetPrestation(orgCaia, "PLAN_PORCS");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      // Flagged-user trace: 2009–2010 maps to prest67, 2012 to prestQuarelia, 2013–2015 to
      // prestCara and 2016–2017 to prestCaia. Without the flag, the dictionary starts at 2013.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2009), new Annee(2010), prest67);
      // The start and end Annee are equal, so this range holds the single value 2012.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2012), new Annee(2012), prestQuarelia);
      dico.Fill(new Annee(2013), new Annee(2015), prestCara);
      dico.Fill(new Annee(2016), new Annee(2017), prestCaia);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }

    /// <summary>
    /// Only Cara and Caia are checked for SANGLIERS. None of the ranges depends on
    /// IsGallebexCalnovel, so every user gets the same three entries.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_Porcins_Sangliers_Click(object sender, EventArgs e)
    {
      Organisme orgCara = Organisme.GetOrganisme(ServiceElevageCara);
      Organisme orgCaia = Organisme.GetOrganisme(ServiceElevageCaia);
      if (!Prestation.PrestationExists(orgCara, "SANGLIERS"))
        return;
      if (!Prestation.PrestationExists(orgCaia, "SANGLIERS"))
        return;
      Prestation prestCara = Prestation.GetPrestation(orgCara, "SANGLIERS");
      Prestation prestCaia = Prestation.GetPrestation(orgCaia, "SANGLIERS");
      // MATSAN is read from orgCaia, the same organisation as prestCaia, under a different code.
      Prestation prestAgab = Prestation.GetPrestation(orgCaia, "MATSAN");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      dico.Fill(new Annee(2014), new Annee(2015), prestCara);
      dico.Fill(new Annee(2016), new Annee(2020), prestCaia);
      // This Fill overload takes one Annee and no end value. It is called last, after the
      // 2016–2020 range.
      dico.Fill(new Annee(2021), prestAgab);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }

    /// <summary>
    /// Uses the single code ANA_FOUR in all four organisations. The form opens only when each
    /// organisation has it.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_AnalyseFourrage_Click(object sender, EventArgs e)
    {
      Organisme org67 = Organisme.GetOrganisme(ServiceElevage67);
      Organisme orgQuarelia = Organisme.GetOrganisme(ServiceElevageQuarelia);
      Organisme orgCara = Organisme.GetOrganisme(ServiceElevageCara);
      Organisme orgCaia = Organisme.GetOrganisme(ServiceElevageCaia);
      if (!Prestation.PrestationExists(org67, "ANA_FOUR"))
        return;
      if (!Prestation.PrestationExists(orgQuarelia, "ANA_FOUR"))
        return;
      if (!Prestation.PrestationExists(orgCara, "ANA_FOUR"))
        return;
      if (!Prestation.PrestationExists(orgCaia, "ANA_FOUR"))
        return;
      Prestation prest67 = Prestation.GetPrestation(org67, "ANA_FOUR");
      Prestation prestQuarelia = Prestation.GetPrestation(orgQuarelia, "ANA_FOUR");
      Prestation prestCara = Prestation.GetPrestation(orgCara, "ANA_FOUR");
      Prestation prestCaia = Prestation.GetPrestation(orgCaia, "ANA_FOUR");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      // Both older ranges are skipped for users who are not IsGallebexCalnovel, so their dictionary
      // starts at 2013.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2007), new Annee(2011), prest67);
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2012), new Annee(2012), prestQuarelia);
      // A user without the flag ends up with two entries: 2013–2015 mapped to Cara and 2016–2018
      // mapped to Caia.
      dico.Fill(new Annee(2013), new Annee(2015), prestCara);
      dico.Fill(new Annee(2016), new Annee(2018), prestCaia);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }

    /// <summary>
    /// Uses the CONT_MAT code in the same four-organisation pattern. Flagged users get 2007–2009
    /// for 67 and 2010–2012 for Quarelia ahead of the ranges shared by everyone.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_ControleMAT_Click(object sender, EventArgs e)
    {
      Organisme org67 = Organisme.GetOrganisme(ServiceElevage67);
      Organisme orgQuarelia = Organisme.GetOrganisme(ServiceElevageQuarelia);
      Organisme orgCara = Organisme.GetOrganisme(ServiceElevageCara);
      Organisme orgCaia = Organisme.GetOrganisme(ServiceElevageCaia);
      if (!Prestation.PrestationExists(org67, "CONT_MAT"))
        return;
      if (!Prestation.PrestationExists(orgQuarelia, "CONT_MAT"))
        return;
      if (!Prestation.PrestationExists(orgCara, "CONT_MAT"))
        return;
      if (!Prestation.PrestationExists(orgCaia, "CONT_MAT"))
        return;
      Prestation prest67 = Prestation.GetPrestation(org67, "CONT_MAT");
      Prestation prestQuarelia = Prestation.GetPrestation(orgQuarelia, "CONT_MAT");
      Prestation prestCara = Prestation.GetPrestation(orgCara, "CONT_MAT");
      Prestation prestCaia = Prestation.GetPrestation(orgCaia, "CONT_MAT");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2007), new Annee(2009), prest67);
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2010), new Annee(2012), prestQuarelia);
      // These two ranges, 2013–2015 and 2016–2018, are loaded for every user regardless of the
      // flag.
      dico.Fill(new Annee(2013), new Annee(2015), prestCara);
      dico.Fill(new Annee(2016), new Annee(2018), prestCaia);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }
    #endregion

    #region Facturation > Gestion de matériel > Saisie des bons de commande > Contrôles laitiers

    /// <summary>
    /// Uses CONT_LAIT in four organisations. The last entry uses the single-Annee overload, unlike
    /// the fixed-end ranges before it.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_ControleLait_Bovins_Click(object sender, EventArgs e)
    {
      Organisme org67 = Organisme.GetOrganisme(ServiceElevage67);
      Organisme orgQuarelia = Organisme.GetOrganisme(ServiceElevageQuarelia);
      Organisme orgCara = Organisme.GetOrganisme(ServiceElevageCara);
      Organisme orgCaia = Organisme.GetOrganisme(ServiceElevageCaia);
      if (!Prestation.PrestationExists(org67, "CONT_LAIT"))
        return;
      if (!Prestation.PrestationExists(orgQuarelia, "CONT_LAIT"))
        return;
      if (!Prestation.PrestationExists(orgCara, "CONT_LAIT"))
        return;
      if (!Prestation.PrestationExists(orgCaia, "CONT_LAIT"))
        return;
      Prestation prest67 = Prestation.GetPrestation(org67, "CONT_LAIT");
      Prestation prestQuarelia = Prestation.GetPrestation(orgQuarelia, "CONT_LAIT");
      Prestation prestCara = Prestation.GetPrestation(orgCara, "CONT_LAIT");
      Prestation prestCaia = Prestation.GetPrestation(orgCaia, "CONT_LAIT");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      // Flagged-user trace: 2007–2008 maps to 67, 2009–2012 to Quarelia, 2013–2015 to Cara, and
      // Caia starts from 2016.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2007), new Annee(2008), prest67);
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2009), new Annee(2012), prestQuarelia);
      dico.Fill(new Annee(2013), new Annee(2015), prestCara);
      // Only a starting Annee of 2016 is given for the Caia prestation; no end value is passed.
      dico.Fill(new Annee(2016), prestCaia);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }

    /// <summary>
    /// Checks CHEVRES in Quarelia, Cara and Caia only. The 67 organisation is neither looked up nor
    /// checked here.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_ControleLait_Chevres_Click(object sender, EventArgs e)
    {
      Organisme orgQuarelia = Organisme.GetOrganisme(ServiceElevageQuarelia);
      Organisme orgCara = Organisme.GetOrganisme(ServiceElevageCara);
      Organisme orgCaia = Organisme.GetOrganisme(ServiceElevageCaia);
      if (!Prestation.PrestationExists(orgQuarelia, "CHEVRES"))
        return;
      if (!Prestation.PrestationExists(orgCara, "CHEVRES"))
        return;
      if (!Prestation.PrestationExists(orgCaia, "CHEVRES"))
        return;
      Prestation prestQuarelia = Prestation.GetPrestation(orgQuarelia, "CHEVRES");
      Prestation prestCara = Prestation.GetPrestation(orgCara, "CHEVRES");
      Prestation prestCaia = Prestation.GetPrestation(orgCaia, "CHEVRES");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      // The 2009–2012 range is loaded only for IsGallebexCalnovel users. Other users start at 2013.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2009), new Annee(2012), prestQuarelia);
      // These two ranges, 2013–2015 for Cara and 2016–2017 for Caia, are added for every user.
      dico.Fill(new Annee(2013), new Annee(2015), prestCara);
      dico.Fill(new Annee(2016), new Annee(2017), prestCaia);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }

    /// <summary>
    /// The three organisations are resolved in the order Quarelia, Cara, Caia and held in org67,
    /// orgQuarelia and orgCara. Every later check and fetch follows the organisation actually
    /// passed, not the variable's name.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_ControleLait_Autres_Click(object sender, EventArgs e)
    {
      Organisme org67 = Organisme.GetOrganisme(ServiceElevageQuarelia);
      Organisme orgQuarelia = Organisme.GetOrganisme(ServiceElevageCara);
      Organisme orgCara = Organisme.GetOrganisme(ServiceElevageCaia);
      if (!Prestation.PrestationExists(org67, "BON_REALIS"))
        return;
      if (!Prestation.PrestationExists(orgQuarelia, "BON_REALIS"))
        return;
      if (!Prestation.PrestationExists(orgCara, "BON_REALIS"))
        return;
      // prest67 belongs to the Quarelia organisation, because org67 holds ServiceElevageQuarelia.
      Prestation prest67 = Prestation.GetPrestation(org67, "BON_REALIS");
      // prestCara comes from the Cara organisation held in orgQuarelia. Likewise, prestCaia comes
      // from the Caia organisation held in orgCara.
      Prestation prestCara = Prestation.GetPrestation(orgQuarelia, "BON_REALIS");
      Prestation prestCaia = Prestation.GetPrestation(orgCara, "BON_REALIS");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      // The first organisation looked up, through org67, is the one loaded for 2010–2012, and only
      // for IsGallebexCalnovel users.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2010), new Annee(2012), prest67);
      // A user without the flag gets two entries: 2013–2015 from the Cara organisation and
      // 2016–2017 from the Caia organisation.
      dico.Fill(new Annee(2013), new Annee(2015), prestCara);
      dico.Fill(new Annee(2016), new Annee(2017), prestCaia);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }
    #endregion

    #region Facturation > Gestion de matériel > Saisie des bons de commande > ECB

    /// <summary>
    /// Each organisation is checked under its own code: COT_ECB on 67 and CPB_COT on Quarelia. The
    /// handler returns if either code is missing, even though neither prestation reaches the
    /// dictionary for unflagged users.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_ECB_Cotisation_Click(object sender, EventArgs e)
    {
      Organisme org67 = Organisme.GetOrganisme(ServiceElevage67);
      Organisme orgQuarelia = Organisme.GetOrganisme(ServiceElevageQuarelia);
      if (!Prestation.PrestationExists(org67, "COT_ECB"))
        return;
      if (!Prestation.PrestationExists(orgQuarelia, "CPB_COT"))
        return;
      Prestation prest67 = Prestation.GetPrestation(org67, "COT_ECB");
      Prestation prestQuarelia = Prestation.GetPrestation(orgQuarelia, "CPB_COT");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      // Both ranges depend on IsGallebexCalnovel. For any other user the dictionary stays empty,
      // but the form still opens.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2007), new Annee(2008), prest67);
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2009), new Annee(2009), prestQuarelia);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }

    /// <summary>
    /// Codes differ by organisation: ANA_ECB for 67 and ADN for Quarelia, Cara and Caia. A fifth
    /// prestation, ANA_ADN, is also read from Caia.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_ECB_AnalyseADN_Click(object sender, EventArgs e)
    {
      Organisme org67 = Organisme.GetOrganisme(ServiceElevage67);
      Organisme orgQuarelia = Organisme.GetOrganisme(ServiceElevageQuarelia);
      Organisme orgCara = Organisme.GetOrganisme(ServiceElevageCara);
      Organisme orgCaia = Organisme.GetOrganisme(ServiceElevageCaia);
      if (!Prestation.PrestationExists(org67, "ANA_ECB"))
        return;
      if (!Prestation.PrestationExists(orgQuarelia, "ADN"))
        return;
      if (!Prestation.PrestationExists(orgCara, "ADN"))
        return;
      if (!Prestation.PrestationExists(orgCaia, "ADN"))
        return;
      Prestation prest67 = Prestation.GetPrestation(org67, "ANA_ECB");
      Prestation prestQuarelia = Prestation.GetPrestation(orgQuarelia, "ADN");
      Prestation prestCara = Prestation.GetPrestation(orgCara, "ADN");
      Prestation prestCaia = Prestation.GetPrestation(orgCaia, "ADN");
      // ANA_ADN comes from orgCaia under a second code. It feeds the final single-Annee entry
      // starting at 2021.
      Prestation prestAgab = Prestation.GetPrestation(orgCaia, "ANA_ADN");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      // Start and end are both 2008, so the 67 prestation covers one Annee value, and only for
      // flagged users.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2008), new Annee(2008), prest67);
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2009), new Annee(2012), prestQuarelia);
      // For a user without the flag the dictionary is 2013–2015 for Cara, 2016–2020 for Caia, then
      // ANA_ADN from 2021.
      dico.Fill(new Annee(2013), new Annee(2015), prestCara);
      dico.Fill(new Annee(2016), new Annee(2020), prestCaia);
      dico.Fill(new Annee(2021), prestAgab);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }
    #endregion

    #region Facturation > Gestion de matériel > Saisie des bons de commande > Est Elevage
    /// <summary>
    /// Uses a single organisation and a single code, ESTEL. The existence check is the handler's
    /// only early return.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_EstElevage_Click(object sender, EventArgs e)
    {
      Organisme org67 = Organisme.GetOrganisme(ServiceElevage67);
      if (!Prestation.PrestationExists(org67, "ESTEL"))
        return;
      // The fetch runs for every user, even though only flagged users load prest67 into the
      // dictionary.
      Prestation prest67 = Prestation.GetPrestation(org67, "ESTEL");
      MajCommandeInitDictionary dico = new MajCommandeInitDictionary();
      // Users who are not IsGallebexCalnovel get an empty dictionary, and the form still opens for
      // them.
      if (CurrentUser.IsGallebexCalnovel)
        dico.Fill(new Annee(2007), new Annee(2010), prest67);
      MajCommande frm = new MajCommande(dico, _factureUIWorker) { MdiParent = this };
      frm.Show(GallaTor.Winforms.Core.InitialFormPosition.Centered);
    }

    #endregion
  }
}
