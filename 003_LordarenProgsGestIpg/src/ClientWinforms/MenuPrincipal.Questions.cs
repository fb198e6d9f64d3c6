/*
 * Menu handlers of the main MDI window, each of which opens a MajCommande order-entry form for one
 * kind of order as an MDI child centred in the window. The handlers follow two patterns. The
 * service-based handlers fetch Prestation objects per Organisme and return silently if a required
 * one is missing. They then map year ranges to those prestations in a MajCommandeInitDictionary,
 * adding the older ranges only for IsVelbeTro users, and give that map to the form. The
 * model-based handlers build a BonCommande name from the current date and look it up in a new
 * CatalogueBonCommande; if the name is absent they show a critical message, otherwise they open
 * the form on that model.
 */
using System;
using Lordaren.Elevage;
using Lordaren.Facturation.Objets.ModeleCommande;
using Lordaren.Facturation.Winforms.Krypton.Forms.Commandes;
using Lordaren.InterServices.Objets;
using GallaTor.Extensions;
using GallaTor.Objets.References;
using GallaTor.UI.Core;

namespace Lordaren.Progs.GestIpg.ClientWinforms
{
    public sealed partial class MenuPrincipal
    {
        /// <summary>
        /// Opens bovine intervention order entry with one billing prestation per year range, spread
        /// across three breeding services and two Caia codes.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_Bovins_IntervElev_Click(object sender, EventArgs e)
        {
            // Here organisme67 and organisme68 hold the Quarelia and Cara services, while in the
            // AppTech and Porcins handlers the same variable names hold other services, so go by
            // the Globals field rather than the variable name.
            Organisme organisme67 = Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia);
            Organisme organisme68 = Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara);
            Organisme organismeGaldeNia = Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia);

            // Each of the three services must offer INTERV_BOV; if any one does not, the handler
            // returns without opening a form and without telling the user.
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme67, "INTERV_BOV"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme68, "INTERV_BOV"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organismeGaldeNia, "INTERV_BOV"))
            {
                return;
            }
            Lordaren.Facturation.Objets.Prestation factPrestation67 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme67, "INTERV_BOV");
            Lordaren.Facturation.Objets.Prestation factPrestation68 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme68, "INTERV_BOV");
            Lordaren.Facturation.Objets.Prestation factPrestationGaldeNia = Lordaren.Facturation.Objets.Prestation.GetPrestation(organismeGaldeNia, "INTERV_BOV");
            // Second Caia prestation under the INT_BOV code, used only for the entry that starts
            // at 2021.
            Lordaren.Facturation.Objets.Prestation factPrestationGaldeNiaBovinRegionaux = Lordaren.Facturation.Objets.Prestation.GetPrestation(organismeGaldeNia, "INT_BOV");

            // Filled below with consecutive ranges that do not overlap: 2010–2012, 2013–2015,
            // 2016–2020, then 2021.
            var initDictionary = new MajCommandeInitDictionary();

            // Only IsVelbeTro users get the 2010–2012 years, which are billed by the first body.
            // Other users' forms start at 2013.
            if (CurrentUser.IsVelbeTro)
            {
                initDictionary.Fill(new Annee(2010), new Annee(2012), factPrestation67);
            }

            // Filled for every user, so for a user who is not IsVelbeTro the earliest year the
            // form receives is 2013.
            initDictionary.Fill(new Annee(2013), new Annee(2015), factPrestation68);
            initDictionary.Fill(new Annee(2016), new Annee(2020), factPrestationGaldeNia);
            // Only a start year is passed for this last entry, unlike the closed ranges above it.
            initDictionary.Fill(new Annee(2021), factPrestationGaldeNiaBovinRegionaux);

            // This overload takes the dictionary alone; the BS, TT and NA handlers use another one
            // that also takes a start year.
            MajCommande majCommande = new MajCommande(initDictionary, _factureUIWorker);
            // Setting MdiParent before Show makes the form open inside this main window instead of
            // as a separate top-level window.
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Opens order entry on the R1 bovine model for the current calendar year.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_Bovins_R1_Click(object sender, EventArgs e)
        {
            // The model is chosen by the current calendar year, so each year's model must exist in
            // the catalogue before users open this menu in that year.
            var annee = new Annee(DateTime.Now);
            // Builds the model name with invariant formatting, using the year's Notation4Chiffres
            // as its suffix; the R2 Elec, Passeports and Surcout Elec handlers differ from this
            // one only in the middle segment.
            string modele = StringExtensions.ToFormatInvariant("CAIAE*IPGBO_R1_{0}", annee.Notation4Chiffres);

            CatalogueBonCommande modelesCommande = CatalogueBonCommande.NewInstance();
            // Existence is checked before GetBon so that a missing model ends in a critical
            // message and the form is never built.
            if (!modelesCommande.BonExists(modele))
            {
                UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n\'a été trouvée pour le type <Bon classique>.");
                return;
            }

            BonCommande modeleCommande = modelesCommande.GetBon(modele);

            // Unlike the service-based handlers, this form receives a single model instead of a
            // map from years to prestations.
            MajCommande majCommande = new MajCommande(modeleCommande, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Same flow as the R1 handler, using the R2ELEC model for the current year.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_Bovins_R2_Elec_Click(object sender, EventArgs e)
        {
            var annee = new Annee(DateTime.Now);
            string modele = StringExtensions.ToFormatInvariant("CAIAE*IPGBO_R2ELEC_{0}", annee.Notation4Chiffres);

            CatalogueBonCommande modelesCommande = CatalogueBonCommande.NewInstance();
            if (!modelesCommande.BonExists(modele))
            {
                UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n\'a été trouvée pour le type <Bon classique>.");
                return;
            }

            BonCommande modeleCommande = modelesCommande.GetBon(modele);

            MajCommande majCommande = new MajCommande(modeleCommande, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Same flow as the R1 handler, using the PASS model for the current year.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_Bovins_Passeports_Click(object sender, EventArgs e)
        {
            var annee = new Annee(DateTime.Now);
            string modele = StringExtensions.ToFormatInvariant("CAIAE*IPGBO_PASS_{0}", annee.Notation4Chiffres);

            CatalogueBonCommande modelesCommande = CatalogueBonCommande.NewInstance();
            if (!modelesCommande.BonExists(modele))
            {
                UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n\'a été trouvée pour le type <Bon classique>.");
                return;
            }

            BonCommande modeleCommande = modelesCommande.GetBon(modele);

            MajCommande majCommande = new MajCommande(modeleCommande, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Opens order entry on the bovine ABAT model; a date window swaps the yearly model for a
        /// quarterly one.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_Bovins_IntervAbat_Click(object sender, EventArgs e)
        {
            // Now is read once into dt so that the year and the date window below both come from
            // the same instant.
            DateTime dt = DateTime.Now;
            var annee = new Annee(dt);
            string modele = StringExtensions.ToFormatInvariant("CAIAE*IPGBO_ABAT_{0}", annee.Notation4Chiffres);

            // The non-short-circuit & evaluates both comparisons but gives the same result as &&.
            // The upper bound is midnight at the start of 31 December 2024. Example: 15 October
            // 2024 picks CAIAE*IPGBO_ABAT_2024_T4, while 15 January 2025 keeps the yearly name.
            if (dt >= new DateTime(2024, 09, 01) & dt <= new DateTime(2024, 12, 31))
                modele = "CAIAE*IPGBO_ABAT_2024_T4";

            CatalogueBonCommande modelesCommande = CatalogueBonCommande.NewInstance();
            if (!modelesCommande.BonExists(modele))
            {
                UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n\'a été trouvée pour le type <Bon classique>.");
                return;
            }

            BonCommande modeleCommande = modelesCommande.GetBon(modele);

            MajCommande majCommande = new MajCommande(modeleCommande, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Same flow as the R1 handler, using the ELEC model for the current year.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_Bovins_Surcout_Elec_Click(object sender, EventArgs e)
        {
            var annee = new Annee(DateTime.Now);
            string modele = StringExtensions.ToFormatInvariant("CAIAE*IPGBO_ELEC_{0}", annee.Notation4Chiffres);

            CatalogueBonCommande modelesCommande = CatalogueBonCommande.NewInstance();
            if (!modelesCommande.BonExists(modele))
            {
                UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n\'a été trouvée pour le type <Bon classique>.");
                return;
            }

            BonCommande modeleCommande = modelesCommande.GetBon(modele);

            MajCommande majCommande = new MajCommande(modeleCommande, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Opens order entry on the ovine and caprine model for the current year and session.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_OvCap_PTGT_Click(object sender, System.EventArgs e)
        {
            var annee = new Annee(DateTime.Now);
            // Sets the half-year session: months 1–6 give S1 and months 7–12 give S2.
            string session = DateTime.Now.Month <= 6 ? "S1" : "S2";

            // In 2014, months 10–12 use the S2F session instead of S2.
            if (DateTime.Now.Month >= 10 & annee == 2014)
            {
                session = "S2F";
            }

            // From 10 May 2017 on, every date uses the AO session; because this check runs last,
            // it overrides both rules above.
            if (DateTime.Now >= new DateTime(2017, 5, 10))
            {
                session = "AO";
            }

            // Years up to 2015 use the CARAE prefix and later years use CAIAE. Example: 15 March
            // 2016 gives session S1 (month 3, before 10 May 2017) and prefix CAIAE, so the name is
            // CAIAE*BCOC_{year}_S1. Any date in 2018 gives CAIAE*BCOC_{year}_AO.
            string modele = annee <= 2015 ? StringExtensions.ToFormatInvariant("CARAE*BCOC_{0}_{1}", annee.Notation4Chiffres, session) : StringExtensions.ToFormatInvariant("CAIAE*BCOC_{0}_{1}", annee.Notation4Chiffres, session);


            CatalogueBonCommande modelesCommande = CatalogueBonCommande.NewInstance();
            if (!modelesCommande.BonExists(modele))
            {
                UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n'a été trouvée pour le type <Bon classique>.");
                return;
            }

            BonCommande modeleCommande = modelesCommande.GetBon(modele);

            MajCommande majCommande = new MajCommande(modeleCommande, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Uses the same session and prefix rules as the PTGT handler, adds an _URGENT suffix to
        /// the model name, and shows a message naming the Bon urgent type.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_OvCap_Urgent_Click(object sender, System.EventArgs e)
        {
            var annee = new Annee(DateTime.Now);
            string session = DateTime.Now.Month <= 6 ? "S1" : "S2";

            if (DateTime.Now.Month >= 10 & annee == 2014)
            {
                session = "S2F";
            }

            if (DateTime.Now >= new DateTime(2017, 5, 10))
            {
                session = "AO";
            }

            // Example: a date in 2014 in November gives session S2F and prefix CARAE, so
            // CARAE*BCOC_{year}_S2F_URGENT.
            string modele = annee <= 2015 ? StringExtensions.ToFormatInvariant("CARAE*BCOC_{0}_{1}_URGENT", annee.Notation4Chiffres, session) : StringExtensions.ToFormatInvariant("CAIAE*BCOC_{0}_{1}_URGENT", annee.Notation4Chiffres, session);


            CatalogueBonCommande modelesCommande = CatalogueBonCommande.NewInstance();
            if (!modelesCommande.BonExists(modele))
            {
                UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n'a été trouvée pour le type <Bon urgent>.");
                return;
            }

            BonCommande modeleCommande = modelesCommande.GetBon(modele);

            MajCommande majCommande = new MajCommande(modeleCommande, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Uses the same session and prefix rules as the PTGT handler, adds a _MANUEL suffix, and
        /// shows a message naming the Manuel type.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_OvCap_Manuel_Click(object sender, System.EventArgs e)
        {
            var annee = new Annee(DateTime.Now);
            string session = DateTime.Now.Month <= 6 ? "S1" : "S2";

            if (DateTime.Now.Month >= 10 & annee == 2014)
            {
                session = "S2F";
            }

            if (DateTime.Now >= new DateTime(2017, 5, 10))
            {
                session = "AO";
            }

            string modele = annee <= 2015 ? StringExtensions.ToFormatInvariant("CARAE*BCOC_{0}_{1}_MANUEL", annee.Notation4Chiffres, session) : StringExtensions.ToFormatInvariant("CAIAE*BCOC_{0}_{1}_MANUEL", annee.Notation4Chiffres, session);


            CatalogueBonCommande modelesCommande = CatalogueBonCommande.NewInstance();
            if (!modelesCommande.BonExists(modele))
            {
                UserMessage.MessageCritical("Aucune grille de saisie trouvée !", "Aucune grille de saisie active à la date du jour n'a été trouvée pour le type <Manuel>.");
                return;
            }

            BonCommande modeleCommande = modelesCommande.GetBon(modele);

            MajCommande majCommande = new MajCommande(modeleCommande, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Opens order entry for the BCBS prestation of the service 67 organisation, passing a
        /// start year alongside the dictionary.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_OvCap_BS_Click(object sender, System.EventArgs e)
        {
            // Only the service 67 organisation is used here; if it lacks the BCBS prestation, the
            // handler returns silently.
            Organisme organisme = Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67);
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme, "BCBS"))
            {
                return;
            }

            Lordaren.Facturation.Objets.Prestation factPrestation = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme, "BCBS");

            var initDictionary = new MajCommandeInitDictionary();

            if (CurrentUser.IsVelbeTro)
            {
                // Only IsVelbeTro users get the 2008 year. For other users the dictionary stays
                // empty and the form receives no year-to-service entries.
                initDictionary.Add(new Annee(2008), factPrestation);
            }

            // Start year: on or before 30 June 2008 it is the current year when the month is 7 or
            // less, and the next year otherwise, so December 2007 gives 2008 and March 2008 gives
            // 2008. After that date it is null.
            Annee anneeDepart = DateTime.Now <= new DateTime(2008, 6, 30) ? DateTime.Now.Month <= 7 ? new Annee(DateTime.Now.Year) : new Annee(DateTime.Now.Year + 1) : null;
            // The three-argument overload also receives the start year, which is null for any date
            // after 30 June 2008.
            MajCommande majCommande = new MajCommande(initDictionary, anneeDepart, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Same as the BS handler, but with the BCTT prestation.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_OvCap_TT_Click(object sender, System.EventArgs e)
        {
            Organisme organisme = Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67);
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme, "BCTT"))
            {
                return;
            }

            Lordaren.Facturation.Objets.Prestation factPrestation = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme, "BCTT");

            var initDictionary = new MajCommandeInitDictionary();

            if (CurrentUser.IsVelbeTro)
            {
                // Only IsVelbeTro users get the 2008 year. For other users the dictionary stays
                // empty.
                initDictionary.Add(new Annee(2008), factPrestation);
            }

            // Same start-year rule as the BS handler: null for any date after 30 June 2008.
            Annee anneeDepart = DateTime.Now <= new DateTime(2008, 6, 30) ? DateTime.Now.Month <= 7 ? new Annee(DateTime.Now.Year) : new Annee(DateTime.Now.Year + 1) : null;

            MajCommande majCommande = new MajCommande(initDictionary, anneeDepart, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Same as the BS handler, but with the BCNA prestation.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_OvCap_NA_Click(object sender, System.EventArgs e)
        {
            Organisme organisme = Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67);
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme, "BCNA"))
            {
                return;
            }

            Lordaren.Facturation.Objets.Prestation factPrestation = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme, "BCNA");

            var initDictionary = new MajCommandeInitDictionary();

            if (CurrentUser.IsVelbeTro)
            {
                // Only IsVelbeTro users get the 2008 year. For other users the dictionary stays
                // empty.
                initDictionary.Add(new Annee(2008), factPrestation);
            }

            Annee anneeDepart = DateTime.Now <= new DateTime(2008, 6, 30) ? DateTime.Now.Month <= 7 ? new Annee(DateTime.Now.Year) : new Annee(DateTime.Now.Year + 1) : null;

            MajCommande majCommande = new MajCommande(initDictionary, anneeDepart, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Opens ovine and caprine technical-support order entry over four ranges, 2007–2011, 2012,
        /// 2013–2015 and 2016–2017, each billed by a different service; the first service uses the
        /// code APTECHOV and the others use AP_TECH_OV.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_OvCap_AppTech_Click(object sender, EventArgs e)
        {
            Organisme organisme67 = Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67);
            Organisme organisme68 = Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia);
            Organisme organismeCara = Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara);
            Organisme organismeCaia = Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia);

            // All four prestations must exist, including the two filled only for IsVelbeTro users;
            // if any one is missing, the handler ends silently.
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme67, "APTECHOV"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme68, "AP_TECH_OV"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organismeCara, "AP_TECH_OV"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organismeCaia, "AP_TECH_OV"))
            {
                return;
            }

            Lordaren.Facturation.Objets.Prestation prestation1 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme67, "APTECHOV");
            Lordaren.Facturation.Objets.Prestation prestation2 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme68, "AP_TECH_OV");
            Lordaren.Facturation.Objets.Prestation prestation3 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organismeCara, "AP_TECH_OV");
            Lordaren.Facturation.Objets.Prestation prestation4 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organismeCaia, "AP_TECH_OV");

            var initDictionary = new MajCommandeInitDictionary();

            if (CurrentUser.IsVelbeTro)
            {
                // 2007–2011 and 2012 are limited to IsVelbeTro users. Other users see only 2013
                // onward.
                initDictionary.Fill(new Annee(2007), new Annee(2011), prestation1);
            }

            if (CurrentUser.IsVelbeTro)
            {
                // A one-year range, since start and end are both 2012.
                initDictionary.Fill(new Annee(2012), new Annee(2012), prestation2);
            }

            initDictionary.Fill(new Annee(2013), new Annee(2015), prestation3);
            // 2017 is the last year filled here, and no further Fill call follows, unlike the
            // intervention and porcine handlers.
            initDictionary.Fill(new Annee(2016), new Annee(2017), prestation4);

            MajCommande majCommande = new MajCommande(initDictionary, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Mirrors the bovine intervention handler with the same services and year ranges, using
        /// INTERV_OC and INT_OC in place of INTERV_BOV and INT_BOV.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_OvCap_IntervElev_Click(object sender, EventArgs e)
        {
            Organisme organisme67 = Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia);
            Organisme organisme68 = Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara);
            Organisme organismeCaia = Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia);

            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme67, "INTERV_OC"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme68, "INTERV_OC"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organismeCaia, "INTERV_OC"))
            {
                return;
            }
            Lordaren.Facturation.Objets.Prestation factPrestation67 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme67, "INTERV_OC");
            Lordaren.Facturation.Objets.Prestation factPrestation68 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme68, "INTERV_OC");
            Lordaren.Facturation.Objets.Prestation factPrestationGaldeNia = Lordaren.Facturation.Objets.Prestation.GetPrestation(organismeCaia, "INTERV_OC");
            Lordaren.Facturation.Objets.Prestation factPrestationGaldeNiaOvRegionaux = Lordaren.Facturation.Objets.Prestation.GetPrestation(organismeCaia, "INT_OC");

            var initDictionary = new MajCommandeInitDictionary();

            if (CurrentUser.IsVelbeTro)
            {
                // Only IsVelbeTro users get 2010–2012.
                initDictionary.Fill(new Annee(2010), new Annee(2012), factPrestation67);
            }

            initDictionary.Fill(new Annee(2013), new Annee(2015), factPrestation68);
            initDictionary.Fill(new Annee(2016), new Annee(2020), factPrestationGaldeNia);
            // INT_OC from Caia takes over from the year 2021, after INTERV_OC ends at 2020.
            initDictionary.Fill(new Annee(2021), factPrestationGaldeNiaOvRegionaux);

            MajCommande majCommande = new MajCommande(initDictionary, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }

        /// <summary>
        /// Opens porcine order entry with five prestations across four services, where the earliest
        /// two ranges are limited to IsVelbeTro users.
        /// </summary>
        private void Mnu_Fact_GestMat_SaisieBC_Porcins_Ipg_Click(object sender, EventArgs e)
        {
            Organisme organisme67 = Organisme.GetOrganisme(DalteRioGlobals.ServiceElevage67);
            Organisme organisme68 = Organisme.GetOrganisme(QuareliaGlobals.ServiceElevageQuarelia);
            Organisme organisme24 = Organisme.GetOrganisme(FenbeLorGlobals.ServiceElevageCara);
            Organisme organismeGaldeNia = Organisme.GetOrganisme(GaldeNiaGlobals.ServiceElevageCaia);

            // Every one of the four services must offer BCPO before any prestation is fetched; the
            // first one missing ends the handler with no message.
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme67, "BCPO"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme68, "BCPO"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organisme24, "BCPO"))
            {
                return;
            }
            if (!Lordaren.Facturation.Objets.Prestation.PrestationExists(organismeGaldeNia, "BCPO"))
            {
                return;
            }
            Lordaren.Facturation.Objets.Prestation factPrestation67 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme67, "BCPO");
            Lordaren.Facturation.Objets.Prestation factPrestation68 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme68, "BCPO");
            Lordaren.Facturation.Objets.Prestation factPrestation24 = Lordaren.Facturation.Objets.Prestation.GetPrestation(organisme24, "BCPO");
            Lordaren.Facturation.Objets.Prestation factPrestationGaldeNia = Lordaren.Facturation.Objets.Prestation.GetPrestation(organismeGaldeNia, "BCPO");
            // MATPO is Caia's second prestation, used for the entry that starts at 2021 in place
            // of its BCPO.
            Lordaren.Facturation.Objets.Prestation factPrestationGaldeNiaMateriel = Lordaren.Facturation.Objets.Prestation.GetPrestation(organismeGaldeNia, "MATPO");

            var initDictionary = new MajCommandeInitDictionary();

            if (CurrentUser.IsVelbeTro)
            {
                // 2006–2008 and 2009–2012 are limited to IsVelbeTro users. Other users start at
                // 2013.
                initDictionary.Fill(new Annee(2006), new Annee(2008), factPrestation67);
            }

            if (CurrentUser.IsVelbeTro)
            {
                initDictionary.Fill(new Annee(2009), new Annee(2012), factPrestation68);
            }

            // Users who are not IsVelbeTro start here: 2013–2015 is billed by the Cara service and
            // 2016–2020 by Caia.
            initDictionary.Fill(new Annee(2013), new Annee(2015), factPrestation24);
            initDictionary.Fill(new Annee(2016), new Annee(2020), factPrestationGaldeNia);
            initDictionary.Fill(new Annee(2021), factPrestationGaldeNiaMateriel);

            MajCommande majCommande = new MajCommande(initDictionary, _factureUIWorker);
            majCommande.MdiParent = this;
            majCommande.Show(GallaTor.Winforms.Core.InitialFormPosition.Center);
        }
    }
}
