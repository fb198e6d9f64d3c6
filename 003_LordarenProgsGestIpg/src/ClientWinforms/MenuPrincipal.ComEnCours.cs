/*
 * Opens order-entry and order screens from the main menu, each handler building a table of year
 * ranges tied to organisations before showing a child form. The first four handlers look up one
 * prestation code per organisation through Prestation and fill a MajCommandeInitDictionary for
 * MajCommande; the others look up category codes through CategoriePrestation and fill a
 * CommandeActivesInitDictionary for CommandesActives. Each handler checks that its code exists for
 * every organisation it uses before fetching anything, and returns silently at the first missing
 * one. Ranges are filled oldest first, every range before 2013 is added only when
 * CurrentUser.IsVelbeTro is true, and each screen receives this form's _factureUIWorker and
 * becomes an MDI child of it.
 */
using System;
using System.Windows.Forms;
using Lordaren.Elevage;
using Lordaren.Facturation.Objets;
using Lordaren.Facturation.UIWorkers;
using Lordaren.Facturation.Winforms.Krypton.Forms.Commandes;
using Lordaren.InterServices.Objets;
using GallaTor.Objets.References;
using GallaTor.Winforms.Core;
using GallaTor.Winforms.Krypton.Forms;

namespace Lordaren.Progs.GestIpg.ClientWinforms;

public sealed partial class MenuPrincipal : BaseForm
{
    /// <summary>
    /// Builds three ranges for prestation C_PERF_VIA, 2010-2012 from Quarelia, 2013-2015 from Cara
    /// and 2016-2017 from Caia, then opens MajCommande on them.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_CVB_CPV_Click(object sender, EventArgs e)
    {
        var orgQuarelia = Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia);
        var orgCara = Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara);
        var orgCaia = Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia);
        // The prestation must exist for every organisation, including the one used only when
        // CurrentUser.IsVelbeTro is true; otherwise the screen is not opened and no message is
        // shown.
        if (!Prestation.PrestationExists(orgQuarelia, "C_PERF_VIA"))
            return;
        if (!Prestation.PrestationExists(orgCara, "C_PERF_VIA"))
            return;
        if (!Prestation.PrestationExists(orgCaia, "C_PERF_VIA"))
            return;
        // Reached only after all three existence checks pass, so each GetPrestation call asks for
        // a code already known to exist for that organisation.
        var prestQuarelia = Prestation.GetPrestation(orgQuarelia, "C_PERF_VIA");
        var prestCara = Prestation.GetPrestation(orgCara, "C_PERF_VIA");
        var prestCaia = Prestation.GetPrestation(orgCaia, "C_PERF_VIA");
        // Each Fill call below pairs a start year and an end year with one prestation; the calls
        // run oldest range first.
        var dic = new MajCommandeInitDictionary();
        // Only CurrentUser.IsVelbeTro gets the 2010-2012 years, so for other users the first year
        // is 2013.
        if (CurrentUser.IsVelbeTro)
            dic.Fill(new Annee(2010), new Annee(2012), prestQuarelia);
        // Cara's range starts at 2013, right after Quarelia's 2012, and Caia's starts at 2016,
        // right after Cara's 2015, so the ranges meet end to start with no gap or overlap.
        dic.Fill(new Annee(2013), new Annee(2015), prestCara);
        dic.Fill(new Annee(2016), new Annee(2017), prestCaia);
        // Setting MdiParent before Show makes the form open inside this main form rather than as a
        // separate top-level window.
        var f = new MajCommande(dic, _factureUIWorker) { MdiParent = this };
        f.Show(InitialFormPosition.CenterParent);
    }

    /// <summary>
    /// Involves only Caia and prestation CON_VIA_BO, so there is a single existence check and no
    /// IsVelbeTro branch.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_CVB_Conseil_Click(object sender, EventArgs e)
    {
        var orgCaia = Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia);
        if (!Prestation.PrestationExists(orgCaia, "CON_VIA_BO"))
            return;
        var prestCaia = Prestation.GetPrestation(orgCaia, "CON_VIA_BO");
        var dic = new MajCommandeInitDictionary();
        // Only 2016-2017 is filled, so every user gets the same single range.
        dic.Fill(new Annee(2016), new Annee(2017), prestCaia);
        var f = new MajCommande(dic, _factureUIWorker) { MdiParent = this };
        f.Show(InitialFormPosition.CenterParent);
    }

    /// <summary>
    /// Mirrors the C_PERF_VIA handler with prestation CO_CR_OVIN; the only difference is the gated
    /// Quarelia range, one year here instead of three.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_CCOvins_Click(object sender, EventArgs e)
    {
        var orgQuarelia = Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia);
        var orgCara = Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara);
        var orgCaia = Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia);
        if (!Prestation.PrestationExists(orgQuarelia, "CO_CR_OVIN"))
            return;
        if (!Prestation.PrestationExists(orgCara, "CO_CR_OVIN"))
            return;
        if (!Prestation.PrestationExists(orgCaia, "CO_CR_OVIN"))
            return;
        var prestQuarelia = Prestation.GetPrestation(orgQuarelia, "CO_CR_OVIN");
        var prestCara = Prestation.GetPrestation(orgCara, "CO_CR_OVIN");
        var prestCaia = Prestation.GetPrestation(orgCaia, "CO_CR_OVIN");
        var dic = new MajCommandeInitDictionary();
        // The first range holds a single year, 2012, and is shown only when CurrentUser.IsVelbeTro
        // is true.
        if (CurrentUser.IsVelbeTro)
            dic.Fill(new Annee(2012), new Annee(2012), prestQuarelia);
        // With the gated range the years run 2012, 2013-2015, 2016-2017; without it the table
        // starts at 2013.
        dic.Fill(new Annee(2013), new Annee(2015), prestCara);
        dic.Fill(new Annee(2016), new Annee(2017), prestCaia);
        var f = new MajCommande(dic, _factureUIWorker) { MdiParent = this };
        f.Show(InitialFormPosition.CenterParent);
    }

    /// <summary>
    /// Uses PREST_APIC for Cara and Caia only, so no range before 2013 exists and IsVelbeTro
    /// changes nothing here.
    /// </summary>
    private void Mnu_Fact_GestMat_SaisieBC_Apiculture_Click(object sender, EventArgs e)
    {
        var orgCara = Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara);
        var orgCaia = Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia);
        if (!Prestation.PrestationExists(orgCara, "PREST_APIC"))
            return;
        if (!Prestation.PrestationExists(orgCaia, "PREST_APIC"))
            return;
        var prestCara = Prestation.GetPrestation(orgCara, "PREST_APIC");
        var prestCaia = Prestation.GetPrestation(orgCaia, "PREST_APIC");
        var dic = new MajCommandeInitDictionary();
        // Two contiguous ranges, 2013-2015 then 2016-2017, filled in that order.
        dic.Fill(new Annee(2013), new Annee(2015), prestCara);
        dic.Fill(new Annee(2016), new Annee(2017), prestCaia);
        var f = new MajCommande(dic, _factureUIWorker) { MdiParent = this };
        f.Show(InitialFormPosition.CenterParent);
    }

    /// <summary>
    /// Opens CommandesActives for category IPGBO across four organisations, DalteRio, Quarelia,
    /// Cara and Caia; all four must have the category before anything is fetched or the cursor is
    /// changed.
    /// </summary>
    private void Mnu_Fact_GestMat_ComEnCours_Bovins_Click(object sender, EventArgs e)
    {
        // Each check calls Organisme.GetOrganisme again, and the same lookups are repeated when
        // the categories are fetched below.
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
                "IPGBO"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "IPGBO"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "IPGBO"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "IPGBO"))
            return;
        // The wait cursor is set only after every check has passed, so an early return leaves the
        // cursor as it was; it is set back to Default once the screen has been shown.
        Cursor = Cursors.WaitCursor;
        var bo67 = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
            "IPGBO");
        var boQuarelia =
            CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "IPGBO");
        var boCara = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "IPGBO");
        var boCaia = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "IPGBO");
        var dictionary = new CommandeActivesInitDictionary();
        // Years before 2013 are added only when CurrentUser.IsVelbeTro is true, so other users see
        // ranges from 2013 onward only.
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2004), new Annee(2008), bo67);
        // The Quarelia range starts the year after the DalteRio range ends, so the ranges stay
        // contiguous and do not overlap.
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2009), new Annee(2012), boQuarelia);
        dictionary.Fill(new Annee(2013), new Annee(2015), boCara);
        // Caia's range uses the Fill overload taking only a start year, 2016, unlike the
        // start-and-end ranges above.
        dictionary.Fill(new Annee(2016), boCaia);
        // CommandesActives receives the filled table and the shared _factureUIWorker; MdiParent
        // places it inside this main form.
        var screen = new CommandesActives(dictionary, _factureUIWorker) { MdiParent = this };
        screen.Show(InitialFormPosition.CenterParent);
        Cursor = Cursors.Default;
    }

    /// <summary>
    /// Opens CommandesActives for category IPGOC, with DalteRio looked up under OVCAP; all four
    /// existence checks must pass before the cursor changes.
    /// </summary>
    private void Mnu_Fact_GestMat_ComEnCours_OC_Click(object sender, EventArgs e)
    {
        // The DalteRio organisation is checked under category code "OVCAP", while the later
        // organisations use "IPGOC"; each organisation is looked up with its own code.
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
                "OVCAP"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "IPGOC"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "IPGOC"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "IPGOC"))
            return;
        Cursor = Cursors.WaitCursor;
        var oc67 = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
            "OVCAP");
        var ocQuarelia =
            CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "IPGOC");
        var ocCara = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "IPGOC");
        var ocCaia = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "IPGOC");
        var dictionary = new CommandeActivesInitDictionary();
        // DalteRio contributes just 2008 here, so with IsVelbeTro the ranges are 2008, 2009-2012,
        // 2013-2015 and then Caia from 2016.
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2008), new Annee(2008), oc67);
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2009), new Annee(2012), ocQuarelia);
        dictionary.Fill(new Annee(2013), new Annee(2015), ocCara);
        dictionary.Fill(new Annee(2016), ocCaia);
        var screen = new CommandesActives(dictionary, _factureUIWorker) { MdiParent = this };
        screen.Show(InitialFormPosition.CenterParent);
        Cursor = Cursors.Default;
    }

    /// <summary>
    /// Same four-organisation flow as the IPGBO handler, for category IPGPO.
    /// </summary>
    private void Mnu_Fact_GestMat_ComEnCours_Porcins_IPG_Click(object sender, EventArgs e)
    {
        // DalteRio uses category "PORCS" here, the later organisations "IPGPO".
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
                "PORCS"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "IPGPO"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "IPGPO"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "IPGPO"))
            return;
        Cursor = Cursors.WaitCursor;
        var po67 = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
            "PORCS");
        var poQuarelia =
            CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "IPGPO");
        var poCara = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "IPGPO");
        var poCaia = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "IPGPO");
        var dictionary = new CommandeActivesInitDictionary();
        // Years 2006-2008 for DalteRio and 2009-2012 for Quarelia are shown only when
        // CurrentUser.IsVelbeTro is true.
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2006), new Annee(2008), po67);
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2009), new Annee(2012), poQuarelia);
        // Whatever the user, the table holds at least Cara's 2013-2015 and Caia's range given by
        // the start-year-only overload at 2016.
        dictionary.Fill(new Annee(2013), new Annee(2015), poCara);
        dictionary.Fill(new Annee(2016), poCaia);
        var screen = new CommandesActives(dictionary, _factureUIWorker) { MdiParent = this };
        screen.Show(InitialFormPosition.CenterParent);
        Cursor = Cursors.Default;
    }

    /// <summary>
    /// Opens CommandesActives for category APTECH, reusing DalteRio's PORCS category; unlike the
    /// IPGPO handler, Caia's range is closed at 2018 with both a start and an end year.
    /// </summary>
    private void Mnu_Fact_GestMat_ComEnCours_Porcins_AppuiTech_Click(object sender, EventArgs e)
    {
        // The same DalteRio category "PORCS" opens this screen and the IPG pork screen; the other
        // organisations use "APTECH".
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
                "PORCS"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "APTECH"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "APTECH"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "APTECH"))
            return;
        Cursor = Cursors.WaitCursor;
        // This po67 is a separate local from the one in the IPGPO handler, fetched again with the
        // same organisation and code.
        var po67 = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
            "PORCS");
        var poQuarelia =
            CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "APTECH");
        var poCara = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "APTECH");
        var poCaia = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "APTECH");
        var dictionary = new CommandeActivesInitDictionary();
        // For this screen DalteRio covers 2009-2011 and Quarelia only 2012.
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2009), new Annee(2011), po67);
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2012), new Annee(2012), poQuarelia);
        dictionary.Fill(new Annee(2013), new Annee(2015), poCara);
        // Ranges for an IsVelbeTro user: 2009-2011, 2012, 2013-2015, 2016-2018, each starting the
        // year after the previous one ends.
        dictionary.Fill(new Annee(2016), new Annee(2018), poCaia);
        var screen = new CommandesActives(dictionary, _factureUIWorker) { MdiParent = this };
        screen.Show(InitialFormPosition.CenterParent);
        Cursor = Cursors.Default;
    }

    /// <summary>
    /// Opens CommandesActives for category ANFOU, which, like IPGBO in the Bovins handler, is
    /// looked up under the same code for all four organisations.
    /// </summary>
    private void Mnu_Fact_GestMat_ComEnCours_AnalyseFourrage_Click(object sender, EventArgs e)
    {
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
                "ANFOU"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "ANFOU"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "ANFOU"))
            return;
        if (!CategoriePrestation.CategoriePrestationExists(
                Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "ANFOU"))
            return;
        Cursor = Cursors.WaitCursor;
        var an67 = CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67),
            "ANFOU");
        var anQuarelia =
            CategoriePrestation.GetCategoriePrestation(Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia),
                "ANFOU");
        var anCara = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara), "ANFOU");
        var anCaia = CategoriePrestation.GetCategoriePrestation(
            Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia), "ANFOU");
        var dictionary = new CommandeActivesInitDictionary();
        // DalteRio's range spans five years, 2007 to 2011, followed by Quarelia's single year
        // 2012, both gated on IsVelbeTro.
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2007), new Annee(2011), an67);
        if (CurrentUser.IsVelbeTro)
            dictionary.Fill(new Annee(2012), new Annee(2012), anQuarelia);
        dictionary.Fill(new Annee(2013), new Annee(2015), anCara);
        // Caia's range ends at 2018 here, as in the APTECH handler, while the IPGBO, IPGOC and
        // IPGPO handlers give Caia only a start year.
        dictionary.Fill(new Annee(2016), new Annee(2018), anCaia);
        var screen = new CommandesActives(dictionary, _factureUIWorker) { MdiParent = this };
        screen.Show(InitialFormPosition.CenterParent);
        // Sets the default cursor back after the screen is shown; the early returns skip this step
        // but never changed the cursor.
        Cursor = Cursors.Default;
    }
}
