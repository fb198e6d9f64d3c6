/*
 * Opens the billing screens under the main menu's order-management entries as MDI children of this
 * form. Each active-orders handler first checks that a service category exists for each body it
 * uses, then fetches those categories and fills a CommandeActivesInitDictionary with year ranges,
 * each tied to one body's category. The dictionary and the form's shared _factureUIWorker are then
 * passed to a CommandesActives window. The extraction handlers pair an ExtractCommandes window
 * with one extractor per body and dispose of it when the window closes. The last two handlers open
 * the order-batch window and the edition history window.
 */
namespace Lordaren.Progs.GestIpg.ClientWinforms
{
    using System;
    using System.Windows.Forms;
    using Lordaren.Core.UI;
    using Lordaren.Winforms.Krypton.Forms.Editions;

    sealed public partial class MenuPrincipal
    {
        #region MenuItem Click Events

        /// <summary>
        /// Builds the active-orders window for category "CMAT" across all four bodies. The result
        /// depends on CurrentUser.IsVelbeTro: with it set, the ranges cover 2007–2018 (twelve
        /// years); without it, only 2013–2018 (six years).
        /// </summary>
        private void Mnu_Fact_GestMat_ComEnCours_ControleMAT_Click(object sender, EventArgs e)
        {

            // The checks run in this order and stop at the first missing category, so later bodies
            // are not checked. The handler returns with no message of its own and before the
            // cursor changes. All four checks run whatever IsVelbeTro is, so a missing DalteRio or
            // Quarelia category stops the handler even for users whose dictionary would not
            // include those ranges.
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.DalteRioGlobals.ServiceElevage67), "CMAT")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CMAT")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "CMAT")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "CMAT")) { return; }

            // The wait cursor covers the category lookups, the dictionary fill and the window
            // construction. It is reset only after Show returns.
            Cursor = Cursors.WaitCursor;

            // GetOrganisme is called again here with the same service value used in the check
            // above. The fetch uses the same "CMAT" code as its check, so a category that passed
            // its check is the one fetched.
            var categoriePrestationDalteRio = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.DalteRioGlobals.ServiceElevage67), "CMAT");
            var categoriePrestationQuarelia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CMAT");
            var categoriePrestationFenbeLor = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "CMAT");
            var categoriePrestationGaldeNia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "CMAT");

            // Each Fill call adds one year range and the category it is billed under. The ranges
            // follow each other without overlap, one body per span: 2007–2009 DalteRio, 2010–2012
            // Quarelia, 2013–2015 FenbeLor and 2016–2018 GaldeNia.
            var commandeActivesInitDictionary = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandeActivesInitDictionary();
            // The two earliest ranges are added only when CurrentUser.IsVelbeTro is set. For other
            // users the window starts at 2013.
            if (CurrentUser.IsVelbeTro)
            {
                // Start and end years are passed as Annee values. Here 2007 and 2009 give a
                // three-year span, assuming inclusive bounds: 2007, 2008 and 2009.
                commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2007), new GallaTor.Objets.References.Annee(2009), categoriePrestationDalteRio);
            }
            if (CurrentUser.IsVelbeTro)
            {
                commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2010), new GallaTor.Objets.References.Annee(2012), categoriePrestationQuarelia);
            }
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2013), new GallaTor.Objets.References.Annee(2015), categoriePrestationFenbeLor);
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2016), new GallaTor.Objets.References.Annee(2018), categoriePrestationGaldeNia);

            // The window takes the filled dictionary and the _factureUIWorker field, which the
            // LotCommandes handler also uses. Any range not added above is simply absent from what
            // the window receives.
            new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandesActives(commandeActivesInitDictionary, _factureUIWorker)
            {
                // Setting MdiParent to this form makes the new window an MDI child of the main
                // menu instead of a free top-level window.
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            // The Show call with MdiCentered returns without waiting for the window to close, so
            // the cursor is reset as soon as the child window is displayed.
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Builds the active-orders window for "CLAIT" with the same four bodies and checks as the
        /// CMAT handler, but with different year boundaries. For example, with IsVelbeTro set,
        /// DalteRio gets two years (2007–2008) and Quarelia four (2009–2012). Without it, the
        /// listing starts at 2013.
        /// </summary>
        private void Mnu_Fact_GestMat_ComEnCours_ControleLait_Click(object sender, EventArgs e)
        {
            // These four checks are the same in shape as in CMAT, with the code "CLAIT". Any
            // missing category ends the handler before the cursor changes.
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.DalteRioGlobals.ServiceElevage67), "CLAIT")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CLAIT")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "CLAIT")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "CLAIT")) { return; }

            Cursor = Cursors.WaitCursor;

            var categoriePrestationDalteRio = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.DalteRioGlobals.ServiceElevage67), "CLAIT");
            var categoriePrestationQuarelia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CLAIT");
            var categoriePrestationFenbeLor = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "CLAIT");
            var categoriePrestationGaldeNia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "CLAIT");

            // For CLAIT the split is 2007–2008 DalteRio, 2009–2012 Quarelia and 2013–2015
            // FenbeLor, followed by GaldeNia from 2016.
            var commandeActivesInitDictionary = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandeActivesInitDictionary();
            if (CurrentUser.IsVelbeTro)
            {
                // DalteRio ends at 2008 here, one year earlier than in CMAT, and Quarelia picks up
                // from 2009. Moving one boundary means moving the other to keep the ranges
                // touching.
                commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2007), new GallaTor.Objets.References.Annee(2008), categoriePrestationDalteRio);
            }
            if (CurrentUser.IsVelbeTro)
            {
                commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2009), new GallaTor.Objets.References.Annee(2012), categoriePrestationQuarelia);
            }
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2013), new GallaTor.Objets.References.Annee(2015), categoriePrestationFenbeLor);
            // This uses the two-argument Fill overload, which takes a start year and no end year.
            // That sets GaldeNia apart from the bounded 2016–2018 range in CMAT.
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2016), categoriePrestationGaldeNia);

            new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandesActives(commandeActivesInitDictionary, _factureUIWorker)
            {
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// ECBOV uses the same year split as CLAIT, including the open-ended GaldeNia range
        /// from 2016.
        /// </summary>
        private void Mnu_Fact_GestMat_ComEnCours_ECB_Click(object sender, EventArgs e)
        {
            // The checks and fetches follow the CLAIT pattern with the code "ECBOV". All four
            // bodies must have the category, or the handler returns before doing anything else.
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.DalteRioGlobals.ServiceElevage67), "ECBOV")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "ECBOV")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "ECBOV")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "ECBOV")) { return; }

            Cursor = Cursors.WaitCursor;

            var categoriePrestationDalteRio = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.DalteRioGlobals.ServiceElevage67), "ECBOV");
            var categoriePrestationQuarelia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "ECBOV");
            var categoriePrestationFenbeLor = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "ECBOV");
            var categoriePrestationGaldeNia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "ECBOV");

            // With IsVelbeTro set, the filled dictionary holds four ranges, from 2007 onward.
            // Without it, it holds two: FenbeLor for 2013–2015 and GaldeNia from 2016.
            var commandeActivesInitDictionary = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandeActivesInitDictionary();
            if (CurrentUser.IsVelbeTro)
            {
                commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2007), new GallaTor.Objets.References.Annee(2008), categoriePrestationDalteRio);
            }
            if (CurrentUser.IsVelbeTro)
            {
                commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2009), new GallaTor.Objets.References.Annee(2012), categoriePrestationQuarelia);
            }
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2013), new GallaTor.Objets.References.Annee(2015), categoriePrestationFenbeLor);
            // As in CLAIT, only the start year is given for GaldeNia.
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2016), categoriePrestationGaldeNia);

            new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandesActives(commandeActivesInitDictionary, _factureUIWorker)
            {
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// ESTEL is looked up for DalteRio only. Its single range is gated on IsVelbeTro, so for
        /// other users the window opens with an empty dictionary.
        /// </summary>
        private void Mnu_Fact_GestMat_ComEnCours_EstElevage_Click(object sender, EventArgs e)
        {
            // Only DalteRio is checked and fetched, so the other bodies' categories play no part
            // in this handler.
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.DalteRioGlobals.ServiceElevage67), "ESTEL")) { return; }

            Cursor = Cursors.WaitCursor;
            // The category is fetched whatever IsVelbeTro is, even though only the gated range
            // below uses it.
            var categoriePrestationDalteRio = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.DalteRioGlobals.ServiceElevage67), "ESTEL");

            var commandeActivesInitDictionary = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandeActivesInitDictionary();
            if (CurrentUser.IsVelbeTro)
            {
                // This is the sole Fill call. With IsVelbeTro set, the window gets the three-year
                // DalteRio span 2007–2009.
                commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2007), new GallaTor.Objets.References.Annee(2009), categoriePrestationDalteRio);
            }

            new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandesActives(commandeActivesInitDictionary, _factureUIWorker)
            {
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// There is no DalteRio range for this category. The listing starts in 2010 with Quarelia.
        /// </summary>
        private void Mnu_Fact_GestMat_ComEnCours_CPV_Click(object sender, EventArgs e)
        {
            // Only three bodies are checked, and no DalteRio lookup is made for this category.
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CPVIA")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "CPVIA")) { return; }
            // GaldeNia is checked and fetched under the code "BOVIA", not "CPVIA". The check
            // and the fetch below must keep the same code for this body.
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "BOVIA")) { return; }

            Cursor = Cursors.WaitCursor;
            // Quarelia and FenbeLor both use "CPVIA". Because the lookup codes differ by body,
            // changing the code for one body affects that body alone.
            var categoriePrestationQuarelia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CPVIA");
            var categoriePrestationFenbeLor = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "CPVIA");
            // This uses "BOVIA", matching the existence check for GaldeNia.
            var categoriePrestationGaldeNia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "BOVIA");

            var commandeActivesInitDictionary = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandeActivesInitDictionary();
            // Only the Quarelia range, 2010–2012, depends on IsVelbeTro. The later ranges are always
            // added.
            if (CurrentUser.IsVelbeTro)
            {
                // With IsVelbeTro set, the listing runs from 2010 to 2018 (nine years). Without
                // it, it runs from 2013 to 2018 (six years).
                commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2010), new GallaTor.Objets.References.Annee(2012), categoriePrestationQuarelia);
            }
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2013), new GallaTor.Objets.References.Annee(2015), categoriePrestationFenbeLor);
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2016), new GallaTor.Objets.References.Annee(2018), categoriePrestationGaldeNia);

            new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandesActives(commandeActivesInitDictionary, _factureUIWorker)
            {
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Builds the active-orders window for "APTEC" from FenbeLor and GaldeNia only. No range
        /// depends on IsVelbeTro, so every user gets the same two ranges.
        /// </summary>
        private void Mnu_Fact_GestMat_ComEnCours_ApTech_Click(object sender, EventArgs e)
        {
            // Two checks guard this handler. Either missing category returns before the wait
            // cursor is set.
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "APTEC")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "APTEC")) { return; }

            Cursor = Cursors.WaitCursor;
            var categoriePrestationFenbeLor = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "APTEC");
            var categoriePrestationGaldeNia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "APTEC");

            // The dictionary gets both ranges unconditionally: four years for FenbeLor
            // (2012–2015), then three for GaldeNia (2016–2018).
            var commandeActivesInitDictionary = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandeActivesInitDictionary();
            // The FenbeLor range starts in 2012 here, not 2013 as in the other categories, and
            // runs to 2015.
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2012), new GallaTor.Objets.References.Annee(2015), categoriePrestationFenbeLor);
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2016), new GallaTor.Objets.References.Annee(2018), categoriePrestationGaldeNia);

            new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandesActives(commandeActivesInitDictionary, _factureUIWorker)
            {
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// There is no DalteRio range for CCOVI. The earliest range is Quarelia, gated on IsVelbeTro.
        /// </summary>
        private void Mnu_Fact_GestMat_ComEnCours_ContCroisOvins_Click(object sender, EventArgs e)
        {
            // Quarelia, FenbeLor and GaldeNia must all have "CCOVI". The Quarelia check runs even
            // when its range will not be added.
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CCOVI")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "CCOVI")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "CCOVI")) { return; }

            Cursor = Cursors.WaitCursor;
            var categoriePrestationQuarelia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia), "CCOVI");
            var categoriePrestationFenbeLor = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "CCOVI");
            var categoriePrestationGaldeNia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "CCOVI");

            var commandeActivesInitDictionary = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandeActivesInitDictionary();
            if (CurrentUser.IsVelbeTro)
            {
                // Start and end are both 2012, so this range covers a single year. With IsVelbeTro
                // set, the listing runs from 2012 to 2018. Without it, it runs from 2013 to 2018.
                commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2012), new GallaTor.Objets.References.Annee(2012), categoriePrestationQuarelia);
            }
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2013), new GallaTor.Objets.References.Annee(2015), categoriePrestationFenbeLor);
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2016), new GallaTor.Objets.References.Annee(2018), categoriePrestationGaldeNia);

            new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandesActives(commandeActivesInitDictionary, _factureUIWorker)
            {
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Builds the active-orders window for "APICU" from FenbeLor and GaldeNia. Like APTEC, it
        /// has no IsVelbeTro gate.
        /// </summary>
        private void Mnu_Fact_GestMat_ComEnCours_Apiculture_Click(object sender, EventArgs e)
        {
            // Both checks must pass. Otherwise the handler returns before any category is fetched
            // or the cursor changes.
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "APICU")) { return; }
            if (!Lordaren.Facturation.Objets.CategoriePrestation.CategoriePrestationExists(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "APICU")) { return; }

            Cursor = Cursors.WaitCursor;
            var categoriePrestationFenbeLor = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.FenbeLorGlobals.ServiceElevageCara), "APICU");
            var categoriePrestationGaldeNia = Lordaren.Facturation.Objets.CategoriePrestation.GetCategoriePrestation(Lordaren.InterServices.Objets.Organisme.GetOrganisme(Lordaren.Elevage.GaldeNiaGlobals.ServiceElevageCaia), "APICU");

            var commandeActivesInitDictionary = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandeActivesInitDictionary();
            // FenbeLor covers 2013–2015 and GaldeNia covers 2016–2018, matching the
            // spans used by the other categories.
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2013), new GallaTor.Objets.References.Annee(2015), categoriePrestationFenbeLor);
            // This is the last of two ungated ranges, so every user gets a six-year listing from
            // 2013 to 2018.
            commandeActivesInitDictionary.Fill(new GallaTor.Objets.References.Annee(2016), new GallaTor.Objets.References.Annee(2018), categoriePrestationGaldeNia);

            new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.CommandesActives(commandeActivesInitDictionary, _factureUIWorker)
            {
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            Cursor = Cursors.Default;
        }
        /// <summary>
        /// This opens the extraction screen for the Quarelia ECB contribution. The extractor chosen
        /// here decides what ExtractCommandes extracts.
        /// </summary>
        private void Mnu_Fact_GestMat_Extractions_CotisationECB_Quarelia_Click(object sender, EventArgs e)
        {
            // The extractor is disposed when the extraction window closes, because the
            // non-blocking Show call returns while the window is still open.
            var cotisationEcbQuareliaExtractor = new Lordaren.Facturation.Process.Extractions.Quarelia.CotisationEcbQuareliaWinformsExtractor();
            // ExtractCommandes receives the extractor at construction, so each menu entry differs
            // only in which extractor class it creates.
            var extractCommandes = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.ExtractCommandes(cotisationEcbQuareliaExtractor)
            {
                MdiParent = this,
            };
            // The lambda captures the local extractor. The handler is attached before Show, so it
            // is in place for the window's whole lifetime, and each window disposes of only its
            // own extractor.
            extractCommandes.FormClosed += (formSender, formArgs) => cotisationEcbQuareliaExtractor.Dispose();
            // Unlike the active-orders handlers, the extraction handlers do not switch to the wait
            // cursor around window creation.
            extractCommandes.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
        }

        /// <summary>
        /// This opens the DalteRio ECB contribution extraction.
        /// </summary>
        private void Mnu_Fact_GestMat_Extractions_CotisationECB_67_Click(object sender, EventArgs e)
        {
            // A new DalteRio extractor is created on each click, so opening the menu entry twice
            // gives two windows with separate extractors.
            var cotisationEcbDalteRioExtractor = new Lordaren.Facturation.Process.Extractions.DalteRio.CotisationEcbWinformsExtractor();
            var extractCommandes = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.ExtractCommandes(cotisationEcbDalteRioExtractor)
            {
                MdiParent = this,
            };
            extractCommandes.FormClosed += (formSender, formArgs) => cotisationEcbDalteRioExtractor.Dispose();
            extractCommandes.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
        }
        /// <summary>
        /// This opens the GaldeNia dairy control extraction.
        /// </summary>
        private void Mnu_Fact_GestMat_Extractions_ContLaitier_GaldeNia_Click(object sender, EventArgs e)
        {
            // The GaldeNia extractor follows the same create, attach-Dispose, then Show sequence
            // as the other extraction handlers.
            var controleLaitierGaldeNiaExtractor = new Lordaren.Facturation.Process.Extractions.GaldeNia.ControleLaitierGaldeNiaWinformsExtractor();
            var extractCommandes = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.ExtractCommandes(controleLaitierGaldeNiaExtractor)
            {
                MdiParent = this,
            };
            extractCommandes.FormClosed += (formSender, formArgs) => controleLaitierGaldeNiaExtractor.Dispose();
            extractCommandes.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
        }

        /// <summary>
        /// This opens the FenbeLor dairy control extraction.
        /// </summary>
        private void Mnu_Fact_GestMat_Extractions_ContLaitier_FenbeLor_Click(object sender, EventArgs e)
        {
            // The FenbeLor extractor is owned by this window's FormClosed handler once it is
            // attached below.
            var controleLaitierFenbeLorExtractor = new Lordaren.Facturation.Process.Extractions.FenbeLor.ControleLaitierFenbeLorWinformsExtractor();
            var extractCommandes = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.ExtractCommandes(controleLaitierFenbeLorExtractor)
            {
                MdiParent = this,
            };
            extractCommandes.FormClosed += (formSender, formArgs) => controleLaitierFenbeLorExtractor.Dispose();
            extractCommandes.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
        }

        /// <summary>
        /// This opens the Quarelia dairy control extraction.
        /// </summary>
        private void Mnu_Fact_GestMat_Extractions_ContLaitier_Quarelia_Click(object sender, EventArgs e)
        {
            // The Quarelia dairy extractor comes from the same Quarelia namespace as the ECB
            // extractor above, but it is a separate class.
            var controleLaitierQuareliaExtractor = new Lordaren.Facturation.Process.Extractions.Quarelia.ControleLaitierQuareliaWinformsExtractor();
            var extractCommandes = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.ExtractCommandes(controleLaitierQuareliaExtractor)
            {
                MdiParent = this,
            };
            extractCommandes.FormClosed += (formSender, formArgs) => controleLaitierQuareliaExtractor.Dispose();
            extractCommandes.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
        }

        /// <summary>
        /// This opens the DalteRio dairy control extraction, using the extractor class named with
        /// 2008.
        /// </summary>
        private void Mnu_Fact_GestMat_Extractions_ContLaitier_DalteRio_Click(object sender, EventArgs e)
        {
            // The DalteRio dairy extractor is disposed through the FormClosed subscription below,
            // like every other extractor in this region.
            var controleLaitierDalteRioExtractor = new Lordaren.Facturation.Process.Extractions.DalteRio.ControleLaitier2008WinformsExtractor();
            var extractCommandes = new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.ExtractCommandes(controleLaitierDalteRioExtractor)
            {
                MdiParent = this,
            };
            extractCommandes.FormClosed += (formSender, formArgs) => controleLaitierDalteRioExtractor.Dispose();
            extractCommandes.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
        }

        /// <summary>
        /// Opens the order-batch window with no category lookups or year ranges, passing only the
        /// shared _factureUIWorker.
        /// </summary>
        private void Mnu_Fact_GestMat_LotCommandes_Click(object sender, EventArgs e)
        {
            Cursor = Cursors.WaitCursor;
            // The window is built and shown while the wait cursor is set, and the cursor is reset
            // once the non-blocking Show returns.
            new Lordaren.Facturation.Winforms.Krypton.Forms.Commandes.LotCommandes(_factureUIWorker)
            {
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            Cursor = Cursors.Default;
        }

        /// <summary>
        /// Opens the edition history window for orders, the only handler here that uses a type from
        /// the Editions namespace imported at the top.
        /// </summary>
        private void Mnu_Fact_GestMat_HistoEditions_Click(object sender, EventArgs e)
        {
            Cursor = Cursors.WaitCursor;
            // The first argument is a fixed title string. A new HistoriqueEditionsCommandeUIWorker
            // is created for each window instead of reusing _factureUIWorker.
            new HistoriqueEditions("Commandes au fabricant - Historique des éditions d'un cheptel", new Lordaren.Facturation.UIWorkers.HistoriqueEditionsCommandeUIWorker())
            {
                MdiParent = this,
            }.Show(GallaTor.Winforms.Core.InitialFormPosition.MdiCentered);
            Cursor = Cursors.Default;
        }

        #endregion
    }
}
