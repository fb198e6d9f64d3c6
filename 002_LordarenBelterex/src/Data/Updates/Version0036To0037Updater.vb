Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Moves the schema from 36 to 37. It rebuilds V_ELEVEURS_ACTIF and the three views built on
    ''' it, and alters sp_getcol_Cheptels_Actifs to filter on the rebuilt view.
    ''' </summary>
    Friend NotInheritable Class Version0036To0037Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Built the same way as the 35-to-36 step apart from the versions: the worker from
        ''' BelterexDataWorker.NewInstance plus a new BelterexDataChecker. No table is changed in
        ''' this step. FillSqlCommands only drops and recreates views and alters one procedure, so
        ''' existing rows are read differently but never written.
        ''' </summary>
        Public Sub New()
            ' 36 and 37 are the versions before and after this step. The start version matches the
            ' end of the 35-to-36 step.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 36, 37)
        End Sub

        ''' <summary>
        ''' The order is fixed: every dependent view is dropped first, then the base view is
        ''' recreated, then the views that select from it. V_MAX_RECENSEMENT_OC and V_RECENSEMENT_OC
        ''' are neither dropped nor recreated here, so the rebuilt census view uses the versions
        ''' left by the 35-to-36 step.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()


            ''==============================================================================
            '' -> V_ELEVEURS_ACTIF
            ''==============================================================================
            EnqueueDropView("belterex.V_ELEVEURS_PORCINS_ACTIFS", True)
            ' V_ELEVEURS_PORCINS_ACTIFS and V_ELEVEURS_OC_DERNIER_RECENSEMENT go first because
            ' they select WITH SCHEMABINDING from views dropped after them.
            EnqueueDropView("belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT", True)
            ' V_ELEVEURS_OC_ACTIFS sits between V_ELEVEURS_ACTIF and the census view, so it is
            ' dropped after its dependant and before its base.
            EnqueueDropView("belterex.V_ELEVEURS_OC_ACTIFS", True)
            ' Dropped last of the four, after both views that select from it WITH SCHEMABINDING
            ' are gone. sp_getcol_Cheptels_Actifs also reads it, but a procedure holds no schema
            ' binding, so it does not block the drop; it is altered at the end, once the view
            ' exists again. The recreated view pivots PRD by Espece, keeping MAX(TDDebPr) per
            ' species. It then concatenates one letter for each non-null start date in the fixed
            ' order B, O, C, P, V. For example, a farm with open ovine and porcine productions
            ' gets Productions 'OP', which the procedure matches with LIKE @Production.
            EnqueueDropView("belterex.V_ELEVEURS_ACTIF", True)

            ' Lists one row per active farm. It takes only PRD rows with no TDFinPr whose CHS row
            ' has TypExp '10', and leaves out one Cheptel number.
            EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_ACTIF" & System.Environment.NewLine &
                            "WITH SCHEMABINDING" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "  SELECT sRq1.Departement," & System.Environment.NewLine &
                            "         sRq1.CpCheptel," & System.Environment.NewLine &
                            "         sRq1.Cheptel," & System.Environment.NewLine &
                            "         sRq1.TDDebPrBovin," & System.Environment.NewLine &
                            "         sRq1.TDDebPrOvin," & System.Environment.NewLine &
                            "         sRq1.TDDebPrCaprin," & System.Environment.NewLine &
                            "         sRq1.TDDebPrPorcin," & System.Environment.NewLine &
                            "         sRq1.TDDebPrVolaille," & System.Environment.NewLine &
                            "         ((CASE WHEN sRq1.TDDebPrBovin IS NOT NULL THEN 'B' ELSE '' END) +" & System.Environment.NewLine &
                            "          (CASE WHEN sRq1.TDDebPrOvin IS NOT NULL THEN 'O' ELSE '' END) +" & System.Environment.NewLine &
                            "          (CASE WHEN sRq1.TDDebPrCaprin IS NOT NULL THEN 'C' ELSE '' END) +" & System.Environment.NewLine &
                            "          (CASE WHEN sRq1.TDDebPrPorcin IS NOT NULL THEN 'P' ELSE '' END) +" & System.Environment.NewLine &
                            "          (CASE WHEN sRq1.TDDebPrVolaille IS NOT NULL THEN 'V' ELSE '' END)) AS Productions" & System.Environment.NewLine &
                            "  FROM" & System.Environment.NewLine &
                            "      (SELECT Departement," & System.Environment.NewLine &
                            "              CpCheptel," & System.Environment.NewLine &
                            "              Cheptel," & System.Environment.NewLine &
                            "              [B] AS TDDebPrBovin," & System.Environment.NewLine &
                            "              [O] AS TDDebPrOvin," & System.Environment.NewLine &
                            "              [C] AS TDDebPrCaprin," & System.Environment.NewLine &
                            "              [P] AS TDDebPrPorcin," & System.Environment.NewLine &
                            "              [V] AS TDDebPrVolaille" & System.Environment.NewLine &
                            "       FROM" & System.Environment.NewLine &
                            "              (SELECT prod.CpCheptel," & System.Environment.NewLine &
                            "                      prod.Cheptel," & System.Environment.NewLine &
                            "                      prod.Espece," & System.Environment.NewLine &
                            "                      prod.TDDebPr," & System.Environment.NewLine &
                            "                      prod.TDFinPr," & System.Environment.NewLine &
                            "                      LEFT(prod.Cheptel,2) AS Departement" & System.Environment.NewLine &
                            "               FROM belterex.PRD prod" & System.Environment.NewLine &
                            "               INNER JOIN belterex.CHS ch" & System.Environment.NewLine &
                            "               ON prod.Cheptel = ch.Cheptel" & System.Environment.NewLine &
                            "               WHERE ((prod.TDFinPr Is NULL) AND (ch.TypExp = '10') AND (prod.Cheptel<>'67447999'))" & System.Environment.NewLine &
                            "              ) AS Production" & System.Environment.NewLine &
                            "       PIVOT (MAX(TDDebPr) FOR Espece IN ([B], [O], [C], [P], [V])) AS Pvt) AS sRq1;")


            ''==============================================================================
            '' -> V_ELEVEURS_OC_ACTIFS
            ''==============================================================================
            EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_OC_ACTIFS" & System.Environment.NewLine &
                            "WITH SCHEMABINDING" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "SELECT ProdOC.Departement," & System.Environment.NewLine &
                            "       ProdOC.CpCheptel," & System.Environment.NewLine &
                            "       ProdOC.Cheptel," & System.Environment.NewLine &
                            "       ProdOC.TDDebPrOvin," & System.Environment.NewLine &
                            "       ProdOC.TDDebPrCaprin," & System.Environment.NewLine &
                            "       ProdOC.Productions," & System.Environment.NewLine &
                            "       IndMarqOC.CpIndic," & System.Environment.NewLine &
                            "       IndMarqOC.Indic," & System.Environment.NewLine &
                            "       IndMarqOC.TDDebAff," & System.Environment.NewLine &
                            "       IndMarqOC.TDFinAff," & System.Environment.NewLine &
                            "       Info.BcDefType" & System.Environment.NewLine &
                            "FROM (SELECT CpCheptel," & System.Environment.NewLine &
                            "             Cheptel," & System.Environment.NewLine &
                            "             TDDebPrOvin," & System.Environment.NewLine &
                            "             TDDebPrCaprin," & System.Environment.NewLine &
                            "             Productions," & System.Environment.NewLine &
                            "             Departement" & System.Environment.NewLine &
                            "      FROM  belterex.V_ELEVEURS_ACTIF" & System.Environment.NewLine &
                            "      WHERE (TDDebPrOvin IS NOT NULL)" & System.Environment.NewLine &
                            "         OR (TDDebPrCaprin IS NOT NULL)" & System.Environment.NewLine &
                            "     ) AS ProdOC" & System.Environment.NewLine &
                            "LEFT OUTER JOIN" & System.Environment.NewLine &
                            "     (SELECT CpCheptel," & System.Environment.NewLine &
                            "             Cheptel," & System.Environment.NewLine &
                            "             CpIndic," & System.Environment.NewLine &
                            "             Indic," & System.Environment.NewLine &
                            "             TDDebAff," & System.Environment.NewLine &
                            "             TDFinAff" & System.Environment.NewLine &
                            "      FROM belterex.IND" & System.Environment.NewLine &
                            "      WHERE (TDFinAff IS NULL)" & System.Environment.NewLine &
                            "     ) AS IndMarqOC" & System.Environment.NewLine &
                            "ON ProdOC.CpCheptel = IndMarqOC.CpCheptel AND ProdOC.Cheptel = IndMarqOC.Cheptel" & System.Environment.NewLine &
                            "LEFT OUTER JOIN ede.OC_INFO AS Info" & System.Environment.NewLine &
                            "ON IndMarqOC.CpIndic = Info.CpIndicatif AND IndMarqOC.Indic = Info.NumIndicatif;")


            ''==============================================================================
            '' -> V_ELEVEURS_OC_DERNIER_RECENSEMENT
            ''==============================================================================
            EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT" & System.Environment.NewLine &
                            "WITH SCHEMABINDING" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            System.Environment.NewLine &
                            "  SELECT TOP(100000)" & System.Environment.NewLine &
                            "         el.Departement," & System.Environment.NewLine &
                            "         el.CpCheptel," & System.Environment.NewLine &
                            "         el.Cheptel," & System.Environment.NewLine &
                            "         el.TDDebPrOvin," & System.Environment.NewLine &
                            "         el.TDDebPrCaprin," & System.Environment.NewLine &
                            "         el.Productions," & System.Environment.NewLine &
                            "         el.CpIndic," & System.Environment.NewLine &
                            "         el.Indic," & System.Environment.NewLine &
                            "         el.TDDebAff," & System.Environment.NewLine &
                            "         el.TDFinAff," & System.Environment.NewLine &
                            "         el.BcDefType," & System.Environment.NewLine &
                            "         rec.Annee," & System.Environment.NewLine &
                            "         rec.ModeNotif," & System.Environment.NewLine &
                            "         rec.OvinsLaitAnneePassee," & System.Environment.NewLine &
                            "         rec.OvinsViandeAnneePassee," & System.Environment.NewLine &
                            "         rec.OvinsAnneePasse," & System.Environment.NewLine &
                            "         rec.OvinsLaitReproducteurs," & System.Environment.NewLine &
                            "         rec.OvinsViandeReproducteurs," & System.Environment.NewLine &
                            "         rec.OvinsReproducteurs," & System.Environment.NewLine &
                            "         rec.OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                            "         rec.CaprinsLaitAnneePassee," & System.Environment.NewLine &
                            "         rec.CaprinsViandeAnneePassee," & System.Environment.NewLine &
                            "         rec.CaprinsAnneePasse," & System.Environment.NewLine &
                            "         rec.CaprinsLaitReproducteurs," & System.Environment.NewLine &
                            "         rec.CaprinsViandeReproducteurs," & System.Environment.NewLine &
                            "         rec.CaprinsReproducteurs," & System.Environment.NewLine &
                            "         rec.CaprinsEngraissesAnneePassee" & System.Environment.NewLine &
                            "   FROM (belterex.V_ELEVEURS_OC_ACTIFS el" & System.Environment.NewLine &
                            "   LEFT JOIN belterex.V_MAX_RECENSEMENT_OC mr" & System.Environment.NewLine &
                            "   ON el.Cheptel = mr.Cheptel)" & System.Environment.NewLine &
                            "   LEFT JOIN belterex.V_RECENSEMENT_OC rec" & System.Environment.NewLine &
                            "   ON (mr.MaxAnnee = rec.Annee AND mr.Cheptel = rec.Cheptel)" & System.Environment.NewLine &
                            "   ORDER BY el.Cheptel ASC;")


            ''==============================================================================
            '' -> V_ELEVEURS_PORCINS_ACTIFS
            ''==============================================================================
            EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_PORCINS_ACTIFS" & System.Environment.NewLine &
                            "WITH SCHEMABINDING" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "SELECT el.Departement," & System.Environment.NewLine &
                            "       el.CpCheptel," & System.Environment.NewLine &
                            "       el.Cheptel," & System.Environment.NewLine &
                            "       el.TDDebPrPorcin," & System.Environment.NewLine &
                            "       el.Productions," & System.Environment.NewLine &
                            "       EntitePorcActives.Espece," & System.Environment.NewLine &
                            "       EntitePorcActives.TDDebPr," & System.Environment.NewLine &
                            "       EntitePorcActives.TDFinPr," & System.Environment.NewLine &
                            "       EntitePorcActives.CpEntite," & System.Environment.NewLine &
                            "       EntitePorcActives.Entite," & System.Environment.NewLine &
                            "       EntitePorcActives.TDDebRa," & System.Environment.NewLine &
                            "       EntitePorcActives.TDFinRa," & System.Environment.NewLine &
                            "       EntitePorcActives.NomEntite," & System.Environment.NewLine &
                            "       EntitePorcActives.Capacite," & System.Environment.NewLine &
                            "       EntitePorcActives.Adresse1," & System.Environment.NewLine &
                            "       EntitePorcActives.Adresse2," & System.Environment.NewLine &
                            "       EntitePorcActives.CPostal," & System.Environment.NewLine &
                            "       EntitePorcActives.Commune," & System.Environment.NewLine &
                            "       EntitePorcActives.NomCommune," & System.Environment.NewLine &
                            "       EntitePorcActives.EspeceElem," & System.Environment.NewLine &
                            "       EntitePorcActives.TDDebPrd," & System.Environment.NewLine &
                            "       EntitePorcActives.TDFinPrd," & System.Environment.NewLine &
                            "       EntitePorcActives.CodeFil," & System.Environment.NewLine &
                            "       EntitePorcActives.ModeElv," & System.Environment.NewLine &
                            "       inf.AdhCOPVIAL" & System.Environment.NewLine &
                            "FROM belterex.V_ELEVEURS_ACTIF el" & System.Environment.NewLine &
                            "LEFT OUTER JOIN" & System.Environment.NewLine &
                            "     (SELECT CpCheptel," & System.Environment.NewLine &
                            "             Cheptel," & System.Environment.NewLine &
                            "             Espece," & System.Environment.NewLine &
                            "             TDDebPr," & System.Environment.NewLine &
                            "             TDFinPr," & System.Environment.NewLine &
                            "             CpEntite," & System.Environment.NewLine &
                            "             Entite," & System.Environment.NewLine &
                            "             TDDebRa," & System.Environment.NewLine &
                            "             TDFinRa," & System.Environment.NewLine &
                            "             NomEntite," & System.Environment.NewLine &
                            "             Capacite," & System.Environment.NewLine &
                            "             Adresse1," & System.Environment.NewLine &
                            "             Adresse2," & System.Environment.NewLine &
                            "             CPostal," & System.Environment.NewLine &
                            "             Commune," & System.Environment.NewLine &
                            "             NomCommune," & System.Environment.NewLine &
                            "             EspeceElem," & System.Environment.NewLine &
                            "             TDDebPrd," & System.Environment.NewLine &
                            "             TDFinPrd," & System.Environment.NewLine &
                            "             CodeFil," & System.Environment.NewLine &
                            "             ModeElv" & System.Environment.NewLine &
                            "      FROM belterex.V_ENTITE_GLOBAL" & System.Environment.NewLine &
                            "      WHERE (Espece = 'P') AND (TDFinPr IS NULL)" & System.Environment.NewLine &
                            "     ) AS EntitePorcActives" & System.Environment.NewLine &
                            "ON el.Cheptel = EntitePorcActives.Cheptel AND el.CpCheptel = EntitePorcActives.CpCheptel" & System.Environment.NewLine &
                            "LEFT OUTER JOIN ede.PORC_INFO inf" & System.Environment.NewLine &
                            "ON EntitePorcActives.Entite = inf.Entite AND EntitePorcActives.CpEntite = inf.CpEntite" & System.Environment.NewLine &
                            "WHERE ((el.TDDebPrPorcin IS NOT NULL) AND (EntitePorcActives.TDFinRa IS NULL));")


            ''==============================================================================
            '' -> sp_getcol_Cheptels_Actifs
            ''==============================================================================
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_Cheptels_Actifs" & System.Environment.NewLine &
                            "       @Departement varchar(3)," & System.Environment.NewLine &
                            "       @Production varchar(3)," & System.Environment.NewLine &
                            "       @bTestRattachementBaseCA67 bit," & System.Environment.NewLine &
                            "       @bEstRattachementBaseCA67 bit" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "BEGIN" & System.Environment.NewLine &
                            System.Environment.NewLine &
                            "       IF (@bTestRattachementBaseCA67=0)" & System.Environment.NewLine &
                            "          BEGIN" & System.Environment.NewLine &
                            "               SELECT ch.*" & System.Environment.NewLine &
                            "               FROM belterex.V_ELEVEURS_ACTIF a" & System.Environment.NewLine &
                            "               INNER JOIN belterex.V_CheptelAsTiers_DernierDet ch" & System.Environment.NewLine &
                            "               ON ((a.CpCheptel = ch.PaysTiers) AND (a.Cheptel = ch.NumTiers))" & System.Environment.NewLine &
                            "               WHERE ((a.Cheptel LIKE @Departement)" & System.Environment.NewLine &
                            "                  AND (a.Productions LIKE @Production))" & System.Environment.NewLine &
                            "          END" & System.Environment.NewLine &
                            "       ELSE" & System.Environment.NewLine &
                            "          BEGIN" & System.Environment.NewLine &
                            "               SELECT ch.*" & System.Environment.NewLine &
                            "               FROM belterex.V_ELEVEURS_ACTIF a" & System.Environment.NewLine &
                            "               INNER JOIN belterex.V_CheptelAsTiers_DernierDet ch" & System.Environment.NewLine &
                            "               ON ((a.CpCheptel = ch.PaysTiers) AND (a.Cheptel = ch.NumTiers))" & System.Environment.NewLine &
                            "               WHERE ((a.Cheptel LIKE @Departement)" & System.Environment.NewLine &
                            "                  AND (a.Productions LIKE @Production)" & System.Environment.NewLine &
                            "                  AND (((@bEstRattachementBaseCA67=1) AND (ch.CdBdChab67 IS NOT NULL))" & System.Environment.NewLine &
                            "                       OR" & System.Environment.NewLine &
                            "                       ((@bEstRattachementBaseCA67=0) AND (ch.CdBdChab67 IS NULL)))" & System.Environment.NewLine &
                            "                     )" & System.Environment.NewLine &
                            "          END" & System.Environment.NewLine &
                            System.Environment.NewLine &
                            "END")

        End Sub

    End Class
End Namespace
