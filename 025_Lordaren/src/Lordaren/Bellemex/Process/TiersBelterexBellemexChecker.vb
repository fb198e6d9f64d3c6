' Checks one tiers against the BELLEMEX enterprise, establishments and geographic places linked to
' it, and returns a TiersBellemexCheckResult holding a result code and a French message for the
' user. CheckTiers runs its checks in a fixed order inside a single-branch Select block. The first
' check that fails sets Result and UserMessage and returns at once. If the ignore set holds that
' tiers number with that result, Exit Select instead skips every later check and the method falls
' through to IsValid. Enterprise-level checks apply to every tiers, while detenteur, identifier,
' establishment and place checks run only for tiers whose type is not EntrepriseBellemex. The only
' shared state is the single result object, which is created once and overwritten before each
' return.
Imports System.Diagnostics.CodeAnalysis
Imports Lordaren.InterServices.Extensions
Imports Lordaren.InterServices.Objets
Imports Lordaren.Bellemex.Objets
Imports GallaTor.Enumerables
Imports GallaTor.Extensions

Namespace Lordaren.Bellemex.Process
''' <summary>
''' Runs an ordered chain of checks between a tiers and its BELLEMEX enterprise and reports the first
''' anomaly that is not in the ignore set. The order sets the priority: an earlier anomaly hides any
''' later one.
''' </summary>
Public Class TiersBelterexBellemexChecker

    ' Contrôle la cohérence entre le tiers Belterex et l'entreprise BELLEMEX.
    Public Shared Function CheckTiers(ByVal ti As Tiers, ByVal ignoredAnomalies As AnomalieTiersSet) As TiersBellemexCheckResult
        ' Both arguments are required: the tiers supplies every compared value, and the ignore set
        ' is consulted after each anomaly is found.
        If ti Is Nothing Then Throw New ArgumentNullException("ti")
        If ignoredAnomalies Is Nothing Then Throw New ArgumentNullException("ignoredAnomalies")

        ' One result object is reused on every path, and each anomaly overwrites Result and
        ' UserMessage on it. When an anomaly is ignored, the IsValid tail at the end overwrites
        ' them again.
        Dim returnValue As New TiersBellemexCheckResult(ti)

        ' The linked enterprise may be Nothing. Checks before the type branch guard with IsNot
        ' Nothing, and inside the branch a Nothing value is caught as EntrepriseNoDetenteurLinked
        ' before any of its members are read.
        Dim ent As EntrepriseBellemex = ti.EntrepriseBellemex
        ' Select Case True with only a Case Else always enters its single branch. This gives Exit
        ' Select a target, so any nested If can jump straight to the IsValid tail.
        Select Case True
            Case Else
                ' This uses And, so both operands are evaluated, but neither one reads a member of
                ' ent. Only tiers typed EntrepriseBellemex are reported as unlinked here; other
                ' types without an enterprise are caught later as EntrepriseNoDetenteurLinked.
                If ent Is Nothing And ti.NumeroTiers.TypeTiers = TypeTiersEnum.EntrepriseBellemex Then
                    ' L'entreprise n'est pas liée à la base BELLEMEX.
                    returnValue.Result = TiersBellemexCheckResultType.EntrepriseNotLinked
                    ' Placeholder {2} takes the tiers' own CodeBellemex, because there is no
                    ' enterprise to read a code from.
                    returnValue.UserMessage = "Le tiers <{0} - {1}> n'est pas rattaché à la Base BELLEMEX via son code entreprise <{2}>." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ti.CodeBellemex)
                    ' An ignored anomaly does not move on to the next check. Exit Select leaves
                    ' the whole block, so the tiers is reported IsValid and no later check runs.
                    ' For example, ignoring EntrepriseNotLinked for a tiers hides every remaining
                    ' check for it.
                    If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                    Return returnValue
                End If

                ' Inactivity is tested before the three cessation dates, so an inactive enterprise
                ' that also has an end date is reported only as inactive. Ignoring
                ' EntrepriseInactive for it also hides the cessation.
                If ent IsNot Nothing AndAlso Not ent.EstActif Then
                    ' L'entreprise n'est pas active.
                    returnValue.Result = TiersBellemexCheckResultType.EntrepriseInactive
                    returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> possède un statut ""Inactif"" dans BELLEMEX." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex)
                    If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                    Return returnValue
                End If

                ' DateTime.MinValue marks an unset date. Any other value, whether past or future,
                ' counts as a cessation.
                If ent IsNot Nothing AndAlso ent.DateCessationJuridique <> DateTime.MinValue Then
                    ' L'entreprise a une cessation juridique.
                    returnValue.Result = TiersBellemexCheckResultType.EntrepriseCessationJuridique
                    ' ToShortDateString formats the date with the current thread culture.
                    returnValue.UserMessage = "Une date de cessation juridique ({1}) est renseignée au niveau de l'entreprise Bellemex <{0}>." _
                                            .ToFormatInvariant(ent.CodeBellemex, ent.DateCessationJuridique.ToShortDateString())
                    If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                    Return returnValue
                End If

                ' This is tested after the legal cessation date, so an enterprise with both dates
                ' set is reported for the legal one only.
                If ent IsNot Nothing AndAlso ent.DateCessationEconomique <> DateTime.MinValue Then
                    ' L'entreprise a une cessation économique.
                    returnValue.Result = TiersBellemexCheckResultType.EntrepriseCessationEconomique
                    returnValue.UserMessage = "Une date de cessation économique ({1}) est renseignée au niveau de l'entreprise Bellemex <{0}>." _
                                            .ToFormatInvariant(ent.CodeBellemex, ent.DateCessationEconomique.ToShortDateString())
                    If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                    Return returnValue
                End If

                ' This is reached only when neither the legal nor the economic cessation date is
                ' set.
                If ent IsNot Nothing AndAlso ent.DateFinActivite <> DateTime.MinValue Then
                    ' L'entreprise a une date de fin d'activité (IMPORTANT).
                    returnValue.Result = TiersBellemexCheckResultType.EntrepriseCessation
                    returnValue.UserMessage = "Une date de cessation ({1}) est renseignée au niveau de l'entreprise Bellemex <{0}>." _
                                            .ToFormatInvariant(ent.CodeBellemex, ent.DateFinActivite.ToShortDateString())
                    If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                    Return returnValue
                End If


                ' Everything below runs only for tiers whose type is not EntrepriseBellemex. A
                ' tiers of that type with a linked, active enterprise and no end dates is valid
                ' once the checks above pass.
                If ti.NumeroTiers.TypeTiers <> TypeTiersEnum.EntrepriseBellemex Then

                    ' This uses Or, so both sides are evaluated, but neither reads a member of
                    ' ent, so a Nothing enterprise does not throw here. An empty CodeBellemex and
                    ' a missing enterprise lead to the same anomaly.
                    If String.IsNullOrEmpty(ti.CodeBellemex) Or ent Is Nothing Then
                        ' Aucune entreprise n'est liée à la base BELLEMEX.
                        returnValue.Result = TiersBellemexCheckResultType.EntrepriseNoDetenteurLinked
                        ' Placeholder {2} takes the detenteur label from the tiers, because ent
                        ' may be Nothing at this point.
                        returnValue.UserMessage = "Le tiers <{0} - {1}> n'est pas rattaché à la Base BELLEMEX via son numéro de détenteur <{2}>." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ti.LibelleNumeroDetenteurSeul)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' ent is not Nothing here, because the check above either returned or left the
                    ' block whenever it was. A count of exactly 1 passes. A count of 0 is a
                    ' counting anomaly, and anything above 1 gives a separate one: a count of 3,
                    ' for example, gives EntrepriseToManyDetenteurLinked.
                    Dim detNum As Integer = ent.NombreOccurencesDetenteur
                    If detNum = 0 Then
                        ' Aucun détenteur rattaché n'a été trouvé, il s'agit d'une erreur de comptage. 
                        returnValue.Result = TiersBellemexCheckResultType.EntrepriseIncorrectNumberOfDetenteurLinked
                        returnValue.UserMessage = "Un comptage incohérent a été détecté dans la base BELLEMEX pour le détenteur <{2}> rattaché au tiers <{0} - {1}>." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.NumeroDetenteur)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    ElseIf detNum > 1 Then
                        ' Trop de détenteurs ont été trouvés. 
                        returnValue.Result = TiersBellemexCheckResultType.EntrepriseToManyDetenteurLinked
                        returnValue.UserMessage = "Le détenteur <{2}> lié au tiers <{0} - {1}> est rattaché à plusieurs fiches de la base BELLEMEX." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.NumeroDetenteur)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If


                    ' Vérifications des numéros.
                    If Not String.IsNullOrEmpty(ent.Siren) And String.IsNullOrEmpty(ti.Siren) Then
                        ' Le siren n'est pas renseigneé pour le tiers.
                        returnValue.Result = TiersBellemexCheckResultType.TiersNoSiren
                        ' The identifier checks compare the enterprise's values with the tiers'
                        ' values, and they come after the detenteur count checks, so they only see
                        ' an enterprise with exactly one detenteur.
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> a un SIREN '{3}' alors que le tiers n'en a pas." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex, ent.Siren)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' This mirrors the previous test. If ent.Siren is "123" and ti.Siren is empty,
                    ' the previous test fires; with the two values swapped, this one fires.
                    If String.IsNullOrEmpty(ent.Siren) And Not String.IsNullOrEmpty(ti.Siren) Then
                        ' Le siren n'est pas renseigneé pour l'entreprise.
                        returnValue.Result = TiersBellemexCheckResultType.EntrepriseNoSiren
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> n'a pas de SIREN alors que le tiers en a un (SIREN : {3})." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex, ti.Siren)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' The two tests above leave only two cases: both SIRENs empty or both filled.
                    ' So this comparison only ever compares two filled values, and two empty
                    ' values pass. The same three-step pattern is repeated for NUMAGRIN, SIRET and
                    ' NUMAGRIT.
                    If Not String.IsNullOrEmpty(ti.Siren) And ent.Siren <> ti.Siren Then
                        ' Le siren est différent du tiers.
                        returnValue.Result = TiersBellemexCheckResultType.EntrepriseBadSiren
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> possède le SIREN '{4}' qui est différent de celui du tiers (SIREN : {3})." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex, ti.Siren, ent.Siren)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    If Not String.IsNullOrEmpty(ent.Numagrin) And String.IsNullOrEmpty(ti.Numagrin) Then
                        ' Le NUMAGRIN n'est pas renseigneé pour le tiers.
                        returnValue.Result = TiersBellemexCheckResultType.TiersNoNumagrin
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> a un NUMAGRIN '{3}' alors que le tiers n'en a pas." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex, ent.Numagrin)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    If String.IsNullOrEmpty(ent.Numagrin) And Not String.IsNullOrEmpty(ti.Numagrin) Then
                        ' Le NUMAGRIN n'est pas renseigneé pour l'entreprise.
                        returnValue.Result = TiersBellemexCheckResultType.EntrepriseNoNumagrin
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> n'a pas de NUMAGRIN alors que le tiers en a un (NUMAGRIN : {3})." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex, ti.Numagrin)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' As with SIREN, reaching this line means both NUMAGRIN values are either
                    ' empty or filled, and only filled values are compared.
                    If Not String.IsNullOrEmpty(ti.Numagrin) And ent.Numagrin <> ti.Numagrin Then
                        ' Le NUMAGRIN est différent du tiers.
                        returnValue.Result = TiersBellemexCheckResultType.EntrepriseBadNumagrin
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> possède le NUMAGRIN '{4}' qui est différent de celui du tiers (NUMAGRIN : {3})." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex, ti.Numagrin, ent.Numagrin)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' Vérification de l'établissement.
                    Dim etabCol = EtablissementCollection.Load(ent)
                    ' Establishments are loaded from the linked enterprise only after every
                    ' enterprise-level and identifier check has passed. A Nothing collection and
                    ' an empty one give the same anomaly.
                    If etabCol Is Nothing OrElse etabCol.Count = 0 Then
                        ' Aucun établissement trouvé. 
                        returnValue.Result = TiersBellemexCheckResultType.EntrepriseNoEtablissement
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun établissement dans BELLEMEX." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' Where is deferred, so the EstActif filter runs again each time activeEtabs
                    ' is enumerated: once by Any below and again by the For Each loop. The Any
                    ' test is what catches a collection with no active establishment.
                    Dim activeEtabs As IEnumerable(Of Etablissement) = etabCol.
                                                                       Where(Function(e) e.EstActif)
                    If activeEtabs Is Nothing OrElse Not activeEtabs.Any Then
                        returnValue.Result = TiersBellemexCheckResultType.EntrepriseNoEtablissementActif
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun établissement actif dans BELLEMEX." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' Collects the geographic places of every active establishment into one flat
                    ' list. An establishment whose load returns Nothing, or returns an empty
                    ' collection, adds nothing.
                    Dim allLg As New List(Of LieuGeographique)
                    For Each etb As Etablissement In activeEtabs
                        Dim lgCol As LieuGeographiqueCollection = Nothing
                        ' Runs one load per active establishment, so the number of loads grows
                        ' with the number of active establishments.
                        lgCol = LieuGeographiqueCollection.Load(etb)
                        If lgCol IsNot Nothing AndAlso lgCol.Count <> 0 Then
                            allLg.AddRange(lgCol)
                        End If
                    Next

                    ' S'il n'y a pas de lieu géographique.
                    If allLg.Count = 0 Then
                        ' This is reported only when no active establishment has any place at all,
                        ' whether active or not; the next check filters for active places.
                        returnValue.Result = TiersBellemexCheckResultType.EtablissementNoLieuGeographique
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun lieu géographique dans BELLEMEX." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' Deferred like activeEtabs: each enumeration re-filters allLg, here through
                    ' Any and later through the number filter and Count.
                    Dim activeLg As IEnumerable(Of LieuGeographique) = allLg.
                                                                       Where(Function(lg) lg.EstActif)
                    If activeLg Is Nothing OrElse Not activeLg.Any Then
                        returnValue.Result = TiersBellemexCheckResultType.EtablissementNoLieuGeographiqueActif
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun lieu géographique actif dans BELLEMEX." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' NOUVELLE VERIFICATION. CODECHEPTEL DOIT ÊTRE RENSEIGNÉ.
                    Dim activeWithCheptel As IEnumerable(Of LieuGeographique) = activeLg.
                                                                       Where(Function(lg) lg.Numero = ti.NumeroTiers.ToString)
                    ' A place matches when its Numero equals the text of ti.NumeroTiers.ToString
                    ' exactly, so an active place with a different number does not count. Exactly
                    ' one match is required: none gives
                    ' EtablissementNoLieuGeographiqueActifWithCheptel, and two or more give
                    ' EtablissementToManyLieuGeographiqueActifWithCheptel.
                    If activeWithCheptel Is Nothing OrElse Not activeWithCheptel.Any Then
                        returnValue.Result = TiersBellemexCheckResultType.EtablissementNoLieuGeographiqueActifWithCheptel
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> ne possède aucun lieu géographique actif avec le numéro <{3}> dans BELLEMEX." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.CodeBellemex, ti.NumeroTiers.ToString)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    Else
                        ' Count enumerates the chained deferred filters over allLg once more.
                        If activeWithCheptel.Count > 1 Then
                            ' Trop de lieux géographiques ont été trouvés.  IMPOSSIBLE
                            returnValue.Result = TiersBellemexCheckResultType.EtablissementToManyLieuGeographiqueActifWithCheptel
                            ' Placeholder {2} is the enterprise's detenteur number, and {3} is the
                            ' tiers number text that matched more than one place.
                            returnValue.UserMessage = "Le détenteur <{2}> lié au tiers <{0} - {1}> est rattaché à plusieurs lieux géographiques actifs avec le numéro <{3}> de la base BELLEMEX." _
                                                .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, ent.NumeroDetenteur, ti.NumeroTiers.ToString)
                            If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                            Return returnValue
                        End If
                    End If

                    ' Chargement de l'établissement et du lieu géographique.
                    Dim lg01 As LieuGeographique = activeWithCheptel(0)
                    ' lg01 is the first element of the filtered places, and only one place is left
                    ' when this line is reached. Its establishment is loaded again by id rather
                    ' than taken from activeEtabs. If that load returns Nothing, the result is
                    ' LieuGeographiqueNoEtablissement.
                    Dim etb01 As Etablissement = Etablissement.LoadId(lg01.EtablissementId)

                    If etb01 Is Nothing Then
                        ' l'établissement n'est pas chargé.
                        returnValue.Result = TiersBellemexCheckResultType.LieuGeographiqueNoEtablissement
                        ' Placeholder {2} takes the place's EtablissementId, because no
                        ' establishment object is available.
                        returnValue.UserMessage = "Une erreur s'est produite pour charger l'établissement <{2}> rattachée au lieu géographique <{0} - {1}>." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, lg01.EtablissementId)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If
                    ' The establishment's cessation is checked before the place's cessation; both
                    ' use DateTime.MinValue to mean unset.
                    If etb01.DateCessation <> DateTime.MinValue Then
                        ' L'établissement a une date de cessation.
                        returnValue.Result = TiersBellemexCheckResultType.EtablissementCessation
                        returnValue.UserMessage = "Une date de cessation ({1}) est renseignée au niveau de l'établissement Bellemex <{0}>." _
                                            .ToFormatInvariant(etb01.EtablissementId, etb01.DateCessation.ToShortDateString())
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' The place is known to be active, but an active place with a cessation date
                    ' is still reported.
                    If lg01.DateCessation <> DateTime.MinValue Then
                        ' Le lieu géographique a une dateCessation.
                        returnValue.Result = TiersBellemexCheckResultType.LieuGeographiqueCessation
                        returnValue.UserMessage = "Une date de cessation ({1}) est renseignée au niveau du lieu géographique Bellemex <{0}>." _
                                        .ToFormatInvariant(lg01.CodeIdentification, lg01.DateCessation.ToShortDateString())
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' SIRET and NUMAGRIT are compared against the reloaded establishment etb01,
                    ' not the enterprise, in the same three-step order used for SIREN and
                    ' NUMAGRIN.
                    If Not String.IsNullOrEmpty(etb01.Siret) And String.IsNullOrEmpty(ti.Siret) Then
                        ' Le siret n'est pas renseigneé pour le tiers.
                        returnValue.Result = TiersBellemexCheckResultType.TiersNoSiret
                        returnValue.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> a un SIRET '{3}' alors que le tiers n'en a pas." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, etb01.EtablissementId, etb01.Siret)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    If String.IsNullOrEmpty(etb01.Siret) And Not String.IsNullOrEmpty(ti.Siret) Then
                        ' Le siret n'est pas renseigneé pour l'établissement.
                        returnValue.Result = TiersBellemexCheckResultType.EtablissementNoSiret
                        returnValue.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> n'a pas de SIRET alors que le tiers en a un (SIRET : {3})." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, etb01.EtablissementId, ti.Siret)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' Both SIRETs are either empty or filled at this point, so only two filled
                    ' values can differ here.
                    If Not String.IsNullOrEmpty(ti.Siret) And etb01.Siret <> ti.Siret Then
                        ' Le siret est différent du tiers.
                        returnValue.Result = TiersBellemexCheckResultType.EtablissementBadSiret
                        returnValue.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> possède le SIRET '{4}' qui est différent de celui du tiers (SIRET : {3})." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, etb01.EtablissementId, ti.Siret, etb01.Siret)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    If Not String.IsNullOrEmpty(etb01.Numagrit) And String.IsNullOrEmpty(ti.Numagrit) Then
                        ' Le NUMAGRIT n'est pas renseigneé pour le tiers.
                        returnValue.Result = TiersBellemexCheckResultType.TiersNoNumagrit
                        returnValue.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> a un NUMAGRIT '{3}' alors que le tiers n'en a pas." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, etb01.EtablissementId, etb01.Numagrit)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    If String.IsNullOrEmpty(etb01.Numagrit) And Not String.IsNullOrEmpty(ti.Numagrit) Then
                        ' Le NUMAGRIT n'est pas renseigneé pour l'établissement.
                        returnValue.Result = TiersBellemexCheckResultType.EtablissementNoNumagrit
                        returnValue.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> n'a pas de NUMAGRIT alors que le tiers en a un (NUMAGRIT : {3})." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, etb01.EtablissementId, ti.Numagrit)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' This is the last identifier check. A tiers that passes it still needs its
                    ' place to point back to the same enterprise.
                    If Not String.IsNullOrEmpty(ti.Numagrit) And etb01.Numagrit <> ti.Numagrit Then
                        ' Le NUMAGRIT est différent du tiers.
                        returnValue.Result = TiersBellemexCheckResultType.EtablissementBadNumagrit
                        returnValue.UserMessage = "L'établissement Bellemex <{2}> rattachée au tiers <{0} - {1}> possède le NUMAGRIT '{4}' qui est différent de celui du tiers (NUMAGRIT : {3})." _
                                           .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, etb01.EtablissementId, ti.Numagrit, etb01.Numagrit)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' Chargement de l'entreprise.
                    Dim lgEnt As EntrepriseBellemex = EntrepriseBellemex.LoadEntId(lg01.EntrepriseId)
                    ' The place's enterprise is loaded from its own EntrepriseId. If that load
                    ' returns Nothing, the result is LieuGeographiqueNoEnterprise.
                    If lgEnt Is Nothing Then
                        ' Le chargement de l'entreprise échoué.
                        returnValue.Result = TiersBellemexCheckResultType.LieuGeographiqueNoEnterprise
                        returnValue.UserMessage = "Une erreur s'est produite pour charger l'entreprise <{2}> rattachée au lieu géographique <{0} - {1}>." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, lg01.EntrepriseId)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If

                    ' The enterprises are matched by ExternalTableId, not by object reference or
                    ' CodeBellemex. The message shows the place's enterprise code as {2} and the
                    ' tiers' enterprise code as the expected value {3}.
                    If ent.ExternalTableId <> lgEnt.ExternalTableId Then
                        ' Le lieu géographique n'est pas rattachée à la bonne entreprise.
                        returnValue.Result = TiersBellemexCheckResultType.LieuGeographiqueNotCorrectEnterprise
                        returnValue.UserMessage = "L'entreprise Bellemex <{2}> rattachée au tiers <{0} - {1}> est différente de l'entreprise Bellemex attendue ({3})." _
                                            .ToFormatInvariant(ti.FormattedNumeroTiersInsecable, ti.Denomination, lgEnt.CodeBellemex, ent.CodeBellemex)
                        If ignoredAnomalies.Contains(ti.NumeroTiers, returnValue.Result) Then Exit Select
                        Return returnValue
                    End If
                End If
        End Select

        ' This point is reached either when every applicable check passed or when an ignored
        ' anomaly triggered Exit Select. Both cases set IsValid, so an ignored anomaly leaves no
        ' trace in the returned object.
        returnValue.Result = TiersBellemexCheckResultType.IsValid
        returnValue.UserMessage = "Le tiers <{0}> est valide." _
                                    .ToFormatInvariant(ti.FormattedNumeroTiersInsecable)
        Return returnValue
    End Function

End Class
' Représentation du résultat du contrôle.
Public NotInheritable Class TiersBellemexCheckResult
    ''' <summary>
    ''' Holds the enum's default value until CheckTiers assigns it; CheckTiers assigns it on every
    ''' path that returns.
    ''' </summary>
    Public Property Result As TiersBellemexCheckResultType
    Public Property UserMessage As String
    ''' <summary>
    ''' Set only by the constructor, and never changed afterwards.
    ''' </summary>
    Public ReadOnly Property Tiers As Tiers
    Public ReadOnly Property FormattedNumeroTiers As String
        Get
            ' Returns an empty string instead of throwing when the result was built with a Nothing
            ' tiers. The constructor allows that, though CheckTiers never passes Nothing.
            If Tiers Is Nothing Then
                Return String.Empty
            Else
                Return Tiers.FormattedNumeroTiers
            End If
        End Get
    End Property
    ''' <summary>
    ''' True only for IsValid, which CheckTiers also returns when the first anomaly found was in the
    ''' ignore set.
    ''' </summary>
    Public ReadOnly Property Passed As Boolean
        Get
            Return Result = TiersBellemexCheckResultType.IsValid
        End Get
    End Property

    ''' <summary>
    ''' Only the tiers is set here. Result and UserMessage are left for CheckTiers to fill in.
    ''' </summary>
    Public Sub New(ByVal ti As Tiers)
        Me.Tiers = ti
    End Sub
End Class

End Namespace
