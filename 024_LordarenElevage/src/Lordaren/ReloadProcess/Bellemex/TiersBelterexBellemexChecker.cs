/*
 * Checks one farmer record against BELLEMEX company, establishment and site data, and returns a
 * result object whose Result code and French user message name the first anomaly found. One async
 * method resolves four repositories from the injected service provider and loads the record. It
 * then descends a nested chain of lookups, where each deeper query depends on the entity the
 * previous level returned. Each anomaly is tested against the caller's ignore set with one shared
 * anomaly identifier. An anomaly that is not ignored returns at once; an ignored one leaves its
 * branch, skips every check nested beneath it, and ends at the closing assignment that marks the
 * record valid.
 */
using GallaTor.Extensions;
using Microsoft.Extensions.DependencyInjection;
using Lordaren.Core;
using Lordaren.Core.Entities;
using Lordaren.Core.StrongIds;
using Lordaren.Elevage.Core.Repositories;
using Lordaren.Elevage.Ipg.StrongIds;
using Lordaren.Elevage.Bellemex.Entities;
using Lordaren.Elevage.Bellemex.Repositories;

namespace Lordaren.ReloadProcess.Bellemex;

/// <summary>
/// Checks one livestock farmer's record against the BELLEMEX registry and stops at the first anomaly
/// that is not in the caller's ignore set. The checks run from coarse to fine: the record itself,
/// the linked company and its status, the holder number, SIREN and NUMAGRIN, then active
/// establishments and sites, and finally the matching site's establishment and company.
/// </summary>
public sealed class TiersBelterexBellemexChecker
{
    /// <summary>
    /// Used as a service locator: the four repositories are resolved from it on each call to
    /// CheckTiersAsync rather than held as fields.
    /// </summary>
    private readonly IServiceProvider _serviceProvider;

    public TiersBelterexBellemexChecker(IServiceProvider serviceProvider)
    {
        _serviceProvider = serviceProvider;
    }

    /// <summary>
    /// Returns a result whose Result and UserMessage describe either the first anomaly that is not
    /// ignored or, when nothing stopped the descent, TiersValide. Lookups are awaited one after
    /// another, so each level runs only after the previous entity is known.
    /// </summary>
    public async Task<TiersBellemexCheckResult> CheckTiersAsync(TiersId ti, AnomalieTiersSet ignoredAnomalies, CancellationToken cancellationToken)
    {
        // Both arguments are required. The ignore set may be empty, in which case every anomaly
        // found returns at once.
        ArgumentNullException.ThrowIfNull(ti);
        ArgumentNullException.ThrowIfNull(ignoredAnomalies);

        // GetRequiredService throws InvalidOperationException for a missing registration, so a
        // configuration gap fails here before any check runs.
        ITiersRepository tiRepo = _serviceProvider.GetRequiredService<ITiersRepository>();
        IEntrepriseBellemexRepository entRepo = _serviceProvider.GetRequiredService<IEntrepriseBellemexRepository>();
        IEtablissementBellemexRepository etabRepo = _serviceProvider.GetRequiredService<IEtablissementBellemexRepository>();
        ILieuGeographiqueBellemexRepository lgRepo = _serviceProvider.GetRequiredService<ILieuGeographiqueBellemexRepository>();

        // Result and UserMessage are overwritten by each branch reached, so only the last
        // assignment before returning is what the caller sees.
        TiersBellemexCheckResult res = new(ti);

        // One identifier for the whole record is paired with each result code in the Contains
        // calls below. The ignore set therefore decides per anomaly type for this record, not per
        // check position.
        AnoChepBellemexId anoId = new(ti, 1);

        // The values compared below come from this loaded entity. The holder number shown in the
        // first holder message and the site number matched later come from ti itself.
        Tiers? tEntity = await tiRepo.GetDernierByIdAsync(ti);
        // With no record there is nothing to compare. If TiersInconnu is ignored, control skips
        // the whole else branch and the record ends up reported as valid without any further
        // check.
        if (tEntity == null)
        {
            res.Result = TiersBellemexCheckResultType.TiersInconnu;
            res.UserMessage = "ERREUR : Le tiers {0} n'a pas pû être chargé.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable);
            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
        }
        else
        {
            // The company is looked up by the record's BELLEMEX code. A missing company is not an
            // error yet; whether it matters depends on the record type, checked below.
            EntrepriseBellemex? ent = await entRepo.GetByCodeBellemexAsync(tEntity.CodeBellemex, cancellationToken);
            if (ent != null)
            {
                // Kept on the result even when a later check fails, so the caller can see which
                // company was matched by code.
                res.Entreprise = ent;
            }

            // BELLEMEX enterprises are only required to be linked through the company code. One
            // with an active company passes every check, because the holder, identifier and site
            // checks below apply only to other record types.
            if (ent == null && ti.TypeTiers == TypologieTiers.EntrepriseBellemex)
            {
                // Reached only for BELLEMEX enterprise records. Other record types without a
                // company are handled by the holder check further down.
                res.Result = TiersBellemexCheckResultType.TiersSansCodeBellemex;
                res.UserMessage = "Le tiers <{0} - {1}> n'est pas rattaché à la Base BELLEMEX via son code entreprise <{2}>.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, tEntity.CodeBellemex);
                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
            }
            else if (ent != null && !ent.EstActif)
            {
                // An inactive company stops the descent for every record type, including BELLEMEX
                // enterprises, because the else branch holding the finer checks is then skipped.
                res.Result = TiersBellemexCheckResultType.CodeBellemexDesactive;
                res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> possède un statut \"Inactif\" dans BELLEMEX.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex);
                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
            }
            else
            {
                // A BELLEMEX enterprise with an active company skips this block and falls straight
                // through to TiersValide.
                if (ti.TypeTiers != TypologieTiers.EntrepriseBellemex)
                {
                    // A record of another type reaches this point with either an active company or
                    // no company at all. An empty code or a missing company is reported as an
                    // unlinked holder number, not as a missing company code.
                    if (string.IsNullOrEmpty(tEntity.CodeBellemex) || ent == null)
                    {
                        res.Result = TiersBellemexCheckResultType.TiersSansNumeroDetenteur;
                        // The holder number in this message is read from the identifier ti, not
                        // from the loaded record or the company.
                        res.UserMessage = "Le tiers <{0} - {1}> n'est pas rattaché à la Base BELLEMEX via son numéro de détenteur <FR {2}>.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ti.NumeroDetenteur);
                        if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                    }
                    else
                    {
                        // Counts BELLEMEX entries carrying the record's holder number, not the
                        // company's, and only a count of exactly one lets the checks continue. For
                        // example, a count of 2 gives DetenteurDoublon, and a count of 0 gives
                        // NumeroDetenteurImprevu even though a company was found by code.
                        int nbNumDetenteur = await entRepo.GetCountNumDetenteurAsync(tEntity.NumeroDetenteur, cancellationToken);
                        if (nbNumDetenteur == 0)
                        {
                            res.Result = TiersBellemexCheckResultType.NumeroDetenteurImprevu;
                            res.UserMessage = "Un comptage incohérent a été détecté dans la base BELLEMEX pour le détenteur <{2}> rattaché au tiers <{0} - {1}>.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.NumeroDetenteur);
                            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                        }
                        else if (nbNumDetenteur > 1)
                        {
                            res.Result = TiersBellemexCheckResultType.DetenteurDoublon;
                            res.UserMessage = "Le détenteur <{2}> lié au tiers <{0} - {1}> est rattaché à plusieurs fiches de la base BELLEMEX.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.NumeroDetenteur);
                            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                        }
                        else
                        {
                            // The three SIREN tests split the cases: only BELLEMEX has one, only
                            // the record has one, or both have one and they differ. Null and empty
                            // count alike, so two empty values pass on to NUMAGRIN. The comparison
                            // uses string !=, which is ordinal and case-sensitive, so "123 456
                            // 789" against "123456789" is a mismatch.
                            if (!string.IsNullOrEmpty(ent.Siren) && string.IsNullOrEmpty(tEntity.Siren))
                            {
                                res.Result = TiersBellemexCheckResultType.SirenBellemex;
                                res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> a un SIREN '{3}' alors que le tiers n'en a pas.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex, ent.Siren);
                                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                            }
                            else if (string.IsNullOrEmpty(ent.Siren) && !string.IsNullOrEmpty(tEntity.Siren))
                            {
                                res.Result = TiersBellemexCheckResultType.PasDeSirenBellemex;
                                res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> n'a pas de SIREN alors que le tiers en a un (SIREN : {3}).".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex, tEntity.Siren);
                                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                            }
                            else if (!string.IsNullOrEmpty(tEntity.Siren) && ent.Siren != tEntity.Siren)
                            {
                                // The first test of this condition is true only when both values
                                // are present, because the cases where just one side is empty were
                                // taken by the two branches above.
                                res.Result = TiersBellemexCheckResultType.MauvaisSirenBellemex;
                                res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> possède le SIREN '{4}' qui est différent de celui du tiers (SIREN : {3}).".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex, tEntity.Siren, ent.Siren);
                                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                            }
                            else if (!string.IsNullOrEmpty(ent.Numagrin) && string.IsNullOrEmpty(tEntity.Numagrin))
                            {
                                // NUMAGRIN follows the same three-case pattern and is reached only
                                // once SIREN agrees or is absent on both sides.
                                res.Result = TiersBellemexCheckResultType.NumagrinBellemex;
                                res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> a un NUMAGRIN '{3}' alors que le tiers n'en a pas.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex, ent.Numagrin);
                                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                            }
                            else if (string.IsNullOrEmpty(ent.Numagrin) && !string.IsNullOrEmpty(tEntity.Numagrin))
                            {
                                res.Result = TiersBellemexCheckResultType.PasDeNumagrinBellemex;
                                res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> n'a pas de NUMAGRIN alors que le tiers en a un (NUMAGRIN : {3}).".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex, tEntity.Numagrin);
                                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                            }
                            else if (!string.IsNullOrEmpty(tEntity.Numagrin) && ent.Numagrin != tEntity.Numagrin)
                            {
                                res.Result = TiersBellemexCheckResultType.MauvaisNumagrinBellemex;
                                res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> possède le NUMAGRIN '{4}' qui est différent de celui du tiers (NUMAGRIN : {3}).".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex, tEntity.Numagrin, ent.Numagrin);
                                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                            }
                            else
                            {
                                /**********************************************/
                                /* Analyse des établissements et de leur siret */
                                /**********************************************/

                                IReadOnlyCollection<EtablissementBellemex>? liEtabs = await etabRepo.GetAllByEntrepriseAsync(ent.Id, cancellationToken);
                                // A null list and an empty list are treated the same. The
                                // establishment and site checks run only once every company-level
                                // identifier agrees.
                                if (liEtabs == null || liEtabs.Count == 0)
                                {
                                    res.Result = TiersBellemexCheckResultType.AucunEtablissement;
                                    res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun établissement dans BELLEMEX.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex);
                                    if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                }
                                else
                                {
                                    // This is a deferred query. It filters liEtabs again each time
                                    // it is enumerated, here once by Any and again by the foreach
                                    // below.
                                    IEnumerable<EtablissementBellemex>? etabsActifs = from e in liEtabs where e.EstActif select e;
                                    if (etabsActifs == null || !etabsActifs.Any())
                                    {
                                        res.Result = TiersBellemexCheckResultType.AucunEtablissementActif;
                                        res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun établissement actif dans BELLEMEX.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex);
                                        if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                    }
                                    else
                                    {
                                        List<LieuGeographiqueBellemex>? liLieux = new();
                                        // Sites are collected only from active establishments, one
                                        // awaited query per establishment in order. Sites of
                                        // inactive establishments are never seen, so the later
                                        // site checks ignore them.
                                        foreach (EtablissementBellemex etabActif in etabsActifs)
                                        {
                                            IReadOnlyCollection<LieuGeographiqueBellemex>? lgGeo = await lgRepo.GetAllByEtablissementAsync(etabActif.Id, cancellationToken);
                                            // Null and empty results are skipped, so the list
                                            // grows only with sites that were actually returned.
                                            if (lgGeo != null && lgGeo.Count != 0) liLieux.AddRange(lgGeo);
                                        }

                                        if (liLieux.Count == 0)
                                        {
                                            // Also reported when every active establishment
                                            // returned null or an empty site list, even if the
                                            // company has establishments.
                                            res.Result = TiersBellemexCheckResultType.AucunLieuGeographique;
                                            res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun lieu géographique dans BELLEMEX.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex);
                                            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                        }
                                        else
                                        {
                                            // Deferred like the establishment filter: lg, and
                                            // lgNum below, run their filters again on each Any,
                                            // Count and ElementAtOrDefault call.
                                            IEnumerable<LieuGeographiqueBellemex>? lg = from l in liLieux where l.EstActif select l;
                                            if (lg == null || !lg.Any())
                                            {
                                                // Sites were found, but none of them is active.
                                                res.Result = TiersBellemexCheckResultType.AucunLieuGeographiqueActif;
                                                res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun lieu géographique actif dans BELLEMEX.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex);
                                                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                            }
                                            else
                                            {
                                                // The site number must equal "FR" followed by the
                                                // string form of ti.Numero, with no separator and
                                                // exact case. A Numero that renders as 123 matches
                                                // only the site number "FR123".
                                                IEnumerable<LieuGeographiqueBellemex>? lgNum = from l in lg where l.Numero == "FR" + ti.Numero select l;
                                                if (lgNum == null || !lgNum.Any())
                                                {
                                                    res.Result = TiersBellemexCheckResultType.LieuGeographiqueActifNonTrouve;
                                                    res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun lieu géographique actif avec le numéro <{3}> dans BELLEMEX.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.CodeBellemex, ti.Numero.ToString());
                                                    if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                }
                                                else if (lgNum.Count() > 1)
                                                {
                                                    // Two or more active sites with the same number are
                                                    // ambiguous, so no single establishment can be
                                                    // chosen from them.
                                                    res.Result = TiersBellemexCheckResultType.LieuGeographiqueActifDoublon;
                                                    res.UserMessage = "Le détenteur <{2}> lié au tiers <{0} - {1}> est rattaché à plusieurs lieux géographiques actifs avec le numéro <{3}> de la base BELLEMEX.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, ent.NumeroDetenteur, ti.Numero.ToString());
                                                    if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                }
                                                else
                                                {
                                                    // Exactly one site matches at this point, so the
                                                    // element is present and the null-forgiving use on
                                                    // the next line holds.
                                                    LieuGeographiqueBellemex? lgOk = lgNum.ElementAtOrDefault(0);

                                                    // The establishment is reloaded through the site's
                                                    // own link instead of being taken from liEtabs. A
                                                    // site whose EtablissementId the repository cannot
                                                    // resolve gives EtablissementInconnu.
                                                    EtablissementBellemex? eTrouve = await etabRepo.GetByIdAsync(lgOk!.EtablissementId, cancellationToken);
                                                    if (eTrouve == null)
                                                    {
                                                        res.Result = TiersBellemexCheckResultType.EtablissementInconnu;
                                                        res.UserMessage = "Une erreur s'est produite pour charger l'établissement <{2}> rattachée au lieu géographique <{0} - {1}>.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, lgOk.EtablissementId);
                                                        if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                    }
                                                    else
                                                    {
                                                        // SIRET and NUMAGRIT are compared against this
                                                        // single establishment with the same three-case
                                                        // pattern as the company identifiers: present only
                                                        // in BELLEMEX, present only on the record, or both
                                                        // present and different.
                                                        if (!string.IsNullOrEmpty(eTrouve.Siret) && string.IsNullOrEmpty(tEntity.Siret))
                                                        {
                                                            res.Result = TiersBellemexCheckResultType.SiretBellemex;
                                                            res.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> a un SIRET '{3}' alors que le tiers n'en a pas.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, eTrouve.EtablissementId, eTrouve.Siret);
                                                            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                        }
                                                        else if (string.IsNullOrEmpty(eTrouve.Siret) && !string.IsNullOrEmpty(tEntity.Siret))
                                                        {
                                                            res.Result = TiersBellemexCheckResultType.PasDeSiretBellemex;
                                                            res.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> n'a pas de SIRET alors que le tiers en a un (SIRET : {3}).".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, eTrouve.EtablissementId, tEntity.Siret);
                                                            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                        }
                                                        else if (!string.IsNullOrEmpty(tEntity.Siret) && eTrouve.Siret != tEntity.Siret)
                                                        {
                                                            // Both values are present here, because the two
                                                            // branches above already took the cases where only
                                                            // one side is empty.
                                                            res.Result = TiersBellemexCheckResultType.MauvaisSiretBellemex;
                                                            res.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> possède le SIRET '{4}' qui est différent de celui du tiers (SIRET : {3}).".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, eTrouve.EtablissementId, tEntity.Siret, eTrouve.Siret);
                                                            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                        }
                                                        else if (!string.IsNullOrEmpty(eTrouve.Numagrit) && string.IsNullOrEmpty(tEntity.Numagrit))
                                                        {
                                                            res.Result = TiersBellemexCheckResultType.NumagritBellemex;
                                                            res.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> a un NUMAGRIT '{3}' alors que le tiers n'en a pas.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, eTrouve.EtablissementId, eTrouve.Numagrit);
                                                            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                        }
                                                        else if (string.IsNullOrEmpty(eTrouve.Numagrit) && !string.IsNullOrEmpty(tEntity.Numagrit))
                                                        {
                                                            // Reached only once the SIRET values agree or are
                                                            // empty on both sides.
                                                            res.Result = TiersBellemexCheckResultType.PasDeNumagritBellemex;
                                                            res.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> n'a pas de NUMAGRIT alors que le tiers en a un (NUMAGRIT : {3}).".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, eTrouve.EtablissementId, tEntity.Numagrit);
                                                            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                        }
                                                        else if (!string.IsNullOrEmpty(tEntity.Numagrit) && eTrouve.Numagrit != tEntity.Numagrit)
                                                        {
                                                            res.Result = TiersBellemexCheckResultType.MauvaisNumagritBellemex;
                                                            res.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> possède le NUMAGRIT '{4}' qui est différent de celui du tiers (NUMAGRIT : {3}).".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, eTrouve.EtablissementId, tEntity.Numagrit, eTrouve.Numagrit);
                                                            if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                        }
                                                        else
                                                        {
                                                            // The site's company link is checked last. The site
                                                            // was found through ent's establishments, and this
                                                            // step confirms that the site itself points back to
                                                            // ent. For example, if ent has Id A but the site's
                                                            // EntrepriseId loads company B, the result is
                                                            // MauvaiseEntrepriseBellemex.
                                                            EntrepriseBellemex? eEnt = await entRepo.GetByIdAsync(lgOk.EntrepriseId, cancellationToken);
                                                            if (eEnt == null)
                                                            {
                                                                res.Result = TiersBellemexCheckResultType.EntrepriseInconnue;
                                                                // The message shows the raw EntId from the site's
                                                                // company link, since no company entity was loaded
                                                                // for it.
                                                                res.UserMessage = "Une erreur s'est produite pour charger l'entreprise <{2}> rattachée au lieu géographique <{0} - {1}>.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, lgOk.EntrepriseId.EntId);
                                                                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                            }
                                                            else if (ent.Id != eEnt.Id)
                                                            {
                                                                res.Result = TiersBellemexCheckResultType.MauvaiseEntrepriseBellemex;
                                                                // The site's company fills {2} and the company found
                                                                // by BELLEMEX code fills {3}.
                                                                res.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> est différente de l'entreprise Bellemex attendue ({3}).".ToFormatInvariant(ti.FormattedNumeroTiersInsecable, tEntity.Denomination, eEnt.Id, ent.Id);
                                                                if (!ignoredAnomalies.Contains(anoId, res.Result)) return res;
                                                            }
                                                        }
                                                    }
                                                }
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        // plus d'anomalies...
        res.Result = TiersBellemexCheckResultType.TiersValide;
        // Reached when no check found an anomaly, or when the anomaly found was ignored. In the
        // second case the earlier Result and message are replaced here, so the caller sees
        // TiersValide rather than the ignored anomaly.
        res.UserMessage = "Le tiers <{0}> est valide.".ToFormatInvariant(ti.FormattedNumeroTiersInsecable);
        return res;
    }
}
