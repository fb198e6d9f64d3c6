Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Moves the schema from version 55 to 56. It replaces the procedure that loads herds and
    ''' holders from outside department 67 into the CHEPID, CHEPAC, CHESPR, CHEPCO and PERSID
    ''' tables, points the import procedures at it, and reloads once.
    ''' </summary>
    Friend NotInheritable Class Version0055To0056Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Builds the updater by handing the base class a worker obtained from
        ''' BelterexDataWorker.NewInstance and a new BelterexDataChecker together with the version
        ''' pair. The class declares no fields of its own, so every instance queues the same
        ''' commands in FillSqlCommands.
        ''' </summary>
        Public Sub New()
            ' 55 and 56 are the source and target versions given to the base updater. They must
            ' match the class name and the neighbouring updaters' steps so the versions chain
            ' without a gap.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 55, 56)
        End Sub

        ''' <summary>
        ''' Commands run in queue order. The new procedure is created before the procedures that
        ''' call it are altered. The final EXEC of sp_SPTBAF_V_CHS is queued last, so it runs the
        ''' new bodies: it first cleans and recomputes CHS, which CHEPID reads through TypExp, and
        ''' then calls FillTableSigHors67 once. That single call refreshes all five tables.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' FillTableSigHors67 replaces this procedure. None of the procedure bodies queued
            ' below call it, so it can be dropped before they are altered.
            EnqueueDropProcedure("belterex.FillTableSIG68", False)

            ' The procedure reloads the five tables in a fixed pattern. It deletes every row whose
            ' COOC starts with 'X', then inserts rows stamped COOC = 'X' + two characters + '0',
            ' so a rerun replaces the previous load instead of duplicating it; a herd number
            ' starting '68' gives 'X680'. CHEPID and PERSID match addresses to RFCOPO on trimmed
            ' commune name plus postal code and skip four NUDEPA+NUCOMM codes. CHEPCO inserts each
            ' holder period with COSICO '1', then sets '0' on each herd's latest DADECO. PERSID's
            ' LEFT JOIN runs after its own DELETE, so it drops only holders already held in
            ' non-'X' rows.
            EnqueueWithInfo("CREATE PROCEDURE belterex.FillTableSigHors67" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "    /*---------------------------------------------------------*/" & Environment.NewLine &
                            "	/* Charge avec des données non 67 les tables SIG suivantes */" & Environment.NewLine &
                            "    /* CHEPID, CHEPAC, CHESPR, CHEPCO, PERSID                  */" & Environment.NewLine &
                            "	/* Utilise les tables SIG suivantes                        */" & Environment.NewLine &
                            "    /* ADR, CHS, PRD, PCO, RFCOPO                              */" & Environment.NewLine &
                            "    /*---------------------------------------------------------*/" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Chargement de CHEPID pour les autres departements à partir de ADR, CHS et RFCOPO */" & Environment.NewLine &
                            "     DELETE FROM belterex.CHEPID" & Environment.NewLine &
                            "     WHERE COOC like 'X%';" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CHEPID" & Environment.NewLine &
                            "     SELECT 'FR' AS COPACH," & Environment.NewLine &
                            "            a99.Cheptel AS NUCHEP," & Environment.NewLine &
                            "            a99.COPOST," & Environment.NewLine &
                            "            a99.NUDEPA," & Environment.NewLine &
                            "            a99.NUCOMM," & Environment.NewLine &
                            "            a99.Adresse AS ADRES1," & Environment.NewLine &
                            "            a99.Adresse2 AS ADRES2," & Environment.NewLine &
                            "            NULL AS TYEXPL," & Environment.NewLine &
                            "            '01/01/1950' AS DCRE," & Environment.NewLine &
                            "            '01/01/1950' AS DMAJ," & Environment.NewLine &
                            "            'X'+LEFT(a99.Cheptel,2)+'0' AS COOC," & Environment.NewLine &
                            "            'X' AS COSI," & Environment.NewLine &
                            "            '0' AS COSU," & Environment.NewLine &
                            "            ch.TypExp AS COTYEI" & Environment.NewLine &
                            "      FROM (SELECT copo.COPOST," & Environment.NewLine &
                            "                   copo.NUDEPA," & Environment.NewLine &
                            "                   copo.NUCOMM," & Environment.NewLine &
                            "                   ad.*" & Environment.NewLine &
                            "            FROM (SELECT c.COPOST," & Environment.NewLine &
                            "                        c.NUDEPA," & Environment.NewLine &
                            "                        c.NUCOMM," & Environment.NewLine &
                            "                        a.Cheptel AS Chep" & Environment.NewLine &
                            "                   FROM belterex.ADR a" & Environment.NewLine &
                            "                   INNER JOIN belterex.RFCOPO c" & Environment.NewLine &
                            "                   ON (LTRIM(RTRIM(a.Commune)) = LTRIM(RTRIM(c.LIBELO))) AND (a.CPostal = c.COPOST)" & Environment.NewLine &
                            "                   WHERE (a.Cheptel Not Like '67%')" & Environment.NewLine &
                            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68053')" & Environment.NewLine &
                            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68346')" & Environment.NewLine &
                            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68369')" & Environment.NewLine &
                            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68220')" & Environment.NewLine &
                            "                  ) AS copo" & Environment.NewLine &
                            "            INNER JOIN belterex.ADR ad" & Environment.NewLine &
                            "            ON copo.Chep = ad.Cheptel" & Environment.NewLine &
                            "           ) AS a99" & Environment.NewLine &
                            "      INNER JOIN belterex.CHS ch" & Environment.NewLine &
                            "      ON a99.Cheptel = ch.Cheptel;" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Chargement de CHEPAC des autres departements à partir de ADR et PCO */" & Environment.NewLine &
                            "     DELETE FROM belterex.CHEPAC" & Environment.NewLine &
                            "     WHERE COOC like 'X%';" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CHEPAC" & Environment.NewLine &
                            "     SELECT 'FR' AS COPACH," & Environment.NewLine &
                            "            a.Cheptel AS NUCHEP," & Environment.NewLine &
                            "            p.MinDtDeb AS DACRCH," & Environment.NewLine &
                            "            a.TDFin AS DACECH," & Environment.NewLine &
                            "            '0' AS COSICO," & Environment.NewLine &
                            "            '01/01/1950' AS DCRE," & Environment.NewLine &
                            "            '01/01/1950' AS DMAJ," & Environment.NewLine &
                            "            'X'+LEFT(a.Cheptel,2)+'0' AS COOC," & Environment.NewLine &
                            "            'X' AS COSI," & Environment.NewLine &
                            "            '0' AS COSU" & Environment.NewLine &
                            "     FROM belterex.ADR a" & Environment.NewLine &
                            "     INNER JOIN (SELECT MIN(TDDebut) AS MinDtDeb, Cheptel" & Environment.NewLine &
                            "                 FROM belterex.PCO" & Environment.NewLine &
                            "                 GROUP BY Cheptel) AS p" & Environment.NewLine &
                            "     ON (a.Cheptel = p.Cheptel)" & Environment.NewLine &
                            "     WHERE a.Departement<>'67';" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Chargement de CHESPR des autres departements à partir de PRD */" & Environment.NewLine &
                            "     DELETE FROM belterex.CHESPR" & Environment.NewLine &
                            "     WHERE COOC like 'X%';" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CHESPR" & Environment.NewLine &
                            "     SELECT p.CpCheptel AS COPACH," & Environment.NewLine &
                            "            p.Cheptel AS NUCHEP," & Environment.NewLine &
                            "            p.Espece AS COESPE," & Environment.NewLine &
                            "            p.TDDebPr AS DADEPR," & Environment.NewLine &
                            "            p.TDFinPr AS DAFIPR," & Environment.NewLine &
                            "            '01/01/1950' AS DCRE," & Environment.NewLine &
                            "            '01/01/1950' AS DMAJ," & Environment.NewLine &
                            "            'X'+LEFT(p.Cheptel,2)+'0' AS COOC," & Environment.NewLine &
                            "            'X' AS COSI," & Environment.NewLine &
                            "            '0' AS COSU" & Environment.NewLine &
                            "     FROM belterex.PRD p" & Environment.NewLine &
                            "     WHERE p.Cheptel NOT LIKE '67%';" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Chargement de CHEPCO des autres departements à partir de ADR et PCO */" & Environment.NewLine &
                            "     DELETE FROM belterex.CHEPCO" & Environment.NewLine &
                            "     WHERE COOC like 'X%';" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CHEPCO" & Environment.NewLine &
                            "     SELECT 'FR' AS COPACH," & Environment.NewLine &
                            "            a.Cheptel AS NUCHEP," & Environment.NewLine &
                            "            p.TDDebut AS DADECO," & Environment.NewLine &
                            "            SUBSTRING(p.Detenteur,2,10) AS NUDETE," & Environment.NewLine &
                            "            p.TDFin AS DAFICO," & Environment.NewLine &
                            "            '1' AS COSICO," & Environment.NewLine &
                            "            '01/01/1950' AS DCRE," & Environment.NewLine &
                            "            '01/01/1950' AS DMAJ," & Environment.NewLine &
                            "            'X'+LEFT(a.Cheptel,2)+'0' AS COOC," & Environment.NewLine &
                            "            'X' AS COSI," & Environment.NewLine &
                            "            '0' AS COSU" & Environment.NewLine &
                            "     FROM belterex.ADR a" & Environment.NewLine &
                            "     INNER JOIN belterex.PCO p" & Environment.NewLine &
                            "     ON p.Cheptel = a.Cheptel" & Environment.NewLine &
                            "     WHERE a.Departement<>'67';" & Environment.NewLine &
                            Environment.NewLine &
                            "     UPDATE c" & Environment.NewLine &
                            "     SET c.COSICO='0'" & Environment.NewLine &
                            "     FROM belterex.CHEPCO c" & Environment.NewLine &
                            "     INNER JOIN (SELECT MAX(cx.DADECO) AS DtMax, NUCHEP" & Environment.NewLine &
                            "     			 FROM belterex.CHEPCO cx" & Environment.NewLine &
                            "                 WHERE cx.NUCHEP NOT LIKE '67%'" & Environment.NewLine &
                            "                 GROUP BY cx.NUCHEP) AS cM" & Environment.NewLine &
                            "     ON ((c.NUCHEP=cM.NUCHEP) AND (c.DADECO=cM.DtMax));" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Chargement de PERSID des autres departements à partir de PCO et RFCOPO */" & Environment.NewLine &
                            "     DELETE FROM belterex.PERSID" & Environment.NewLine &
                            "     WHERE COOC like 'X%';" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.PERSID" & Environment.NewLine &
                            "      SELECT DISTINCT" & Environment.NewLine &
                            "            SUBSTRING(d99.Detenteur,2,10) AS NUPERS," & Environment.NewLine &
                            "            d99.Civil AS SICIVI," & Environment.NewLine &
                            "            d99.COPOST," & Environment.NewLine &
                            "            d99.NUDEPA," & Environment.NewLine &
                            "            d99.NUCOMM," & Environment.NewLine &
                            "            d99.Nom AS NORASO," & Environment.NewLine &
                            "            NULL AS PRENOM," & Environment.NewLine &
                            "            d99.Adresse AS ADRES1," & Environment.NewLine &
                            "            d99.Adresse2 AS ADRES2," & Environment.NewLine &
                            "            d99.Tel1 AS NUTELE," & Environment.NewLine &
                            "            '01/01/1950' AS DCRE," & Environment.NewLine &
                            "            '01/01/1950' AS DMAJ," & Environment.NewLine &
                            "            'X'+SUBSTRING(d99.Detenteur,2,2)+'0' AS COOC," & Environment.NewLine &
                            "            'X' AS COSI," & Environment.NewLine &
                            "            '0' AS COSU," & Environment.NewLine &
                            "            NULL AS NUSIPE," & Environment.NewLine &
                            "            'FR' AS COPRED," & Environment.NewLine &
                            "            d99.Detenteur AS DetenteurBDNI" & Environment.NewLine &
                            "      FROM (SELECT copo.COPOST," & Environment.NewLine &
                            "                   copo.NUDEPA," & Environment.NewLine &
                            "                   copo.NUCOMM," & Environment.NewLine &
                            "                   pers.DetenteurBDNI AS NuDetConnu," & Environment.NewLine &
                            "                   d.*" & Environment.NewLine &
                            "            FROM (SELECT c.COPOST," & Environment.NewLine &
                            "                        c.NUDEPA," & Environment.NewLine &
                            "                        c.NUCOMM," & Environment.NewLine &
                            "                        de.Detenteur AS NuDet" & Environment.NewLine &
                            "                   FROM belterex.PCO de" & Environment.NewLine &
                            "                   INNER JOIN belterex.RFCOPO c" & Environment.NewLine &
                            "                   ON (LTRIM(RTRIM(de.Commune)) = LTRIM(RTRIM(c.LIBELO))) AND (de.CPostal = c.COPOST)" & Environment.NewLine &
                            "                   WHERE (de.Cheptel Not Like '67%')" & Environment.NewLine &
                            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68053')" & Environment.NewLine &
                            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68346')" & Environment.NewLine &
                            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68369')" & Environment.NewLine &
                            "                     AND ((c.NUDEPA+c.NUCOMM) Not Like '68220')" & Environment.NewLine &
                            "                  ) AS copo" & Environment.NewLine &
                            "            INNER JOIN belterex.PCO d ON copo.NuDet = d.Detenteur" & Environment.NewLine &
                            "            LEFT JOIN belterex.PERSID pers ON copo.NuDet = pers.DetenteurBDNI" & Environment.NewLine &
                            "           ) AS d99" & Environment.NewLine &
                            "       WHERE ((d99.Cheptel not like '67%') AND (d99.NuDetConnu IS NULL));" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            ' Nothing queued in this step reads tmp.PERSID_HorsDep. PERSID now excludes known
            ' holders by joining on itself instead.
            EnqueueDropTable("tmp.PERSID_HorsDep", False)
            ' This drop comes after the CREATE and ALTER commands, and none of the bodies queued
            ' here call sp_SPTBAF_VS_DET.
            EnqueueDropProcedure("belterex.sp_SPTBAF_VS_DET", False)

            ' Drop des ancienne reprises

            ' sp_SPTBAF_V_ADR : -FillTableSigHors67
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_V_ADR" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Maj Sig Hors 67 */" & Environment.NewLine &
                            "     EXEC belterex.FillTableSigHors67;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' sp_SPTBAF_V_CHS : -FillTableSigHors67
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_V_CHS" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Nettoyage des valeurs 'null' dans les champs de type 'bit' */" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET AdhCCBV=0" & Environment.NewLine &
                            "  WHERE AdhCCBV IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET AdhFil=0" & Environment.NewLine &
                            "  WHERE AdhFil IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET AdhCIA=0" & Environment.NewLine &
                            "  WHERE AdhCIA IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET AdhGDS=0" & Environment.NewLine &
                            "  WHERE AdhGDS IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET AtelEngr=0" & Environment.NewLine &
                            "  WHERE AtelEngr IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET ProdComm=0" & Environment.NewLine &
                            "  WHERE ProdComm IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET ProdEmb=0" & Environment.NewLine &
                            "  WHERE ProdEmb IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GenVia=0" & Environment.NewLine &
                            "  WHERE GenVia IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GenLai=0" & Environment.NewLine &
                            "  WHERE GenLai IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET ProdRepro=0" & Environment.NewLine &
                            "  WHERE ProdRepro IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET NaisEngr=0" & Environment.NewLine &
                            "  WHERE NaisEngr IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET VacLai=0" & Environment.NewLine &
                            "  WHERE VacLai IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET VeauSSMer=0" & Environment.NewLine &
                            "  WHERE VeauSSMer IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET VeauSev=0" & Environment.NewLine &
                            "  WHERE VeauSev IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET CaprinLai=0" & Environment.NewLine &
                            "  WHERE CaprinLai IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET CaprinVia=0" & Environment.NewLine &
                            "  WHERE CaprinVia IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET Chevaux=0" & Environment.NewLine &
                            "  WHERE Chevaux IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET AviCuni=0" & Environment.NewLine &
                            "  WHERE AviCuni IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET Apicult=0" & Environment.NewLine &
                            "  WHERE Apicult IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET Piscicult=0" & Environment.NewLine &
                            "  WHERE Piscicult IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET FlagDAB=0" & Environment.NewLine &
                            "  WHERE FlagDAB IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET AdhCL=0" & Environment.NewLine &
                            "  WHERE AdhCL IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET OvinLai=0" & Environment.NewLine &
                            "  WHERE OvinLai IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET OvinVia=0" & Environment.NewLine &
                            "  WHERE OvinVia IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET PorcEngr=0" & Environment.NewLine &
                            "  WHERE PorcEngr IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET PorcNaisEng=0" & Environment.NewLine &
                            "  WHERE PorcNaisEng IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET PorcNais=0" & Environment.NewLine &
                            "  WHERE PorcNais IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET VeauBouc=0" & Environment.NewLine &
                            "  WHERE VeauBouc IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET NaisBrout=0" & Environment.NewLine &
                            "  WHERE NaisBrout IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET CodEdiRecap=0" & Environment.NewLine &
                            "  WHERE CodEdiRecap IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET BovPens=0" & Environment.NewLine &
                            "  WHERE BovPens IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET TypeRecap=0" & Environment.NewLine &
                            "  WHERE TypeRecap IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET RespIden=0" & Environment.NewLine &
                            "  WHERE RespIden IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET Habilit=0" & Environment.NewLine &
                            "  WHERE Habilit IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrpV=NULL" & Environment.NewLine &
                            "  WHERE ((GrpV='-0') OR (GrpV='00'));" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET AdhHCP=0" & Environment.NewLine &
                            "  WHERE AdhHCP IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET HabilR2=0" & Environment.NewLine &
                            "  WHERE HabilR2 IS NULL;" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Mise à jour des Champs Calculés sur la table */" & Environment.NewLine &
                            "  UPDATE belterex.CHS" & Environment.NewLine &
                            "  SET CodeINSEE = LEFT(Cheptel,5);" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrBovins='0', GrOvins='0', GrCaprins='0', GrPorcins='0'," & Environment.NewLine &
                            "  GrVolailleLapin='0', GrPisciculture='0', GrApiculture='0', GrEquins='0';" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrBovins = 1" & Environment.NewLine &
                            "  WHERE (AtelEngr='1')" & Environment.NewLine &
                            "  OR (ProdComm='1')" & Environment.NewLine &
                            "  OR (ProdEmb='1')" & Environment.NewLine &
                            "  OR (GenVia='1')" & Environment.NewLine &
                            "  OR (GenLai='1')" & Environment.NewLine &
                            "  OR (ProdRepro='1')" & Environment.NewLine &
                            "  OR (NaisEngr='1')" & Environment.NewLine &
                            "  OR (VacLai='1')" & Environment.NewLine &
                            "  OR (NaisBrout='1')" & Environment.NewLine &
                            "  OR (VeauBouc='1')" & Environment.NewLine &
                            "  OR (VeauSev='1')" & Environment.NewLine &
                            "  OR (VeauSSMer='1')" & Environment.NewLine &
                            "  OR (BovPens='1');" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrOvins = 1" & Environment.NewLine &
                            "  WHERE (OvinLai='1')" & Environment.NewLine &
                            "  OR (OvinVia='1');" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrCaprins = 1" & Environment.NewLine &
                            "  WHERE (CaprinLai='1')" & Environment.NewLine &
                            "  OR (CaprinVia='1');" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrOvins = 1" & Environment.NewLine &
                            "  WHERE (OvinLai='1')" & Environment.NewLine &
                            "  OR (OvinVia='1');" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrPorcins = 1" & Environment.NewLine &
                            "  WHERE (PorcEngr='1')" & Environment.NewLine &
                            "  OR (PorcNais='1')" & Environment.NewLine &
                            "  OR (PorcNaisEng='1');" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrVolailleLapin = 1" & Environment.NewLine &
                            "  WHERE (AviCuni='1');" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrPisciculture = 1" & Environment.NewLine &
                            "  WHERE (Piscicult='1');" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrApiculture = 1" & Environment.NewLine &
                            "  WHERE (Apicult='1');" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET GrEquins = 1" & Environment.NewLine &
                            "  WHERE (Chevaux='1');" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET AdhHCP = 1" & Environment.NewLine &
                            "  WHERE ((AdhCL='0') AND (AdhCCBV='0') AND (GrBovins='1'));" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET Categorie = 'HCP'" & Environment.NewLine &
                            "  WHERE ((AdhCL='0') AND (AdhCCBV='0') AND (AdhHCP='1'));" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET belterex.CHS.Categorie = 'CPL'" & Environment.NewLine &
                            "  WHERE ((AdhCL='1') AND (AdhCCBV='0') AND (AdhHCP='0'));" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET Categorie = 'CPV'" & Environment.NewLine &
                            "  WHERE ((AdhCL='0') AND (AdhCCBV='1') AND (AdhHCP='0'));" & Environment.NewLine &
                            Environment.NewLine &
                            "  UPDATE belterex.CHS SET Categorie = 'CPLV'" & Environment.NewLine &
                            "  WHERE ((AdhCL='1') AND (AdhCCBV='1') AND (AdhHCP='0'));" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Maj Sig Hors 67 */" & Environment.NewLine &
                            "  EXEC belterex.FillTableSigHors67;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' sp_SPTBAF_X_CHEPID : -FillTableSigHors67
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_X_CHEPID" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Maj Sig Hors 67 */" & Environment.NewLine &
                            "     EXEC belterex.FillTableSigHors67;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' sp_SPTBAF_X_CHEPAC : -FillTableSigHors67
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_X_CHEPAC" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Maj Sig Hors 67 */" & Environment.NewLine &
                            "     EXEC belterex.FillTableSigHors67;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' sp_SPTBAF_X_CHEPCO : -FillTableSigHors67
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_X_CHEPCO" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Maj Sig Hors 67 */" & Environment.NewLine &
                            "     EXEC belterex.FillTableSigHors67;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' sp_SPTBAF_X_CHESPR : +FillTableSigHors67
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_X_CHESPR" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Maj Sig Hors 67 */" & Environment.NewLine &
                            "     EXEC belterex.FillTableSigHors67;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' sp_SPTBAF_X_PERSID : -FillTableSigHors67
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_X_PERSID" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Maj Sig Hors 67 */" & Environment.NewLine &
                            "     EXEC belterex.FillTableSigHors67;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' sp_SPTBAF_VS_PCO : +FillTableSigHors67
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_VS_PCO" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Vidage des tables */" & Environment.NewLine &
                            "     TRUNCATE TABLE belterex.CONDUITE_CHEPTEL;" & Environment.NewLine &
                            "     TRUNCATE TABLE belterex.DETENTEUR;" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Remplissage belterex.CONDUITE_CHEPTEL */" & Environment.NewLine &
                            "     INSERT belterex.CONDUITE_CHEPTEL" & Environment.NewLine &
                            "           (PaysCheptel, NumCheptel," & Environment.NewLine &
                            "            PaysDetenteur, NumDetenteur," & Environment.NewLine &
                            "            DtDebut, DtFin," & Environment.NewLine &
                            "            Departement)" & Environment.NewLine &
                            "     SELECT Pays, Cheptel," & Environment.NewLine &
                            "            Pays, Detenteur," & Environment.NewLine &
                            "            TDDebut, TDFin," & Environment.NewLine &
                            "            Departement" & Environment.NewLine &
                            "     FROM belterex.PCO;" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Remplissage belterex.DETENTEUR */" & Environment.NewLine &
                            "     INSERT belterex.DETENTEUR" & Environment.NewLine &
                            "           (PaysDetenteur, NumDetenteur," & Environment.NewLine &
                            "            Civil, Nom," & Environment.NewLine &
                            "            Adresse, Adresse2," & Environment.NewLine &
                            "            CPostal, Commune," & Environment.NewLine &
                            "            Tel1)" & Environment.NewLine &
                            "     SELECT Pays, Detenteur," & Environment.NewLine &
                            "            Civil, Nom," & Environment.NewLine &
                            "            Adresse, Adresse2," & Environment.NewLine &
                            "            CPostal, Commune," & Environment.NewLine &
                            "            Tel1" & Environment.NewLine &
                            "     FROM belterex.PCO" & Environment.NewLine &
                            "     GROUP BY Pays, Detenteur," & Environment.NewLine &
                            "              Civil, Nom," & Environment.NewLine &
                            "              Adresse, Adresse2," & Environment.NewLine &
                            "              CPostal, Commune," & Environment.NewLine &
                            "              Tel1;" & Environment.NewLine &
                            Environment.NewLine &
                            "     UPDATE belterex.DETENTEUR" & Environment.NewLine &
                            "     SET Tel2=p.Tel2" & Environment.NewLine &
                            "     FROM belterex.DETENTEUR d INNER JOIN" & Environment.NewLine &
                            "     (SELECT Pays, Detenteur, Tel2" & Environment.NewLine &
                            "      FROM belterex.PCO" & Environment.NewLine &
                            "      WHERE Tel2 IS NOT NULL) as p" & Environment.NewLine &
                            "     ON ((d.PaysDetenteur=p.Pays) AND (d.NumDetenteur=p.Detenteur));" & Environment.NewLine &
                            Environment.NewLine &
                            "     UPDATE belterex.DETENTEUR" & Environment.NewLine &
                            "     SET Fax=p.Fax" & Environment.NewLine &
                            "     FROM belterex.DETENTEUR d INNER JOIN" & Environment.NewLine &
                            "     (SELECT Pays, Detenteur, Fax" & Environment.NewLine &
                            "      FROM belterex.PCO" & Environment.NewLine &
                            "      WHERE Fax IS NOT NULL) as p" & Environment.NewLine &
                            "     ON ((d.PaysDetenteur=p.Pays) AND (d.NumDetenteur=p.Detenteur));" & Environment.NewLine &
                            Environment.NewLine &
                            "     UPDATE belterex.DETENTEUR" & Environment.NewLine &
                            "     SET Courriel=p.Courriel" & Environment.NewLine &
                            "     FROM belterex.DETENTEUR d INNER JOIN" & Environment.NewLine &
                            "     (SELECT Pays, Detenteur, Courriel" & Environment.NewLine &
                            "      FROM belterex.PCO" & Environment.NewLine &
                            "      WHERE Courriel IS NOT NULL) as p" & Environment.NewLine &
                            "     ON ((d.PaysDetenteur=p.Pays) AND (d.NumDetenteur=p.Detenteur));" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Remplissage du Siren de la table belterex.DETENTEUR */" & Environment.NewLine &
                            "     EXEC belterex.FillDetenteurSiren;" & Environment.NewLine &
                            Environment.NewLine &
                            "     /* Maj Sig Hors 67 */" & Environment.NewLine &
                            "     EXEC belterex.FillTableSigHors67;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' sp_SPTBAF_VS_PRD : +FillTableSigHors67
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_VS_PRD" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Mise à jour de l’évolution des cheptels */" & Environment.NewLine &
                            "  EXEC stats.sp_ChercheNbCheptels;" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Mise à jour de effectifs bovins */" & Environment.NewLine &
                            "  EXEC stats.sp_Load_BOVINS_DETAIL_EFFECTIF;" & Environment.NewLine &
                            Environment.NewLine &
                            "  /* Maj Sig Hors 67 */" & Environment.NewLine &
                            "  EXEC belterex.FillTableSigHors67;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Force le rechargement des sig HARS67
            Enqueue("EXEC belterex.sp_SPTBAF_V_CHS;")
        End Sub

    End Class
End Namespace
