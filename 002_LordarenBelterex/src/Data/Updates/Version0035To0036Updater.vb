' Builds, in a fixed order, the SQL Server statements that take the belterex schema from version
' 35 to version 36. The constructor hands the base updater a data worker, a checker and the two
' version numbers. FillSqlCommands then queues each statement through the inherited Enqueue
' helpers. Drops go from dependents to what they depend on, and creates run the other way. So the
' ABO view and procedure come before the ABO table, and the three census views are dropped and
' then rebuilt bottom-up once ModeNotif exists. Both altered procedures end with a new parameter
' that has no default, so callers must pass it.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Moves the belterex schema from version 35 to 36. It removes ABO with its view and procedure,
    ''' and adds Origine to CL_ECHANGE and ModeNotif to ROC. It then rebuilds the procedures and the
    ''' sheep and goat census views that expose those two columns.
    ''' </summary>
    Friend NotInheritable Class Version0035To0036Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so every instance is set up the same way; the version numbers passed
        ''' to the base constructor tie it to a single step in the update sequence.
        ''' </summary>
        Public Sub New()
            ' 35 is the version the schema starts at and 36 the one it ends at. A new
            ' BelterexDataChecker is built for each updater, and the worker comes from
            ' BelterexDataWorker.NewInstance.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 35, 36)
        End Sub

        Protected Overrides Sub FillSqlCommands()


            ''==============================================================================
            '' -> Suppression View & Procédure supprimées
            ''==============================================================================
            EnqueueDropView("belterex.V_ABO", True)
            ' The ABO view and its procedure are queued ahead of the ABO table, so no object still
            ' naming ABO remains when the table is dropped. This order matters if the view is
            ' schema-bound, because SQL Server refuses to drop a table that a schema-bound view
            ' still references.
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_ABO", True)

            ''==============================================================================
            '' -> Suppression de la table supprimée
            ''==============================================================================
            EnqueueDropTable("belterex.ABO", True)


            ''==============================================================================
            '' -> Ajout de la colonne Origine dans la table belterex.CL_ECHANGE
            ''==============================================================================
            Enqueue("ALTER TABLE belterex.CL_ECHANGE ADD Origine varchar(1) NULL;")


            ''==============================================================================
            '' -> Ajout de l'index sur la colonne Origine dans la table belterex.CL_ECHANGE
            ''==============================================================================
            EnqueueCreateIndex("belterex.CL_ECHANGE", "CL_ECHANGE_idx4", "Origine", "INDEX")


            ''==============================================================================
            '' -> sp_SPTBCH_V_CL_ECHANGE
            ''==============================================================================
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_ECHANGE" & System.Environment.NewLine &
                            "       @UL char(13)," & System.Environment.NewLine &
                            "       @Date_Controle varchar(10)," & System.Environment.NewLine &
                            "       @Date_Trait_SIG varchar(10)," & System.Environment.NewLine &
                            "       @Date_Chgt_List_Pesee varchar(10)," & System.Environment.NewLine &
                            "       @Date_Chgt_Labo varchar(10)," & System.Environment.NewLine &
                            "       @Date_Analyse_Labo varchar(10)," & System.Environment.NewLine &
                            "       @SectCL char(3)," & System.Environment.NewLine &
                            "       @NumMicro varchar(3)," & System.Environment.NewLine &
                            "       @Origine varchar(1)" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "BEGIN" & System.Environment.NewLine &
                            System.Environment.NewLine &
                            "     -- Recheche si la clé primaire (NUMEUL + DATE_CONTROLE) existe" & System.Environment.NewLine &
                            "     DECLARE @NbLigne int;" & System.Environment.NewLine &
                            "     SET @NbLigne = (SELECT Count(*)" & System.Environment.NewLine &
                            "                    FROM belterex.CL_ECHANGE" & System.Environment.NewLine &
                            "                    WHERE ((NUMEUL=@UL) AND (DATE_CONTROLE=CONVERT(datetime, @DATE_CONTROLE, 102))));" & System.Environment.NewLine &
                            System.Environment.NewLine & System.Environment.NewLine &
                            "     -- INSERT ou UPDATE en fonction de @NbLigne" & System.Environment.NewLine &
                            "     IF (@NbLigne=0)" & System.Environment.NewLine &
                            "       BEGIN" & System.Environment.NewLine &
                            "            INSERT INTO belterex.CL_ECHANGE" & System.Environment.NewLine &
                            "                   (NUMEUL," & System.Environment.NewLine &
                            "                    DATE_CONTROLE," & System.Environment.NewLine &
                            "                    DATE_TRAIT_SIG," & System.Environment.NewLine &
                            "                    DATE_CHGT_LIST_PESEE," & System.Environment.NewLine &
                            "                    DATE_CHGT_LABO," & System.Environment.NewLine &
                            "                    DATE_ANALYSE_LABO," & System.Environment.NewLine &
                            "                    NUMERO_CONTROLEUR," & System.Environment.NewLine &
                            "                    Cheptel," & System.Environment.NewLine &
                            "                    Departement," & System.Environment.NewLine &
                            "                    NumMicro," & System.Environment.NewLine &
                            "                    Origine)" & System.Environment.NewLine &
                            "            VALUES" & System.Environment.NewLine &
                            "                   (@UL," & System.Environment.NewLine &
                            "                    CONVERT(datetime, @Date_Controle, 102)," & System.Environment.NewLine &
                            "                    CONVERT(datetime, @Date_Trait_SIG, 102)," & System.Environment.NewLine &
                            "                    CONVERT(datetime, @Date_Chgt_List_Pesee, 102)," & System.Environment.NewLine &
                            "                    CONVERT(datetime, @Date_Chgt_Labo, 102)," & System.Environment.NewLine &
                            "                    CONVERT(datetime, @Date_Analyse_Labo, 102)," & System.Environment.NewLine &
                            "                    @SectCL," & System.Environment.NewLine &
                            "                    LEFT(@UL, 8)," & System.Environment.NewLine &
                            "                    LEFT(@UL, 2)," & System.Environment.NewLine &
                            "                    @NumMicro," & System.Environment.NewLine &
                            "                    @Origine);" & System.Environment.NewLine &
                            "       END" & System.Environment.NewLine &
                            "     ELSE" & System.Environment.NewLine &
                            "       BEGIN" & System.Environment.NewLine &
                            "            UPDATE belterex.CL_ECHANGE" & System.Environment.NewLine &
                            "            SET    DATE_TRAIT_SIG=CONVERT(datetime, @Date_Trait_SIG, 102)," & System.Environment.NewLine &
                            "                   DATE_CHGT_LIST_PESEE=CONVERT(datetime, @Date_Chgt_List_Pesee, 102)," & System.Environment.NewLine &
                            "                   DATE_CHGT_LABO=CONVERT(datetime, @Date_Chgt_Labo, 102)," & System.Environment.NewLine &
                            "                   DATE_ANALYSE_LABO=CONVERT(datetime, @Date_Analyse_Labo, 102)," & System.Environment.NewLine &
                            "                   NUMERO_CONTROLEUR=@SectCL," & System.Environment.NewLine &
                            "                   NumMicro=@NumMicro," & System.Environment.NewLine &
                            "                   Origine=@Origine" & System.Environment.NewLine &
                            "            WHERE ((NUMEUL=@UL) AND (DATE_CONTROLE=CONVERT(datetime, @Date_Controle, 102)));" & System.Environment.NewLine &
                            "       END;" & System.Environment.NewLine &
                            System.Environment.NewLine &
                            "END")


            ''==============================================================================
            '' -> Ajout de la colonne ModeNotif dans la table ROC
            ''==============================================================================
            EnqueueDropView("belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT", True)
            ' V_ELEVEURS_OC_DERNIER_RECENSEMENT is dropped just before these two because it reads
            ' both of them, and its recreated form is schema-bound. SQL Server will not drop a
            ' view that a schema-bound view still references. The rebuild further down runs in
            ' reverse: V_RECENSEMENT_OC and V_MAX_RECENSEMENT_OC are created before the view that
            ' joins them. V_MAX_RECENSEMENT_OC keeps the highest Annee per Cheptel and groups on
            ' Cheptel alone.
            EnqueueDropView("belterex.V_MAX_RECENSEMENT_OC", True)
            ' V_RECENSEMENT_OC is rebuilt to carry ModeNotif. Its PIVOT sums Effectif per
            ' Categorie and groups implicitly by every other column of the inner select, so
            ' ModeNotif now joins CpCheptel, Cheptel and Annee as a grouping key. Take one herd
            ' and year with rows EFOLAN 40 and EFOVAN 10 and the same ModeNotif: the view gives
            ' OvinsLaitAnneePassee 40, OvinsViandeAnneePassee 10 and OvinsAnneePasse 50, and any
            ' absent category reads 0 through ISNULL. If those rows had different ModeNotif
            ' values, that herd and year would split into two rows. Categories outside the ten
            ' listed codes are ignored.
            EnqueueDropView("belterex.V_RECENSEMENT_OC", True)
            ' ModeNotif is added as a nullable column, so rows already in ROC read NULL.
            ' sp_SPTBCH_VS_ROC is then altered to take @ModeNotif; it only inserts and does no
            ' existence check. The last view left-joins active breeders to their latest census
            ' year. A breeder with no census therefore gets NULL census columns, not the zeros the
            ' pivot view produces. A breeder can also appear more than once when that year yields
            ' several pivot rows. TOP(100000) is what lets SQL Server accept the view's ORDER BY,
            ' and it also caps the result at that many rows.
            Enqueue("ALTER TABLE belterex.ROC ADD ModeNotif varchar(1) NULL;")

            ''==============================================================================
            '' -> Ajout de l'index sur la colonne ModeNotif dans la table ROC
            ''==============================================================================
            EnqueueCreateIndex("belterex.ROC", "ROC_idx4", "ModeNotif", "INDEX")


            ''==============================================================================
            '' -> sp_SPTBCH_VS_ROC
            ''==============================================================================
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_VS_ROC" & System.Environment.NewLine &
                       "       @CPCHEPTEL char(2)," & System.Environment.NewLine &
                       "       @CHEPTEL char(8)," & System.Environment.NewLine &
                       "       @ANNEE char(4)," & System.Environment.NewLine &
                       "       @CATEGORIE char(6)," & System.Environment.NewLine &
                       "       @EFFECTIF smallint," & System.Environment.NewLine &
                       "       @ModeNotif varchar(1)" & System.Environment.NewLine &
                       "AS" & System.Environment.NewLine &
                       "BEGIN" & System.Environment.NewLine &
                       System.Environment.NewLine &
                       "     INSERT INTO belterex.ROC" & System.Environment.NewLine &
                       "         (CpCheptel," & System.Environment.NewLine &
                       "          Cheptel," & System.Environment.NewLine &
                       "          Annee," & System.Environment.NewLine &
                       "          Categorie," & System.Environment.NewLine &
                       "          Effectif," & System.Environment.NewLine &
                       "          ModeNotif)" & System.Environment.NewLine &
                       "     VALUES" & System.Environment.NewLine &
                       "         (@CPCHEPTEL," & System.Environment.NewLine &
                       "          @CHEPTEL," & System.Environment.NewLine &
                       "          @ANNEE," & System.Environment.NewLine &
                       "          @CATEGORIE," & System.Environment.NewLine &
                       "          @EFFECTIF," & System.Environment.NewLine &
                       "          @ModeNotif);" & System.Environment.NewLine &
                       System.Environment.NewLine &
                       "END")


            ''==============================================================================
            '' -> V_RECENSEMENT_OC
            ''==============================================================================
            EnqueueWithInfo("CREATE VIEW belterex.V_RECENSEMENT_OC" & System.Environment.NewLine &
                       "WITH SCHEMABINDING" & System.Environment.NewLine &
                       "AS" & System.Environment.NewLine &
                       System.Environment.NewLine &
                       "  SELECT CpCheptel," & System.Environment.NewLine &
                       "         Cheptel," & System.Environment.NewLine &
                       "         Annee," & System.Environment.NewLine &
                       "         ModeNotif," & System.Environment.NewLine &
                       "         ISNULL([EFOLAN],0) AS OvinsLaitAnneePassee," & System.Environment.NewLine &
                       "         ISNULL([EFOVAN],0) AS OvinsViandeAnneePassee," & System.Environment.NewLine &
                       "         (ISNULL([EFOLAN],0)+ISNULL([EFOVAN],0)) AS OvinsAnneePasse," & System.Environment.NewLine &
                       "         ISNULL([REOLAN],0) AS OvinsLaitReproducteurs," & System.Environment.NewLine &
                       "         ISNULL([REOVAN],0) AS OvinsViandeReproducteurs," & System.Environment.NewLine &
                       "         (ISNULL([REOLAN],0)+ISNULL([REOVAN],0)) AS OvinsReproducteurs," & System.Environment.NewLine &
                       "         ISNULL([EFOEAP],0) AS OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                       "         ISNULL([EFCAAN],0) AS CaprinsLaitAnneePassee," & System.Environment.NewLine &
                       "         ISNULL([EFCVAN],0) AS CaprinsViandeAnneePassee," & System.Environment.NewLine &
                       "         (ISNULL([EFCAAN],0)+ISNULL([EFCVAN],0)) AS CaprinsAnneePasse," & System.Environment.NewLine &
                       "         ISNULL([RECAAN],0) AS CaprinsLaitReproducteurs," & System.Environment.NewLine &
                       "         ISNULL([RECVAN],0) AS CaprinsViandeReproducteurs," & System.Environment.NewLine &
                       "         (ISNULL([RECAAN],0)+ISNULL([RECVAN],0)) AS CaprinsReproducteurs," & System.Environment.NewLine &
                       "         ISNULL([EFCEAP],0) AS CaprinsEngraissesAnneePassee" & System.Environment.NewLine &
                       "  FROM" & System.Environment.NewLine &
                       "    (SELECT CpCheptel," & System.Environment.NewLine &
                       "            Cheptel," & System.Environment.NewLine &
                       "            Annee," & System.Environment.NewLine &
                       "            ModeNotif," & System.Environment.NewLine &
                       "            Categorie," & System.Environment.NewLine &
                       "            Effectif" & System.Environment.NewLine &
                       "     FROM belterex.ROC" & System.Environment.NewLine &
                       "    ) AS Recensement" & System.Environment.NewLine &
                       "  PIVOT (Sum(Effectif) FOR Categorie" & System.Environment.NewLine &
                       "         IN ([EFOLAN]," & System.Environment.NewLine &
                       "             [EFOVAN]," & System.Environment.NewLine &
                       "             [REOLAN]," & System.Environment.NewLine &
                       "             [REOVAN]," & System.Environment.NewLine &
                       "             [EFOEAP]," & System.Environment.NewLine &
                       "             [EFCAAN]," & System.Environment.NewLine &
                       "             [EFCVAN]," & System.Environment.NewLine &
                       "             [RECAAN]," & System.Environment.NewLine &
                       "             [RECVAN]," & System.Environment.NewLine &
                       "             [EFCEAP])" & System.Environment.NewLine &
                       "        ) AS Pvt")


            ''==============================================================================
            '' -> V_MAX_RECENSEMENT_OC
            ''==============================================================================
            EnqueueWithInfo("CREATE VIEW belterex.V_MAX_RECENSEMENT_OC" & System.Environment.NewLine &
                       "WITH SCHEMABINDING" & System.Environment.NewLine &
                       "AS" & System.Environment.NewLine &
                       "  SELECT Cheptel," & System.Environment.NewLine &
                       "         Max(Annee) AS MaxAnnee" & System.Environment.NewLine &
                       "  FROM belterex.ROC" & System.Environment.NewLine &
                       "  GROUP BY Cheptel;")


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


        End Sub

    End Class
End Namespace
