Namespace Lordaren.Belterex.Data.Updates
''' <summary>
''' Moves the Belterex schema from version 47 to 48 by replacing the bodies of four existing stored
''' procedures; no tables are changed here.
''' </summary>
Friend NotInheritable Class Version0047To0048Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' The base updater receives a fresh worker from BelterexDataWorker.NewInstance and a new
    ''' BelterexDataChecker along with the version pair. The commands themselves are queued
    ''' separately by FillSqlCommands, one ALTER PROCEDURE per enqueued string.
    ''' </summary>
    Public Sub New()
        ' 47 and 48 are the schema versions this step moves from and to.
        MyBase.New(
                   BelterexDataWorker.NewInstance(),
                   New BelterexDataChecker(),
                   47,
                   48
                  )
    End Sub

    ''' <summary>
    ''' Each procedure is queued as its own command because ALTER PROCEDURE must be the only
    ''' statement in its batch. ALTER fails if the procedure does not already exist in the schema.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

        ' Classification of tags into TypeBoucle codes.
        Maj_sp_SPTBAF_V_SKB()
        ' The body calls the procedures altered by the next two steps.
        Maj_sp_SPGLAF_StatBoucles()
        ' The tenure statistics procedure, called from sp_SPGLAF_StatBoucles.
        Maj_StatTenue()
        ' The N98 stock state procedure, also called from sp_SPGLAF_StatBoucles.
        Maj_sp_Calcul_Etat_Stock_N98()
    End Sub

    ''' <summary>
    ''' Rewrites the procedure that classifies SKB tags into TypeBoucle codes and fills
    ''' TDAttribution. CpBovin is defaulted only where it is NULL. TDAttribution comes from TDaUtil
    ''' when CodUtil is '5' and from TDLivr when CodUtil is NULL; other CodUtil values keep their
    ''' date. MajDtAttributionSKB runs last, so it sees the final TypeBoucle values.
    ''' </summary>
    Private Sub Maj_sp_SPTBAF_V_SKB()
        ' Order matters for TypeBou '4' because each later UPDATE overwrites the earlier ones. All
        ' such rows start as N1. They become N98 when delivered on or after the fixed date or
        ' never delivered. Any with Electro set then become N10, replacing N98. Rows still N1 in
        ' department 67 strictly inside the Bovin bounds, or in department 68 under the '6868'
        ' prefix, are moved to N98, and N10 rows are untouched because they are no longer N1. FIC
        ' is applied last and wins over every other value. Moving FIC up, or N10 below the range
        ' rules, changes the result. TypeBou values other than 1 to 5, 7 and 8 keep whatever
        ' TypeBoucle they already had. The lines are joined with NewLine because the '--' comments
        ' run to end of line and would otherwise swallow the statements after them.
        Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_V_SKB" & System.Environment.NewLine &
                           "AS" & System.Environment.NewLine &
                           "BEGIN" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  /* BELTEREX - Nettoyage de SKB */" & System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.CpBovin = 'FR'" & System.Environment.NewLine &
                           "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CpBovin IS NULL));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.TDAttribution = belterex.skb.TDaUtil" & System.Environment.NewLine &
                           "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil='5'));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.TDAttribution = belterex.SKB.TDLivr" & System.Environment.NewLine &
                           "  WHERE ((belterex.SKB.TypeBou='4') AND (belterex.skb.CodUtil is null));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  /* BELTEREX - Mise à jour du pointeur 'TypeBoucle' */" & System.Environment.NewLine &
                           "  UPDATE belterex.SKB" & System.Environment.NewLine &
                           "  SET belterex.SKB.TypeBoucle = 'T1'" & System.Environment.NewLine &
                           "  WHERE (belterex.SKB.TypeBou='1');" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB" & System.Environment.NewLine &
                           "  SET belterex.SKB.TypeBoucle = 'T2'" & System.Environment.NewLine &
                           "  WHERE (belterex.SKB.TypeBou='2');" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB" & System.Environment.NewLine &
                           "  SET belterex.SKB.TypeBoucle = 'T3'" & System.Environment.NewLine &
                           "  WHERE (belterex.SKB.TypeBou='3');" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB" & System.Environment.NewLine &
                           "  SET belterex.SKB.TypeBoucle = 'N2'" & System.Environment.NewLine &
                           "  WHERE (belterex.SKB.TypeBou='5');" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB" & System.Environment.NewLine &
                           "  SET belterex.SKB.TypeBoucle = 'R1'" & System.Environment.NewLine &
                           "  WHERE (belterex.SKB.TypeBou='7');" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB" & System.Environment.NewLine &
                           "  SET belterex.SKB.TypeBoucle = 'R2'" & System.Environment.NewLine &
                           "  WHERE (belterex.SKB.TypeBou='8');" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  -- Cas des TypeBou=4 --" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N1'" & System.Environment.NewLine &
                           "  WHERE (belterex.SKB.TypeBou='4');" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N98'" & System.Environment.NewLine &
                           "  WHERE ((belterex.SKB.TypeBou='4') AND ((TDLivr>='01/04/2003') OR (TDLivr IS NULL)));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N10'" & System.Environment.NewLine &
                           "  WHERE ((belterex.SKB.TypeBou='4') AND (Electro IS NOT NULL));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N98'" & System.Environment.NewLine &
                           "  WHERE ((belterex.SKB.TypeBoucle='N1') AND (Departement='67') AND (Bovin>'6770085500') AND (Bovin<'6770999999'));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'N98'" & System.Environment.NewLine &
                           "  WHERE ((belterex.SKB.TypeBoucle='N1') AND (Departement='68') AND (Bovin like '6868%'));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'FIC'" & System.Environment.NewLine &
                           "  WHERE ((belterex.SKB.TypeBou='4') AND (Departement='67') AND (Bovin like '6769%'));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.TypeBoucle = 'FIC'" & System.Environment.NewLine &
                           "  WHERE ((belterex.SKB.TypeBou='4') AND (Departement='68') AND (Bovin like '680%'));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  /* Mise à jour de la date d'attribution par rapport à stats.BDN_ATTRIBUTION_N98 */" & System.Environment.NewLine &
                           "  EXEC belterex.MajDtAttributionSKB;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "END")
    End Sub

    ''' <summary>
    ''' Rewrites the procedure that fills order numbers and product references on tags, then
    ''' refreshes the tenure statistics, the N98 stock state and the free N98 ranges.
    ''' </summary>
    Private Sub Maj_sp_SPGLAF_StatBoucles()
        ' NuComFab is copied from the CMO row with the same NuCom and Departement; tags without
        ' such an order keep their current value. Product references are filled only where CodeFab
        ' IS NULL, so existing references are never overwritten and a rerun changes nothing
        ' already filled. N98 and N10 receive all five fields. R1 and R2 without Electro receive
        ' RepPdt1 but not RepPdt2, R2 with Electro receives RepPdt2 but not RepPdt1, and R1 with
        ' Electro is not filled. NuCahCharg must be unique in REF_CC_BOVINS, or SQL Server takes
        ' an arbitrary matching row for the update. The three EXEC calls come last because the
        ' tenure statistics count tags by CodeFab and so depend on the fills above.
        Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPGLAF_StatBoucles" & System.Environment.NewLine &
                           "AS" & System.Environment.NewLine &
                           "BEGIN" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  -- Mise à jour de la colonne n° Commande Fabricant" & System.Environment.NewLine &
                           "  UPDATE belterex.SKB SET belterex.SKB.NuComFab=belterex.CMO.NuComFab" & System.Environment.NewLine &
                           "  FROM belterex.SKB INNER JOIN belterex.CMO ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  -- Remplissage de référence produit pour les enregistrements qui n'en ont pas --" & System.Environment.NewLine &
                           "  UPDATE belterex.V_BOUCLES_BOVINES" & System.Environment.NewLine &
                           "  SET belterex.V_BOUCLES_BOVINES.CodeFab = cc.CodeFab," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.CodeEspece = cc.CodeEspece," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.TypPdt = cc.TypPdt," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.RepPdt1 = cc.RepPdt1," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.RepPdt2 = cc.RepPdt2" & System.Environment.NewLine &
                           "  FROM belterex.V_BOUCLES_BOVINES" & System.Environment.NewLine &
                           "  INNER JOIN belterex.REF_CC_BOVINS cc" & System.Environment.NewLine &
                           "  ON belterex.V_BOUCLES_BOVINES.NuCahCharg = cc.NuCahCharg" & System.Environment.NewLine &
                           "  WHERE ((belterex.V_BOUCLES_BOVINES.TypeBoucle='N98') Or (belterex.V_BOUCLES_BOVINES.TypeBoucle='N10'))" & System.Environment.NewLine &
                           "     AND (belterex.V_BOUCLES_BOVINES.CodeFab IS NULL);" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.V_BOUCLES_BOVINES" & System.Environment.NewLine &
                           "  SET belterex.V_BOUCLES_BOVINES.CodeFab = cc.CodeFab," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.CodeEspece = cc.CodeEspece," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.TypPdt = cc.TypPdt," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.RepPdt1 = cc.RepPdt1" & System.Environment.NewLine &
                           "  FROM belterex.V_BOUCLES_BOVINES" & System.Environment.NewLine &
                           "  INNER JOIN belterex.REF_CC_BOVINS cc" & System.Environment.NewLine &
                           "  ON belterex.V_BOUCLES_BOVINES.NuCahCharg = cc.NuCahCharg" & System.Environment.NewLine &
                           "  WHERE ((belterex.V_BOUCLES_BOVINES.TypeBoucle='R1') Or (belterex.V_BOUCLES_BOVINES.TypeBoucle='R2'))" & System.Environment.NewLine &
                           "     AND (belterex.V_BOUCLES_BOVINES.CodeFab IS NULL)" & System.Environment.NewLine &
                           "     AND (belterex.V_BOUCLES_BOVINES.Electro IS NULL);" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  UPDATE belterex.V_BOUCLES_BOVINES" & System.Environment.NewLine &
                           "  SET belterex.V_BOUCLES_BOVINES.CodeFab = cc.CodeFab," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.CodeEspece = cc.CodeEspece," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.TypPdt = cc.TypPdt," & System.Environment.NewLine &
                           "      belterex.V_BOUCLES_BOVINES.RepPdt2 = cc.RepPdt2" & System.Environment.NewLine &
                           "  FROM belterex.V_BOUCLES_BOVINES" & System.Environment.NewLine &
                           "  INNER JOIN belterex.REF_CC_BOVINS cc" & System.Environment.NewLine &
                           "  ON belterex.V_BOUCLES_BOVINES.NuCahCharg = cc.NuCahCharg" & System.Environment.NewLine &
                           "  WHERE (belterex.V_BOUCLES_BOVINES.TypeBoucle='R2')" & System.Environment.NewLine &
                           "     AND (belterex.V_BOUCLES_BOVINES.CodeFab IS NULL)" & System.Environment.NewLine &
                           "     AND (belterex.V_BOUCLES_BOVINES.Electro IS NOT NULL);" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  -- Recalcul des statistiques de tenue" & System.Environment.NewLine &
                           "  EXEC stats.sp_recalc_TENUE_BOUCLES;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  -- Rechargement des Etats de Stock N98" & System.Environment.NewLine &
                           "  EXEC stats.sp_Calcul_Etat_Stock_N98;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  -- Recherche des tranches libres" & System.Environment.NewLine &
                           "  EXEC stats.sp_ChercheTrancheN98Disponible;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "END")
    End Sub

    ''' <summary>
    ''' Rewrites the procedure behind stats.TENUE_BOUCLES. The counts are keyed by product, birth
    ''' year, reboucling year and department. The bovins counted must have TypeBou 4, have entered
    ''' by the end of the reboucling year, and not have left before its start.
    ''' </summary>
    Private Sub Maj_StatTenue()
        ' The procedure empties stats.TENUE_BOUCLES, then loops over each reboucling year from
        ' 1999 to the current year and, inside it, over each birth year from 1999 up to that
        ' reboucling year. If the current year were 2001, that gives six year pairs, each counted
        ' for departments 67 and 68. For each pair the two tmp tables are dropped and rebuilt with
        ' SELECT INTO, which fails if a table already exists. The cursor is reopened and closed
        ' for each department and deallocated once at the end. NULL RepPdt values become the text
        ' 'NULL' on both sides so that they compare equal. A row is inserted only when either
        ' count is above zero.
        Me.EnqueueWithInfo("ALTER PROCEDURE stats.sp_recalc_TENUE_BOUCLES" & System.Environment.NewLine &
                           "AS" & System.Environment.NewLine &
                           "BEGIN -- Begin_1" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  /* Vidage de la table statistiques */" & System.Environment.NewLine &
                           "  TRUNCATE TABLE stats.TENUE_BOUCLES;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  /* Déclaration des variables */" & System.Environment.NewLine &
                           "  DECLARE @AnneeNais INT;" & System.Environment.NewLine &
                           "  DECLARE @AnneeRebouc INT;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  DECLARE @CodeFab CHAR(1);" & System.Environment.NewLine &
                           "  DECLARE @CodeEspece CHAR(1);" & System.Environment.NewLine &
                           "  DECLARE @TypPdt CHAR(1);" & System.Environment.NewLine &
                           "  DECLARE @RepPdt1 VARCHAR(8);" & System.Environment.NewLine &
                           "  DECLARE @RepPdt2 VARCHAR(8);" & System.Environment.NewLine &
                           "  DECLARE @NbBov INT;" & System.Environment.NewLine &
                           "  DECLARE @NbRebouc INT;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  DECLARE @iDept INT;" & System.Environment.NewLine &
                           "  DECLARE @DtDebAnneeNaiss datetime;" & System.Environment.NewLine &
                           "  DECLARE @DtFinAnneeNaiss datetime;" & System.Environment.NewLine &
                           "  DECLARE @DtDebAnneeRebouc datetime;" & System.Environment.NewLine &
                           "  DECLARE @DtFinAnneeRebouc datetime;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  /* Requête des différents types de produits N98/N10 */" & System.Environment.NewLine &
                           "  DECLARE pdt_cursor CURSOR FOR" & System.Environment.NewLine &
                           "  SELECT cc.CodeFab," & System.Environment.NewLine &
                           "       cc.CodeEspece," & System.Environment.NewLine &
                           "       cc.TypPdt," & System.Environment.NewLine &
                           "       cc.RepPdt1," & System.Environment.NewLine &
                           "       cc.RepPdt2" & System.Environment.NewLine &
                           "  FROM belterex.REF_CC_BOVINS cc" & System.Environment.NewLine &
                           "  WHERE ((cc.TypeBoucle='N98') Or (cc.TypeBoucle='N10'))" & System.Environment.NewLine &
                           "  GROUP BY cc.CodeFab, cc.CodeEspece, cc.TypPdt, cc.RepPdt1, cc.RepPdt2;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  /* Début de la boucle de traitement */" & System.Environment.NewLine &
                           "  SELECT @AnneeRebouc=1999;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  WHILE (@AnneeRebouc <= CONVERT(int, year(getdate())))" & System.Environment.NewLine &
                           "  BEGIN  -- Begin_2" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  	SELECT @AnneeNais=1999;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "    WHILE (@AnneeNais <= @AnneeRebouc)" & System.Environment.NewLine &
                           "    BEGIN -- Begin_3" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "    	-- Suppression des tables temporaires si jamais elles existent" & System.Environment.NewLine &
                           "        IF EXISTS (SELECT name FROM sysobjects" & System.Environment.NewLine &
                           "                   WHERE name = 'sp_recalc_TENUE_BOUCLES_NAIS' AND type = 'U')" & System.Environment.NewLine &
                           "        DROP TABLE tmp.sp_recalc_TENUE_BOUCLES_NAIS;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "        IF EXISTS (SELECT name FROM sysobjects" & System.Environment.NewLine &
                           "                   WHERE name = 'sp_recalc_TENUE_BOUCLES_REBOUC' AND type = 'U')" & System.Environment.NewLine &
                           "        DROP TABLE tmp.sp_recalc_TENUE_BOUCLES_REBOUC;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "        /* Mise en place des bornes pour les dates */" & System.Environment.NewLine &
                           "        SELECT @DtDebAnneeNaiss = CONVERT(datetime, (CONVERT(char(4),@AnneeNais) + '.01.01'), 102);" & System.Environment.NewLine &
                           "        SELECT @DtFinAnneeNaiss = CONVERT(datetime, (CONVERT(char(4),@AnneeNais) + '.12.31'), 102);" & System.Environment.NewLine &
                           "        SELECT @DtDebAnneeRebouc = CONVERT(datetime, (CONVERT(char(4),@AnneeRebouc) + '.01.01'), 102);" & System.Environment.NewLine &
                           "        SELECT @DtFinAnneeRebouc = CONVERT(datetime, (CONVERT(char(4),@AnneeRebouc) + '.12.31'), 102);" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "        /* Recherche les bovins présents sur @AnneeRebouc et étant né de @AnneeNais */" & System.Environment.NewLine &
                           "        SELECT s.Bovin," & System.Environment.NewLine &
                           "               s.CodeFab, s.CodeEspece, s.TypPdt, ISNULL(s.RepPdt1,'NULL') AS RepPdt1, ISNULL(s.RepPdt2,'NULL') AS RepPdt2," & System.Environment.NewLine &
                           "               s.Departement" & System.Environment.NewLine &
                           "        INTO tmp.sp_recalc_TENUE_BOUCLES_NAIS" & System.Environment.NewLine &
                           "        FROM belterex.MVT m INNER JOIN belterex.SKB s ON m.Bovin = s.Bovin" & System.Environment.NewLine &
                           "        WHERE ((m.TDNais between @DtDebAnneeNaiss and @DtFinAnneeNaiss)" & System.Environment.NewLine &
                           "           AND (m.TDentree <= @DtFinAnneeRebouc)" & System.Environment.NewLine &
                           "           AND ((m.TDsortie Is Null) OR (m.TDsortie >= @DtDebAnneeRebouc))" & System.Environment.NewLine &
                           "           AND (s.TypeBou=4))" & System.Environment.NewLine &
                           "        GROUP BY s.Bovin," & System.Environment.NewLine &
                           "                 s.CodeFab, s.CodeEspece, s.TypPdt, s.RepPdt1, s.RepPdt2," & System.Environment.NewLine &
                           "                 s.Departement;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "        /* Recherche les rebouclages sur @AnneeRebouc pour les bovins né de @AnneeNais */" & System.Environment.NewLine &
                           "        SELECT r.Bovin," & System.Environment.NewLine &
                           "               r.CodeFab, r.CodeEspece, r.TypPdt, ISNULL(r.RepPdt1,'NULL') AS RepPdt1, ISNULL(r.RepPdt2,'NULL') AS RepPdt2," & System.Environment.NewLine &
                           "                r.TDComm, r.NuSerie," & System.Environment.NewLine &
                           "               r.Departement" & System.Environment.NewLine &
                           "        INTO tmp.sp_recalc_TENUE_BOUCLES_REBOUC" & System.Environment.NewLine &
                           "        FROM belterex.MVT m INNER JOIN belterex.V_REBOUCLAGES r ON m.Bovin = r.Bovin" & System.Environment.NewLine &
                           "        WHERE ((m.TDNais between @DtDebAnneeNaiss and @DtFinAnneeNaiss)" & System.Environment.NewLine &
                           "           AND (r.TDComm between @DtDebAnneeRebouc and @DtFinAnneeRebouc))" & System.Environment.NewLine &
                           "        GROUP BY r.Bovin," & System.Environment.NewLine &
                           "               r.CodeFab, r.CodeEspece, r.TypPdt, r.RepPdt1, r.RepPdt2," & System.Environment.NewLine &
                           "               r.TDComm, r.NuSerie," & System.Environment.NewLine &
                           "               r.Departement;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "        SELECT @iDept = 67;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "        WHILE (@iDept <= 68)" & System.Environment.NewLine &
                           "        BEGIN -- Begin_4" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  			OPEN pdt_cursor" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  			FETCH NEXT FROM pdt_cursor" & System.Environment.NewLine &
                           "  			INTO @CodeFab, @CodeEspece, @TypPdt, @RepPdt1, @RepPdt2" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "  			WHILE @@FETCH_STATUS = 0" & System.Environment.NewLine &
                           "  			BEGIN -- Begin_5" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "            	/* Nb de bovin présents pour un fabriquant et un département */" & System.Environment.NewLine &
                           "                SET @NbBov = (SELECT Count(*)" & System.Environment.NewLine &
                           "                              FROM tmp.sp_recalc_TENUE_BOUCLES_NAIS rq" & System.Environment.NewLine &
                           "                              WHERE (rq.CodeFab=@CodeFab)" & System.Environment.NewLine &
                           "                                AND (rq.CodeEspece=@CodeEspece)" & System.Environment.NewLine &
                           "                                AND (rq.TypPdt=@TypPdt)" & System.Environment.NewLine &
                           "                                AND (rq.RepPdt1=ISNULL(@RepPdt1,'NULL'))" & System.Environment.NewLine &
                           "                                AND (rq.RepPdt2=ISNULL(@RepPdt2,'NULL'))" & System.Environment.NewLine &
                           "                                AND (rq.Departement=CONVERT(varchar(2),@iDept)));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "                /* Compte des rebouclages commandés sur @AnneeRebouc pour ces bovins */" & System.Environment.NewLine &
                           "                SET @NbRebouc = (SELECT Count(r.NuSerie)" & System.Environment.NewLine &
                           "                                 FROM tmp.sp_recalc_TENUE_BOUCLES_NAIS n" & System.Environment.NewLine &
                           "                                 INNER JOIN tmp.sp_recalc_TENUE_BOUCLES_REBOUC r" & System.Environment.NewLine &
                           "                                 ON n.Bovin = r.Bovin" & System.Environment.NewLine &
                           "                                 WHERE (n.CodeFab=@CodeFab)" & System.Environment.NewLine &
                           "                                 AND (n.CodeEspece=@CodeEspece)" & System.Environment.NewLine &
                           "                                 AND (n.TypPdt=@TypPdt)" & System.Environment.NewLine &
                           "                                 AND (n.RepPdt1=ISNULL(@RepPdt1,'NULL'))" & System.Environment.NewLine &
                           "                                 AND (n.RepPdt2=ISNULL(@RepPdt2,'NULL'))" & System.Environment.NewLine &
                           "                                 AND (n.Departement=CONVERT(varchar(2),@iDept)));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "                IF ((@NbBov>0) OR (@NbRebouc>0))" & System.Environment.NewLine &
                           "                BEGIN -- Begin_6" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "                      /* Memorisation dans stats.TenueBoucle */" & System.Environment.NewLine &
                           "                      INSERT INTO stats.TENUE_BOUCLES" & System.Environment.NewLine &
                           "                        (CodeFab, CodeEspece, TypPdt, RepPdt1, RepPdt2," & System.Environment.NewLine &
                           "                         AnneeNaiss," & System.Environment.NewLine &
                           "                         AnneeRebouc," & System.Environment.NewLine &
                           "                         NbBovins," & System.Environment.NewLine &
                           "                         NbRebouc," & System.Environment.NewLine &
                           "                         DMAJ," & System.Environment.NewLine &
                           "                         Departement)" & System.Environment.NewLine &
                           "                      VALUES" & System.Environment.NewLine &
                           "                        (@CodeFab, @CodeEspece, @TypPdt, ISNULL(@RepPdt1,'NULL'), @RepPdt2," & System.Environment.NewLine &
                           "                         CONVERT(CHAR(4),@AnneeNais)," & System.Environment.NewLine &
                           "                         CONVERT(CHAR(4),@AnneeRebouc)," & System.Environment.NewLine &
                           "                         @NbBov," & System.Environment.NewLine &
                           "                         @NbRebouc," & System.Environment.NewLine &
                           "                         GETDATE()," & System.Environment.NewLine &
                           "                         CONVERT(varchar(2), @iDept));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "                 END -- End_6" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "                 FETCH NEXT FROM pdt_cursor" & System.Environment.NewLine &
                           "  			     INTO @CodeFab, @CodeEspece, @TypPdt, @RepPdt1, @RepPdt2" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "            END --End_5" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "            CLOSE pdt_cursor;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "            SELECT @iDept=@iDept + 1;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "        END -- End_4" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "        SELECT @AnneeNais=@AnneeNais + 1;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "      END -- End_3" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "      SELECT @AnneeRebouc=@AnneeRebouc + 1;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "   END -- End_2" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "   DEALLOCATE pdt_cursor;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "END -- End_1")
    End Sub

    ''' <summary>
    ''' Rewrites the procedure that reloads stats.ETAT_STOCK_N98 with one row per known farm.
    ''' </summary>
    Private Sub Maj_sp_Calcul_Etat_Stock_N98()
        ' Both reference dates come from the data itself: the latest TDNais in MVT and the latest
        ' TDaUtil in SKB. Each count is set through an inner join, so a farm with no match keeps
        ' NULL until the following UPDATE sets it to 0. That zeroing must come before StockTotal
        ' is computed, because adding a NULL would make the total NULL. The rate is computed only
        ' where NbNaissances12mois is above zero, so farms with no births keep a NULL rate. For
        ' example, a StockTotal of 30 against 40 births gives 75.00. Births with the '6769'
        ' prefix, the range marked FIC in department 67, are excluded.
        Me.EnqueueWithInfo("ALTER PROCEDURE stats.sp_Calcul_Etat_Stock_N98" & System.Environment.NewLine &
                           "AS" & System.Environment.NewLine &
                           "BEGIN" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Cette procédure recharge les données concernant l'état du stock de N98 par éleveur" & System.Environment.NewLine &
                           "     -- Table : stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     /* Utilise les tables" & System.Environment.NewLine &
                           "                - belterex.MVT" & System.Environment.NewLine &
                           "                - belterex.SKB" & System.Environment.NewLine &
                           "                - belterex.LCM" & System.Environment.NewLine &
                           "                - belterex.CMO" & System.Environment.NewLine &
                           "     */" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Recherche de la date de copie du fichier MVT" & System.Environment.NewLine &
                           "     DECLARE @DtFicMVT datetime;" & System.Environment.NewLine &
                           "     SELECT @DtFicMVT = (SELECT Max(TDNais) AS MaxDeTDNais" & System.Environment.NewLine &
                           "                         FROM belterex.MVT);" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Recherche de la date de copie du fichier SKB" & System.Environment.NewLine &
                           "     DECLARE @DtFicSKB datetime;" & System.Environment.NewLine &
                           "     SELECT @DtFicSKB = (SELECT Max(TDaUtil) AS MaxDeTDaUtil" & System.Environment.NewLine &
                           "                         FROM belterex.SKB);" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Vidage de la TABLE" & System.Environment.NewLine &
                           "     TRUNCATE TABLE stats.ETAT_STOCK_N98;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Chargement de tous les éleveurs connus" & System.Environment.NewLine &
                           "     INSERT INTO stats.ETAT_STOCK_N98 (Cheptel, NbTotalBovins, DtMajMVT, DtMajSKB)" & System.Environment.NewLine &
                           "     SELECT c.Cheptel," & System.Environment.NewLine &
                           "            ISNULL(m.NbBovin, 0) As NbBovins," & System.Environment.NewLine &
                           "            @DtFicMVT AS DtMajMVT," & System.Environment.NewLine &
                           "            @DtFicSKB AS DtMajSKB" & System.Environment.NewLine &
                           "     FROM belterex.CHS c" & System.Environment.NewLine &
                           "     LEFT JOIN belterex.V_MVT_ELEVEUR_BOVIN_ACTIF m" & System.Environment.NewLine &
                           "     ON ((c.CpCheptel=m.CpCheptel) AND (c.Cheptel=m.Cheptel));" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Chargement du nombre de naissances des 12 derniers mois" & System.Environment.NewLine &
                           "     UPDATE e" & System.Environment.NewLine &
                           "     SET e.NbNaissances12mois = Naissances12mois.NbNaissances" & System.Environment.NewLine &
                           "     FROM" & System.Environment.NewLine &
                           "       (SELECT m.Cheptel," & System.Environment.NewLine &
                           "               Count(m.Bovin) AS NbNaissances" & System.Environment.NewLine &
                           "        FROM belterex.MVT m" & System.Environment.NewLine &
                           "        WHERE ((m.TDNais>=DATEADD(year,-1,@DtFicMVT))" & System.Environment.NewLine &
                           "           AND (m.CauseE='N')" & System.Environment.NewLine &
                           "           AND (m.Bovin Not Like '6769%'))" & System.Environment.NewLine &
                           "        GROUP BY m.Cheptel" & System.Environment.NewLine &
                           "       ) AS Naissances12mois" & System.Environment.NewLine &
                           "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                           "       ON Naissances12mois.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                           "     SET NbNaissances12mois = 0" & System.Environment.NewLine &
                           "     WHERE NbNaissances12mois IS NULL;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Chargement du nombre de femelles de plus de 12 mois" & System.Environment.NewLine &
                           "     UPDATE e" & System.Environment.NewLine &
                           "     SET e.NbFemellesPlus1an = FemellesPlus1an.NbFemelles" & System.Environment.NewLine &
                           "     FROM" & System.Environment.NewLine &
                           "       (SELECT m.Cheptel, Count(m.Bovin) AS NbFemelles" & System.Environment.NewLine &
                           "        FROM belterex.MVT m" & System.Environment.NewLine &
                           "        WHERE ((m.Sexe='2')" & System.Environment.NewLine &
                           "           AND (m.TDNais<DateAdd(year,-1,@DtFicMVT))" & System.Environment.NewLine &
                           "           AND (m.TDsortie Is Null))" & System.Environment.NewLine &
                           "        GROUP BY m.Cheptel" & System.Environment.NewLine &
                           "       ) AS FemellesPlus1an" & System.Environment.NewLine &
                           "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                           "       ON FemellesPlus1an.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                           "     SET NbFemellesPlus1an = 0" & System.Environment.NewLine &
                           "     WHERE NbFemellesPlus1an IS NULL;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Chargement du stock actuel de boucles" & System.Environment.NewLine &
                           "     UPDATE e" & System.Environment.NewLine &
                           "     SET e.StockActuel = Stock.NbN98" & System.Environment.NewLine &
                           "     FROM" & System.Environment.NewLine &
                           "       (SELECT s.Cheptel," & System.Environment.NewLine &
                           "               Count(s.Bovin) AS NbN98" & System.Environment.NewLine &
                           "        FROM belterex.V_STOCK_ELEVEUR_DISPO s" & System.Environment.NewLine &
                           "        GROUP BY s.Cheptel" & System.Environment.NewLine &
                           "       ) AS Stock" & System.Environment.NewLine &
                           "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                           "       ON Stock.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                           "     SET StockActuel = 0" & System.Environment.NewLine &
                           "     WHERE StockActuel IS NULL;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Chargement du stock de boucles en commande" & System.Environment.NewLine &
                           "     UPDATE e" & System.Environment.NewLine &
                           "     SET e.StockEnCommande = StockCommande.NbN98Commande" & System.Environment.NewLine &
                           "     FROM" & System.Environment.NewLine &
                           "       (SELECT c.NuEnt AS Cheptel," & System.Environment.NewLine &
                           "               Sum(l.NbCom) AS NbN98Commande" & System.Environment.NewLine &
                           "        FROM belterex.LCM l" & System.Environment.NewLine &
                           "        INNER JOIN belterex.CMO c" & System.Environment.NewLine &
                           "        ON ((l.NuCom = c.NuCom) AND (l.Departement = c.Departement))" & System.Environment.NewLine &
                           "        WHERE ((l.TypLigCom='4')" & System.Environment.NewLine &
                           "           AND (c.TDaLiv Is Null))" & System.Environment.NewLine &
                           "        GROUP BY c.NuEnt" & System.Environment.NewLine &
                           "       ) AS StockCommande" & System.Environment.NewLine &
                           "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                           "       ON StockCommande.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                           "     SET StockEnCommande = 0" & System.Environment.NewLine &
                           "     WHERE StockEnCommande IS NULL;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Chargement du stock N-2 de boucles" & System.Environment.NewLine &
                           "     UPDATE e" & System.Environment.NewLine &
                           "     SET e.StockPlus2ans = StockPlus2ans.NbN98Plus2ans" & System.Environment.NewLine &
                           "     FROM" & System.Environment.NewLine &
                           "       (SELECT s.Cheptel," & System.Environment.NewLine &
                           "               Count(s.Bovin) AS NbN98Plus2ans" & System.Environment.NewLine &
                           "        FROM belterex.V_STOCK_ELEVEUR_DISPO s" & System.Environment.NewLine &
                           "        WHERE s.TDAttribution<=DATEADD(year,-2,@DtFicSKB)" & System.Environment.NewLine &
                           "        GROUP BY s.Cheptel" & System.Environment.NewLine &
                           "       ) AS StockPlus2ans" & System.Environment.NewLine &
                           "       INNER JOIN stats.ETAT_STOCK_N98 e" & System.Environment.NewLine &
                           "       ON StockPlus2ans.Cheptel = e.Cheptel;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                           "     SET StockPlus2ans = 0" & System.Environment.NewLine &
                           "     WHERE StockPlus2ans IS NULL;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" & System.Environment.NewLine &
                           "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                           "     SET StockTotal = StockActuel + StockEnCommande;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "     -- Calcul du nombre total de boucles disponibles (actuel + en commande)" & System.Environment.NewLine &
                           "     UPDATE stats.ETAT_STOCK_N98" & System.Environment.NewLine &
                           "     SET TauxStockRestant =" & System.Environment.NewLine &
                           "         ((convert(decimal(7,2), StockTotal)" & System.Environment.NewLine &
                           "         / convert(decimal(7,2), NbNaissances12mois))*100)" & System.Environment.NewLine &
                           "     WHERE NbNaissances12mois > 0;" & System.Environment.NewLine &
                           System.Environment.NewLine &
                           "END")

    End Sub

End Class
End Namespace
