Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Upgrade step 89 to 90: rewrites FillTableSigHors67, which reloads herd and holder tables
    ''' with rows from departments other than 67. It also rebuilds the ear tag views that sit on
    ''' V_BOUCLES_BOVINES.
    ''' </summary>
    Friend NotInheritable Class Version0089To0090Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' FillSqlCommands queues one ALTER PROCEDURE, then three view drops, one ALTER VIEW and
        ''' three CREATE VIEW, in that order. FillTableSigHors67 can be rerun. Each table first
        ''' loses the rows whose COOC starts with 'X'. Each row it inserts gets COOC 'X', then two
        ''' department digits, then '0', so a Cheptel starting '68' gives 'X680', and the next run
        ''' replaces that row instead of doubling it. PERSID takes those digits from characters 2
        ''' and 3 of Detenteur. It skips holders whose Detenteur still appears as DetenteurBDNI in
        ''' PERSID after the delete.
        ''' </summary>
        Public Sub New()
            ' 89 and 90 must match the class name and the starting version of the following step.
            MyBase.New(BelterexDataWorker.NewInstance, _
                       New BelterexDataChecker, 89, 90)
        End Sub


        ''' <summary>
        ''' ALTER PROCEDURE and ALTER VIEW need FillTableSigHors67 and V_BOUCLES_BOVINES to exist
        ''' already, and this step fails on a database without them. Unlike a drop and create, ALTER
        ''' keeps the permissions already granted on them.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            '-- Modification de la procedure FillTableSigHors67
            EnqueueWithInfo("ALTER PROCEDURE belterex.FillTableSigHors67" & Environment.NewLine & _
                                "AS" & Environment.NewLine & _
                                "BEGIN" & Environment.NewLine & Environment.NewLine & _
                                "    /*---------------------------------------------------------*/" & Environment.NewLine & _
                                "    /* Charge avec des données non 67 les tables SIG suivantes */" & Environment.NewLine & _
                                "    /* CHEPID, CHEPAC, CHESPR, CHEPCO, PERSID                  */" & Environment.NewLine & _
                                "    /* Utilise les tables SIG suivantes                        */" & Environment.NewLine & _
                                "    /* ADR, CHS, PRD, PCO, RFCOPO                              */" & Environment.NewLine & _
                                "    /*---------------------------------------------------------*/" & Environment.NewLine & Environment.NewLine & _
                                "     /* Chargement de CHEPID pour les autres departements à partir de ADR, CHS et RFCOPO */" & Environment.NewLine & _
                                "     DELETE FROM belterex.CHEPID" & Environment.NewLine & _
                                "     WHERE COOC like 'X%';" & Environment.NewLine & Environment.NewLine & _
                                "     INSERT INTO belterex.CHEPID" & Environment.NewLine & _
                                "     SELECT 'FR' AS COPACH," & Environment.NewLine & _
                                "            a99.Cheptel AS NUCHEP," & Environment.NewLine & _
                                "            a99.COPOST," & Environment.NewLine & _
                                "            a99.NUDEPA," & Environment.NewLine & _
                                "            a99.NUCOMM," & Environment.NewLine & _
                                "            a99.Adresse AS ADRES1," & Environment.NewLine & _
                                "            a99.Adresse2 AS ADRES2," & Environment.NewLine & _
                                "            NULL AS TYEXPL," & Environment.NewLine & _
                                "            '01/01/1950' AS DCRE," & Environment.NewLine & _
                                "            '01/01/1950' AS DMAJ," & Environment.NewLine & _
                                "            'X'+LEFT(a99.Cheptel,2)+'0' AS COOC," & Environment.NewLine & _
                                "            'X' AS COSI," & Environment.NewLine & _
                                "            '0' AS COSU," & Environment.NewLine & _
                                "            ch.TypExp AS COTYEI" & Environment.NewLine & _
                                "      FROM (SELECT copo.COPOST," & Environment.NewLine & _
                                "                   copo.NUDEPA," & Environment.NewLine & _
                                "                   copo.NUCOMM," & Environment.NewLine & _
                                "                   ad.*" & Environment.NewLine & _
                                "            FROM (SELECT c.COPOST," & Environment.NewLine & _
                                "                        c.NUDEPA," & Environment.NewLine & _
                                "                        c.NUCOMM," & Environment.NewLine & _
                                "                        a.Cheptel AS Chep" & Environment.NewLine & _
                                "                   FROM belterex.ADR a" & Environment.NewLine & _
                                "                   INNER JOIN belterex.RFCOPO c" & Environment.NewLine & _
                                "                   ON (LTRIM(RTRIM(a.Commune)) = LTRIM(RTRIM(c.LIBELO))) AND (a.CPostal = c.COPOST) AND (LEFT(a.Cheptel, 5) = (c.NUDEPA+c.NUCOMM))" & Environment.NewLine & _
                                "                   WHERE (a.Cheptel Not Like '67%')" & Environment.NewLine & _
                                "                  ) AS copo" & Environment.NewLine & _
                                "            INNER JOIN belterex.ADR ad" & Environment.NewLine & _
                                "            ON copo.Chep = ad.Cheptel" & Environment.NewLine & _
                                "           ) AS a99" & Environment.NewLine & _
                                "      INNER JOIN belterex.CHS ch" & Environment.NewLine & _
                                "      ON a99.Cheptel = ch.Cheptel;" & Environment.NewLine & Environment.NewLine & _
                                "     /* Chargement de CHEPAC des autres departements à partir de ADR et PCO */" & Environment.NewLine & _
                                "     DELETE FROM belterex.CHEPAC" & Environment.NewLine & _
                                "     WHERE COOC like 'X%';" & Environment.NewLine & Environment.NewLine & _
                                "     INSERT INTO belterex.CHEPAC" & Environment.NewLine & _
                                "     SELECT 'FR' AS COPACH," & Environment.NewLine & _
                                "            a.Cheptel AS NUCHEP," & Environment.NewLine & _
                                "            p.MinDtDeb AS DACRCH," & Environment.NewLine & _
                                "            a.TDFin AS DACECH," & Environment.NewLine & _
                                "            '0' AS COSICO," & Environment.NewLine & _
                                "            '01/01/1950' AS DCRE," & Environment.NewLine & _
                                "            '01/01/1950' AS DMAJ," & Environment.NewLine & _
                                "            'X'+LEFT(a.Cheptel,2)+'0' AS COOC," & Environment.NewLine & _
                                "            'X' AS COSI," & Environment.NewLine & _
                                "            '0' AS COSU" & Environment.NewLine & _
                                "     FROM belterex.ADR a" & Environment.NewLine & _
                                "     INNER JOIN (SELECT MIN(TDDebut) AS MinDtDeb, Cheptel" & Environment.NewLine & _
                                "                 FROM belterex.PCO" & Environment.NewLine & _
                                "                 GROUP BY Cheptel) AS p" & Environment.NewLine & _
                                "     ON (a.Cheptel = p.Cheptel)" & Environment.NewLine & _
                                "     WHERE a.Departement<>'67';" & Environment.NewLine & Environment.NewLine & _
                                "     /* Chargement de CHESPR des autres departements à partir de PRD */" & Environment.NewLine & _
                                "     DELETE FROM belterex.CHESPR" & Environment.NewLine & _
                                "     WHERE COOC like 'X%';" & Environment.NewLine & Environment.NewLine & _
                                "     INSERT INTO belterex.CHESPR" & Environment.NewLine & _
                                "     SELECT p.CpCheptel AS COPACH," & Environment.NewLine & _
                                "            p.Cheptel AS NUCHEP," & Environment.NewLine & _
                                "            p.Espece AS COESPE," & Environment.NewLine & _
                                "            p.TDDebPr AS DADEPR," & Environment.NewLine & _
                                "            p.TDFinPr AS DAFIPR," & Environment.NewLine & _
                                "            '01/01/1950' AS DCRE," & Environment.NewLine & _
                                "            '01/01/1950' AS DMAJ," & Environment.NewLine & _
                                "            'X'+LEFT(p.Cheptel,2)+'0' AS COOC," & Environment.NewLine & _
                                "            'X' AS COSI," & Environment.NewLine & _
                                "            '0' AS COSU" & Environment.NewLine & _
                                "     FROM belterex.PRD p" & Environment.NewLine & _
                                "     WHERE p.Cheptel NOT LIKE '67%';" & Environment.NewLine & Environment.NewLine & _
                                "     /* Chargement de CHEPCO des autres departements à partir de ADR et PCO */" & Environment.NewLine & _
                                "     DELETE FROM belterex.CHEPCO" & Environment.NewLine & _
                                "     WHERE COOC like 'X%';" & Environment.NewLine & Environment.NewLine & _
                                "     INSERT INTO belterex.CHEPCO" & Environment.NewLine & _
                                "     SELECT 'FR' AS COPACH," & Environment.NewLine & _
                                "            a.Cheptel AS NUCHEP," & Environment.NewLine & _
                                "            p.TDDebut AS DADECO," & Environment.NewLine & _
                                "            SUBSTRING(p.Detenteur,2,10) AS NUDETE," & Environment.NewLine & _
                                "            p.TDFin AS DAFICO," & Environment.NewLine & _
                                "            '1' AS COSICO," & Environment.NewLine & _
                                "            '01/01/1950' AS DCRE," & Environment.NewLine & _
                                "            '01/01/1950' AS DMAJ," & Environment.NewLine & _
                                "            'X'+LEFT(a.Cheptel,2)+'0' AS COOC," & Environment.NewLine & _
                                "            'X' AS COSI," & Environment.NewLine & _
                                "            '0' AS COSU" & Environment.NewLine & _
                                "     FROM belterex.ADR a" & Environment.NewLine & _
                                "     INNER JOIN belterex.PCO p" & Environment.NewLine & _
                                "     ON p.Cheptel = a.Cheptel" & Environment.NewLine & _
                                "     WHERE a.Departement<>'67';" & Environment.NewLine & Environment.NewLine & _
                                "     UPDATE c" & Environment.NewLine & _
                                "     SET c.COSICO='0'" & Environment.NewLine & _
                                "     FROM belterex.CHEPCO c" & Environment.NewLine & _
                                "     INNER JOIN (SELECT MAX(cx.DADECO) AS DtMax, NUCHEP" & Environment.NewLine & _
                                "     " & vbTab & vbTab & vbTab & " FROM belterex.CHEPCO cx" & Environment.NewLine & _
                                "                 WHERE cx.NUCHEP NOT LIKE '67%'" & Environment.NewLine & _
                                "                 GROUP BY cx.NUCHEP) AS cM" & Environment.NewLine & _
                                "     ON ((c.NUCHEP=cM.NUCHEP) AND (c.DADECO=cM.DtMax));" & Environment.NewLine & Environment.NewLine & _
                                "     /* Chargement de PERSID des autres departements à partir de PCO et RFCOPO */" & Environment.NewLine & _
                                "     DELETE FROM belterex.PERSID" & Environment.NewLine & _
                                "     WHERE COOC like 'X%';" & Environment.NewLine & Environment.NewLine & _
                                "     INSERT INTO belterex.PERSID" & Environment.NewLine & _
                                "      SELECT DISTINCT" & Environment.NewLine & _
                                "            SUBSTRING(d99.Detenteur,2,10) AS NUPERS," & Environment.NewLine & _
                                "            d99.Civil AS SICIVI," & Environment.NewLine & _
                                "            d99.COPOST," & Environment.NewLine & _
                                "            d99.NUDEPA," & Environment.NewLine & _
                                "            d99.NUCOMM," & Environment.NewLine & _
                                "            d99.Nom AS NORASO," & Environment.NewLine & _
                                "            NULL AS PRENOM," & Environment.NewLine & _
                                "            d99.Adresse AS ADRES1," & Environment.NewLine & _
                                "            d99.Adresse2 AS ADRES2," & Environment.NewLine & _
                                "            d99.Tel1 AS NUTELE," & Environment.NewLine & _
                                "            '01/01/1950' AS DCRE," & Environment.NewLine & _
                                "            '01/01/1950' AS DMAJ," & Environment.NewLine & _
                                "            'X'+SUBSTRING(d99.Detenteur,2,2)+'0' AS COOC," & Environment.NewLine & _
                                "            'X' AS COSI," & Environment.NewLine & _
                                "            '0' AS COSU," & Environment.NewLine & _
                                "            NULL AS NUSIPE," & Environment.NewLine & _
                                "            'FR' AS COPRED," & Environment.NewLine & _
                                "            d99.Detenteur AS DetenteurBDNI" & Environment.NewLine & _
                                "      FROM (SELECT copo.COPOST," & Environment.NewLine & _
                                "                   copo.NUDEPA," & Environment.NewLine & _
                                "                   copo.NUCOMM," & Environment.NewLine & _
                                "                   pers.DetenteurBDNI AS NuDetConnu," & Environment.NewLine & _
                                "                   d.*" & Environment.NewLine & _
                                "            FROM (SELECT c.COPOST," & Environment.NewLine & _
                                "                        c.NUDEPA," & Environment.NewLine & _
                                "                        c.NUCOMM," & Environment.NewLine & _
                                "                        de.Detenteur AS NuDet" & Environment.NewLine & _
                                "                   FROM belterex.PCO de" & Environment.NewLine & _
                                "                   INNER JOIN belterex.RFCOPO c" & Environment.NewLine & _
                                "                   ON (LTRIM(RTRIM(de.Commune)) = LTRIM(RTRIM(c.LIBELO))) AND (de.CPostal = c.COPOST) AND (LEFT(de.Cheptel, 5) = (c.NUDEPA+c.NUCOMM))" & Environment.NewLine & _
                                "                   WHERE (de.Cheptel Not Like '67%')" & Environment.NewLine & _
                                "                  ) AS copo" & Environment.NewLine & _
                                "            INNER JOIN belterex.PCO d ON copo.NuDet = d.Detenteur" & Environment.NewLine & _
                                "            LEFT JOIN belterex.PERSID pers ON copo.NuDet = pers.DetenteurBDNI" & Environment.NewLine & _
                                "           ) AS d99" & Environment.NewLine & _
                                "       WHERE ((d99.Cheptel not like '67%') AND (d99.NuDetConnu IS NULL));" & Environment.NewLine & Environment.NewLine & _
                            "END")

            ' The versions of these three views created below are schema-bound to
            ' V_BOUCLES_BOVINES, directly or through another view. SQL Server refuses to alter a
            ' view that a schema-bound view references, so they must be dropped before the ALTER
            ' VIEW. V_STOCK_ELEVEUR_DISPO goes first because it is bound to
            ' V_BOUCLES_NAISSANCES_LIVREES.
            EnqueueDropView("belterex.V_STOCK_ELEVEUR_DISPO", True)
            ' V_BOUCLES_NAISSANCES_LIVREES keeps only N98 and N10 tags that have a delivery date.
            ' V_STOCK_ELEVEUR_DISPO narrows these further to CodUtil NULL or '5'.
            EnqueueDropView("belterex.V_BOUCLES_NAISSANCES_LIVREES", True)
            ' V_REBOUCLAGES keeps R1 tags only with CodUtil '1', while R2 tags also pass with a
            ' NULL CodUtil.
            EnqueueDropView("belterex.V_REBOUCLAGES", True)

            '-- Modification de la vue V_BOUCLES_BOVINES
            EnqueueWithInfo("ALTER VIEW belterex.V_BOUCLES_BOVINES" & Environment.NewLine & _
                            "WITH SCHEMABINDING" & Environment.NewLine & _
                            "AS" & Environment.NewLine & _
                            "  SELECT b.CodUtil," & Environment.NewLine & _
                            "         b.TDaUtil," & Environment.NewLine & _
                            "         b.NuCom," & Environment.NewLine & _
                            "         b.NuCompRendu," & Environment.NewLine & _
                            "         b.NuEnt," & Environment.NewLine & _
                            "         b.TypeBou," & Environment.NewLine & _
                            "         b.Cheptel," & Environment.NewLine & _
                            "         b.CpBovin," & Environment.NewLine & _
                            "         b.Bovin," & Environment.NewLine & _
                            "         b.NuSerie," & Environment.NewLine & _
                            "         b.NuTrav," & Environment.NewLine & _
                            "         b.CodReb," & Environment.NewLine & _
                            "         b.TDComm," & Environment.NewLine & _
                            "         b.TDLivr," & Environment.NewLine & _
                            "         b.TDRetour," & Environment.NewLine & _
                            "         b.CodRetour," & Environment.NewLine & _
                            "         b.NuComFab," & Environment.NewLine & _
                            "         b.TDAttribution," & Environment.NewLine & _
                            "         b.Electro," & Environment.NewLine & _
                            "         b.CodeFab," & Environment.NewLine & _
                            "         b.CodeEspece," & Environment.NewLine & _
                            "         b.TypPdt," & Environment.NewLine & _
                            "         b.RepPdt1," & Environment.NewLine & _
                            "         refb1.CodePdtIE AS CodePdt1," & Environment.NewLine & _
                            "         refb1.FoPaFe AS FoPaFe1," & Environment.NewLine & _
                            "         refb1.FoPaMa AS FoPaMa1," & Environment.NewLine & _
                            "         b.RepPdt2," & Environment.NewLine & _
                            "         refb2.CodePdtIE AS CodePdt2," & Environment.NewLine & _
                            "         refb2.FoPaFe AS FoPaFe2," & Environment.NewLine & _
                            "         refb2.FoPaMa AS FoPaMa2," & Environment.NewLine & _
                            "         b.Departement," & Environment.NewLine & _
                            "         b.TypeBoucle," & Environment.NewLine & _
                            "         cf.NuCahCharg" & Environment.NewLine & _
                            "  FROM belterex.SKB b" & Environment.NewLine & _
                            "  INNER JOIN belterex.COF cf ON b.NuComFab = cf.NuComFab" & Environment.NewLine & _
                            "  LEFT JOIN belterex.REFREP refb1 ON b.RepPdt1 = refb1.RefPdt" & Environment.NewLine & _
                            "  LEFT JOIN belterex.REFREP refb2 ON b.RepPdt2 = refb2.RefPdt;")

            '-- Creation de la vue V_REBOUCLAGES
            EnqueueWithInfo("CREATE VIEW belterex.V_REBOUCLAGES" & Environment.NewLine & _
                        "WITH SCHEMABINDING" & Environment.NewLine & _
                        "AS" & Environment.NewLine & _
                        "  SELECT b.CodUtil," & Environment.NewLine & _
                        "       b.TDaUtil," & Environment.NewLine & _
                        "       b.NuCom," & Environment.NewLine & _
                        "       b.NuCompRendu," & Environment.NewLine & _
                        "       b.NuEnt," & Environment.NewLine & _
                        "       b.TypeBou," & Environment.NewLine & _
                        "       b.Cheptel," & Environment.NewLine & _
                        "       b.CpBovin," & Environment.NewLine & _
                        "       b.Bovin," & Environment.NewLine & _
                        "       b.NuSerie," & Environment.NewLine & _
                        "       b.NuTrav," & Environment.NewLine & _
                        "       b.CodReb," & Environment.NewLine & _
                        "       b.TDComm," & Environment.NewLine & _
                        "       b.TDLivr," & Environment.NewLine & _
                        "       b.TDRetour," & Environment.NewLine & _
                        "       b.CodRetour," & Environment.NewLine & _
                        "       b.NuComFab," & Environment.NewLine & _
                        "       b.TDAttribution," & Environment.NewLine & _
                        "       b.Electro," & Environment.NewLine & _
                        "       b.CodeFab," & Environment.NewLine & _
                        "       b.CodeEspece," & Environment.NewLine & _
                        "       b.TypPdt," & Environment.NewLine & _
                        "       b.RepPdt1," & Environment.NewLine & _
                        "       b.CodePdt1," & Environment.NewLine & _
                        "       b.FoPaFe1," & Environment.NewLine & _
                        "       b.FoPaMa1," & Environment.NewLine & _
                        "       b.RepPdt2," & Environment.NewLine & _
                        "       b.CodePdt2," & Environment.NewLine & _
                        "       b.FoPaFe2," & Environment.NewLine & _
                        "       b.FoPaMa2," & Environment.NewLine & _
                        "       b.Departement," & Environment.NewLine & _
                        "       b.TypeBoucle," & Environment.NewLine & _
                        "       b.NuCahCharg" & Environment.NewLine & _
                        "  FROM   belterex.V_BOUCLES_BOVINES b" & Environment.NewLine & _
                        "  WHERE ((TypeBoucle like 'R1') AND (CodUtil='1'))" & Environment.NewLine & _
                        "        OR" & Environment.NewLine & _
                        "        ((TypeBoucle like 'R2') AND ((CodUtil='1') OR (CodUtil IS NULL)));")

            '-- Creation de la vue V_BOUCLES_NAISSANCES_LIVREES
            EnqueueWithInfo("CREATE VIEW belterex.V_BOUCLES_NAISSANCES_LIVREES" & Environment.NewLine & _
                            "WITH SCHEMABINDING" & Environment.NewLine & _
                            "AS" & Environment.NewLine & _
                            "SELECT b.CodUtil," & Environment.NewLine & _
                            "       b.TDaUtil," & Environment.NewLine & _
                            "       b.NuCom," & Environment.NewLine & _
                            "       b.NuCompRendu," & Environment.NewLine & _
                            "       b.NuEnt," & Environment.NewLine & _
                            "       b.TypeBou," & Environment.NewLine & _
                            "       b.Cheptel," & Environment.NewLine & _
                            "       b.CpBovin," & Environment.NewLine & _
                            "       b.Bovin," & Environment.NewLine & _
                            "       b.NuSerie," & Environment.NewLine & _
                            "       b.NuTrav," & Environment.NewLine & _
                            "       b.CodReb," & Environment.NewLine & _
                            "       b.TDComm," & Environment.NewLine & _
                            "       b.TDLivr," & Environment.NewLine & _
                            "       b.TDRetour," & Environment.NewLine & _
                            "       b.CodRetour," & Environment.NewLine & _
                            "       b.NuComFab," & Environment.NewLine & _
                            "       b.TDAttribution," & Environment.NewLine & _
                            "       b.Electro," & Environment.NewLine & _
                            "       b.CodeFab," & Environment.NewLine & _
                            "       b.CodeEspece," & Environment.NewLine & _
                            "       b.TypPdt," & Environment.NewLine & _
                            "       b.RepPdt1," & Environment.NewLine & _
                            "       b.CodePdt1," & Environment.NewLine & _
                            "       b.FoPaFe1," & Environment.NewLine & _
                            "       b.FoPaMa1," & Environment.NewLine & _
                            "       b.RepPdt2," & Environment.NewLine & _
                            "       b.CodePdt2," & Environment.NewLine & _
                            "       b.FoPaFe2," & Environment.NewLine & _
                            "       b.FoPaMa2," & Environment.NewLine & _
                            "       b.Departement," & Environment.NewLine & _
                            "       b.TypeBoucle," & Environment.NewLine & _
                            "       b.NuCahCharg" & Environment.NewLine & _
                            "FROM   belterex.V_BOUCLES_BOVINES b" & Environment.NewLine & _
                            "WHERE  (((b.TypeBoucle = 'N98') OR (b.TypeBoucle='N10')) AND (b.TDLivr IS NOT NULL));")

            '-- Creation de la vue V_STOCK_ELEVEUR_DISPO
            EnqueueWithInfo("CREATE VIEW belterex.V_STOCK_ELEVEUR_DISPO" & Environment.NewLine & _
                            "WITH SCHEMABINDING" & Environment.NewLine & _
                            "AS" & Environment.NewLine & _
                            "SELECT b.CodUtil," & Environment.NewLine & _
                            "       b.TDaUtil," & Environment.NewLine & _
                            "       b.NuCom," & Environment.NewLine & _
                            "       b.NuCompRendu," & Environment.NewLine & _
                            "       b.NuEnt," & Environment.NewLine & _
                            "       b.TypeBou," & Environment.NewLine & _
                            "       b.Cheptel," & Environment.NewLine & _
                            "       b.CpBovin," & Environment.NewLine & _
                            "       b.Bovin," & Environment.NewLine & _
                            "       b.NuSerie," & Environment.NewLine & _
                            "       b.NuTrav," & Environment.NewLine & _
                            "       b.CodReb," & Environment.NewLine & _
                            "       b.TDComm," & Environment.NewLine & _
                            "       b.TDLivr," & Environment.NewLine & _
                            "       b.TDRetour," & Environment.NewLine & _
                            "       b.CodRetour," & Environment.NewLine & _
                            "       b.NuComFab," & Environment.NewLine & _
                            "       b.TDAttribution," & Environment.NewLine & _
                            "       b.Electro," & Environment.NewLine & _
                            "       b.CodeFab," & Environment.NewLine & _
                            "       b.CodeEspece," & Environment.NewLine & _
                            "       b.TypPdt," & Environment.NewLine & _
                            "       b.RepPdt1," & Environment.NewLine & _
                            "       b.CodePdt1," & Environment.NewLine & _
                            "       b.FoPaFe1," & Environment.NewLine & _
                            "       b.FoPaMa1," & Environment.NewLine & _
                            "       b.RepPdt2," & Environment.NewLine & _
                            "       b.CodePdt2," & Environment.NewLine & _
                            "       b.FoPaFe2," & Environment.NewLine & _
                            "       b.FoPaMa2," & Environment.NewLine & _
                            "       b.Departement," & Environment.NewLine & _
                            "       b.TypeBoucle," & Environment.NewLine & _
                            "       b.NuCahCharg" & Environment.NewLine & _
                            "FROM   belterex.V_BOUCLES_NAISSANCES_LIVREES b" & Environment.NewLine & _
                            "WHERE  ((b.CodUtil IS NULL) OR (b.CodUtil = '5'));")

        End Sub

    End Class
End Namespace
