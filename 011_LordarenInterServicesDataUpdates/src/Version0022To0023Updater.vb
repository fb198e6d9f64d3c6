Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Moves the inter-services database schema from version 22 to 23 for the sheep and goat
    ''' cotisation work. Its one override hands the inherited Enqueue and EnqueueWithInfo a series
    ''' of separate command texts: column changes on FAC_COMPL_COTISATION and FAC_TYPE_COTISATION,
    ''' five ALTER PROCEDURE texts, and six REF_DIVERS inserts. The column changes come before the
    ''' procedures that name them. SQL Server checks column names of an existing table when it
    ''' compiles a procedure, so an ALTER PROCEDURE placed earlier would fail with an invalid column
    ''' name. Each procedure text starts with ALTER PROCEDURE and holds nothing else, because SQL
    ''' Server requires that statement to be alone in its batch.
    ''' </summary>
    Friend NotInheritable Class Version0022To0023Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Holds no state of its own, and all behaviour sits in FillSqlCommands. Whatever
        ''' InterServicesDataWorker.NewInstance returns, and a new InterServicesDataChecker, go
        ''' straight to the base constructor together with the version pair. Each updater built here
        ''' therefore carries its own checker object.
        ''' </summary>
        Public Sub New()
            ' 22 and 23 are the source and target schema versions of this step, matching the class
            ' name.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 22, 23)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' Modification structurelle table FAC_COMPL_COTISATION :
            ' - Ajout variables gestion cotisation ovin-caprin 2021 : AvecForfaitOC, AvecForfaitCvoOC, AvecCvoOvins, AvecCvoCaprins, AnneeRecensementOC, OvinsLaitReproducteurs, OvinsViandeReproducteurs, CaprinsLaitReproducteurs, CaprinsViandeReproducteurs, OvinsEngraissesAnneePassee, CaprinsEngraissesAnneePassee
            ' - Mise à jour procédure stockée Action_FAC_COMPL_COTISATION pour prise en cpte des nouvelles variables de calcul cotisation OC
            ' Modification structurelle table FAC_TYPE_COTISATION :
            ' - Ajout variables de gestion cotisation ovin-caprin 2021 : DtRechActifOC, OnlyActifsDtJour
            ' - Mise à jour procédure stockée Action_FAC_TYPE_COTISATION pour prise en cpte des nouvelles variables de type cotisation
            ' - Mise à jour procedure stockées sp_getcol_FAC_COMPL_COTISATION et sp_getcol_FAC_FACTURE_Cotisation pour prise en cpte des nouvelles variables de type cotisation
            '       (pas de modification de la procédure Action_FAC_FACTURE car les informations sur les factures FAC_COMPL_COTISATION ne sont gérées qu'en lecture par cette procédure)
            ' - Mise à jour procedure stockée sp_cherche_edit_masse_cotisation : filtre sur Dt Mise en Facturation plutôt que sur type d'édition pour ramènement des cotisations susceptibles d'éditions de masse
            ' Insertion REF_DIVERS pour gestion cotisation ovin-caprin 2021 (COSSTY,COSELE,  COMODE)


            ' Modification structurelle table FAC_COMPL_COTISATION : Ajout variables gestion cotisation ovin-caprin 2021
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecForfaitOC bit NULL;")
            ' Each column is added by its own ALTER TABLE text, and the backfill UPDATE below is a
            ' separate text too. SQL Server compiles a whole batch before running it. An UPDATE
            ' naming these columns in the same text as the ADD that creates them would therefore
            ' be rejected as naming an invalid column. Keeping them apart avoids that, provided
            ' each text runs as its own batch. Until the UPDATE runs, every existing row holds
            ' NULL in the new flags.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecForfaitCvoOC bit NULL;")
            ' A bit column stores 0, 1 or NULL. Any nonzero number converted to bit becomes 1, so
            ' a caller of Action_FAC_COMPL_COTISATION passing 5 for @AvecCvoOvins stores 1. The
            ' strings 'TRUE' and 'FALSE' convert to 1 and 0. Once the column is made NOT NULL
            ' below, 0 and 1 are the only values a row can hold.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecCvoOvins bit NULL;")
            ' These four ADD statements and the UPDATE after them must name the same columns. A
            ' flag added here but left out of the UPDATE SET list keeps NULL on existing rows, and
            ' its ALTER COLUMN ... NOT NULL then fails as soon as the table holds a row. On an
            ' empty table such a mismatch passes unnoticed, so a run against a database without
            ' rows does not prove the list is complete.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecCvoCaprins bit NULL;")
            ' Sets all four new bit flags to 0 on every existing row, since there is no WHERE
            ' clause. It must run after the four ADD statements and before the four ALTER COLUMN
            ' ... NOT NULL statements. SQL Server refuses a NOT NULL column with no default on a
            ' table that already has rows. It also refuses to make a column NOT NULL while any row
            ' holds NULL in it. On an empty table this UPDATE touches nothing and the later
            ' statements still succeed.
            Me.Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecForfaitOC=0, AvecForfaitCvoOC=0, AvecCvoOvins=0, AvecCvoCaprins=0;")
            ' From here on the four flags cannot be NULL. Action_FAC_COMPL_COTISATION writes
            ' @AvecForfaitOC, @AvecForfaitCvoOC, @AvecCvoOvins and @AvecCvoCaprins straight into
            ' these columns on insert and on update. Passing NULL for any of them therefore makes
            ' that call fail.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecForfaitOC bit NOT NULL;")
            ' Each ALTER COLUMN restates the type as bit, and SQL Server takes the type written
            ' here as the column's new type. Writing a different type would convert the stored 0
            ' and 1 values, not only change nullability. Each statement checks every row for NULL
            ' before it succeeds.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecForfaitCvoOC bit NOT NULL;")
            ' None of the parameters of the rewritten Action_FAC_COMPL_COTISATION has a default
            ' value. Every call must now supply these four flags and the seven other new values. A
            ' caller that still passes only the former parameter list gets an error naming a
            ' parameter that was not supplied, whatever @MODE it uses, including 'D'.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecCvoOvins bit NOT NULL;")
            ' After this statement the four flags are the only new FAC_COMPL_COTISATION columns
            ' that refuse NULL. The seven added below accept NULL, so the Action procedure stores
            ' a NULL census year or count without complaint. In mode 'U' the procedure overwrites
            ' every listed column from its parameter, so a caller changing one field must pass
            ' back all the others, the four flags included, or they are replaced. An
            ' @IdComplCotisation that matches no row updates nothing and raises no error.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecCvoCaprins bit NOT NULL;")
            ' Left nullable and not backfilled, so rows written before this step read NULL here.
            ' It holds at most four characters, the same width as the @AnneeRecensementOC
            ' parameter. A longer value passed to that varchar(4) parameter is cut to four
            ' characters without an error.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AnneeRecensementOC varchar(4) NULL;")
            ' decimal(4,0) holds whole numbers from -9999 to 9999. A count of 10000 raises an
            ' arithmetic overflow when converted to the procedure parameter, and a fractional
            ' value such as 12.6 is rounded to 13. This column and the five counts after it stay
            ' nullable with no backfill, so rows written before this step read NULL in all six.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD OvinsLaitReproducteurs decimal(4,0) NULL;")
            ' Adding a nullable column with no default changes only table metadata in SQL Server.
            ' None of these six ADD statements rewrites existing rows, even on a large table. A
            ' non-NULL decimal(4,0) value takes five bytes of storage, so a row holding all six
            ' counts uses thirty bytes for them.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD OvinsViandeReproducteurs decimal(4,0) NULL;")
            ' The table holds no total of these counts. In T-SQL, adding two decimal(4,0) values
            ' gives decimal(5,0), so 9999 + 9999 yields 19998 without error inside an expression.
            ' Writing such a total back into one of these columns, or into a decimal(4,0)
            ' parameter, overflows. For example, OvinsLaitReproducteurs 120 plus
            ' OvinsViandeReproducteurs 80 gives 200, which fits.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD CaprinsLaitReproducteurs decimal(4,0) NULL;")
            ' Rows written before this step read NULL here, while newer rows may hold 0, and
            ' aggregates treat the two differently. For three rows holding 10, NULL and 0, SUM
            ' gives 10, COUNT of the column gives 2 and AVG gives 5, because NULL rows are
            ' skipped. Treating NULL as zero requires wrapping the column in ISNULL or COALESCE.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD CaprinsViandeReproducteurs decimal(4,0) NULL;")
            ' sp_getcol_FAC_COMPL_COTISATION returns FAC_COMPL_COTISATION.* and
            ' sp_cherche_edit_masse_cotisation returns c.*. SQL Server expands * when a procedure
            ' is compiled, so after this step both result sets carry all eleven new columns with
            ' no change to their select lists. Columns added by ALTER TABLE ADD go after the
            ' existing ones, so a reader mapping columns by position finds the new ones at the
            ' end.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD OvinsEngraissesAnneePassee decimal(4,0) NULL;")
            ' This last ADD completes the set that the rewritten Action_FAC_COMPL_COTISATION,
            ' enqueued next, names in its INSERT column list and UPDATE SET list. In mode 'I' the
            ' procedure writes every parameter, then sets @IdComplCotisation from
            ' SCOPE_IDENTITY(). Any value the caller passed in that OUTPUT parameter is therefore
            ' ignored on insert. A @MODE other than 'I', 'U' or 'D' runs none of the three
            ' branches and changes nothing.
            Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD CaprinsEngraissesAnneePassee decimal(4,0) NULL;")

            ' Mise à jour procédure stockée Action_FAC_COMPL_COTISATION (ajout argument pour gestion cotisation ovin-caprin 2021)
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
                               "       @MODE char(1)," & Environment.NewLine &
                               "       @IdComplCotisation int OUTPUT," & Environment.NewLine &
                               "       @CpTiers char(2)," & Environment.NewLine &
                               "       @NumTiers char(8)," & Environment.NewLine &
                               "       @TypeTiers int," & Environment.NewLine &
                               "       @CdAnnee char(2)," & Environment.NewLine &
                               "       @CdOrganisme char(5)," & Environment.NewLine &
                               "       @CdTypeCotisation int," & Environment.NewLine &
                               "       @TypeFacture char(1)," & Environment.NewLine &
                               "       @DtCreation datetime," & Environment.NewLine &
                               "       @Commentaire varchar(255)," & Environment.NewLine &
                               "       @Categorie varchar(4)," & Environment.NewLine &
                               "       @AdhEstElevage bit," & Environment.NewLine &
                               "       @SectCL varchar(3)," & Environment.NewLine &
                               "       @DtEditLivreBovin datetime," & Environment.NewLine &
                               "       @NbBovins smallint," & Environment.NewLine &
                               "       @NbPages tinyint," & Environment.NewLine &
                               "       @NbMvtPapier int," & Environment.NewLine &
                               "       @NbMvtElectronique int," & Environment.NewLine &
                               "       @NbMvtIgnore int," & Environment.NewLine &
                               "       @AvecRemise bit," & Environment.NewLine &
                               "       @QuantiteRemise decimal(8,2)," & Environment.NewLine &
                               "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                               "       @AvecPartASDA bit," & Environment.NewLine &
                               "       @AvecPartGDS bit," & Environment.NewLine &
                               "       @AvecPartFDSEA bit," & Environment.NewLine &
                               "       @AvecPartEDE bit," & Environment.NewLine &
                               "       @AvecPartCaisseSolidarite bit," & Environment.NewLine &
                               "       @AvecRemboursementN98 bit," & Environment.NewLine &
                               "       @NbTotalN98 decimal(3,0)," & Environment.NewLine &
                               "       @NbRemboursementN98 decimal(3,0)," & Environment.NewLine &
                               "       @AvecCvoBovins bit," & Environment.NewLine &
                               "       @UbeVache decimal(6,2)," & Environment.NewLine &
                               "       @UbeAutreBovins decimal(6,2)," & Environment.NewLine &
                               "       @AvecForfaitIpg bit," & Environment.NewLine &
                               "       @AvecIpgSurNbBovins bit," & Environment.NewLine &
                               "       @AvecForfaitOC bit," & Environment.NewLine &
                               "       @AvecForfaitCvoOC bit," & Environment.NewLine &
                               "       @AvecCvoOvins bit," & Environment.NewLine &
                               "       @AvecCvoCaprins bit," & Environment.NewLine &
                               "       @AnneeRecensementOC varchar(4)," & Environment.NewLine &
                               "       @OvinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
                               "       @OvinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
                               "       @CaprinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
                               "       @CaprinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
                               "       @OvinsEngraissesAnneePassee decimal(4,0)," & Environment.NewLine &
                               "       @CaprinsEngraissesAnneePassee decimal(4,0)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     IF (@MODE='I')" & Environment.NewLine &
                               "            BEGIN" & Environment.NewLine &
                               "            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                               "                   (CpTiers," & Environment.NewLine &
                               "                    NumTiers," & Environment.NewLine &
                               "                    TypeTiers," & Environment.NewLine &
                               "                    CdAnnee," & Environment.NewLine &
                               "                    CdOrganisme," & Environment.NewLine &
                               "                    CdTypeCotisation," & Environment.NewLine &
                               "                    TypeFacture," & Environment.NewLine &
                               "                    DtCreation," & Environment.NewLine &
                               "                    Commentaire," & Environment.NewLine &
                               "                    Categorie," & Environment.NewLine &
                               "                    AdhEstElevage," & Environment.NewLine &
                               "                    SectCL," & Environment.NewLine &
                               "                    DtEditLivreBovin," & Environment.NewLine &
                               "                    NbBovins," & Environment.NewLine &
                               "                    NbPages," & Environment.NewLine &
                               "                    NbMvtPapier," & Environment.NewLine &
                               "                    NbMvtElectronique," & Environment.NewLine &
                               "                    NbMvtIgnore," & Environment.NewLine &
                               "                    AvecRemise," & Environment.NewLine &
                               "                    QuantiteRemise," & Environment.NewLine &
                               "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                               "                    AvecPartASDA," & Environment.NewLine &
                               "                    AvecPartGDS," & Environment.NewLine &
                               "                    AvecPartFDSEA," & Environment.NewLine &
                               "                    AvecPartEDE," & Environment.NewLine &
                               "                    AvecPartCaisseSolidarite," & Environment.NewLine &
                               "                    AvecRemboursementN98," & Environment.NewLine &
                               "                    NbTotalN98," & Environment.NewLine &
                               "                    NbRemboursementN98," & Environment.NewLine &
                               "                    AvecCvoBovins," & Environment.NewLine &
                               "                    UbeVache," & Environment.NewLine &
                               "                    UbeAutreBovins," & Environment.NewLine &
                               "                    AvecForfaitIpg," & Environment.NewLine &
                               "                    AvecIpgSurNbBovins," & Environment.NewLine &
                               "                    AvecForfaitOC," & Environment.NewLine &
                               "                    AvecForfaitCvoOC," & Environment.NewLine &
                               "                    AvecCvoOvins," & Environment.NewLine &
                               "                    AvecCvoCaprins," & Environment.NewLine &
                               "                    AnneeRecensementOC," & Environment.NewLine &
                               "                    OvinsLaitReproducteurs," & Environment.NewLine &
                               "                    OvinsViandeReproducteurs," & Environment.NewLine &
                               "                    CaprinsLaitReproducteurs," & Environment.NewLine &
                               "                    CaprinsViandeReproducteurs," & Environment.NewLine &
                               "                    OvinsEngraissesAnneePassee," & Environment.NewLine &
                               "                    CaprinsEngraissesAnneePassee)" & Environment.NewLine &
                               "            VALUES" & Environment.NewLine &
                               "                   (@CpTiers," & Environment.NewLine &
                               "                    @NumTiers," & Environment.NewLine &
                               "                    @TypeTiers," & Environment.NewLine &
                               "                    @CdAnnee," & Environment.NewLine &
                               "                    @CdOrganisme," & Environment.NewLine &
                               "                    @CdTypeCotisation," & Environment.NewLine &
                               "                    @TypeFacture," & Environment.NewLine &
                               "                    @DtCreation," & Environment.NewLine &
                               "                    @Commentaire," & Environment.NewLine &
                               "                    @Categorie," & Environment.NewLine &
                               "                    @AdhEstElevage," & Environment.NewLine &
                               "                    @SectCL," & Environment.NewLine &
                               "                    @DtEditLivreBovin," & Environment.NewLine &
                               "                    @NbBovins," & Environment.NewLine &
                               "                    @NbPages," & Environment.NewLine &
                               "                    @NbMvtPapier," & Environment.NewLine &
                               "                    @NbMvtElectronique," & Environment.NewLine &
                               "                    @NbMvtIgnore," & Environment.NewLine &
                               "                    @AvecRemise," & Environment.NewLine &
                               "                    @QuantiteRemise," & Environment.NewLine &
                               "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                               "                    @AvecPartASDA," & Environment.NewLine &
                               "                    @AvecPartGDS," & Environment.NewLine &
                               "                    @AvecPartFDSEA," & Environment.NewLine &
                               "                    @AvecPartEDE," & Environment.NewLine &
                               "                    @AvecPartCaisseSolidarite," & Environment.NewLine &
                               "                    @AvecRemboursementN98," & Environment.NewLine &
                               "                    @NbTotalN98," & Environment.NewLine &
                               "                    @NbRemboursementN98," & Environment.NewLine &
                               "                    @AvecCvoBovins," & Environment.NewLine &
                               "                    @UbeVache," & Environment.NewLine &
                               "                    @UbeAutreBovins," & Environment.NewLine &
                               "                    @AvecForfaitIpg," & Environment.NewLine &
                               "                    @AvecIpgSurNbBovins," & Environment.NewLine &
                               "                    @AvecForfaitOC," & Environment.NewLine &
                               "                    @AvecForfaitCvoOC," & Environment.NewLine &
                               "                    @AvecCvoOvins," & Environment.NewLine &
                               "                    @AvecCvoCaprins," & Environment.NewLine &
                               "                    @AnneeRecensementOC," & Environment.NewLine &
                               "                    @OvinsLaitReproducteurs," & Environment.NewLine &
                               "                    @OvinsViandeReproducteurs," & Environment.NewLine &
                               "                    @CaprinsLaitReproducteurs," & Environment.NewLine &
                               "                    @CaprinsViandeReproducteurs," & Environment.NewLine &
                               "                    @OvinsEngraissesAnneePassee," & Environment.NewLine &
                               "                    @CaprinsEngraissesAnneePassee);" & Environment.NewLine &
                               "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                               "            END" & Environment.NewLine & Environment.NewLine &
                               "     IF (@MODE='U')" & Environment.NewLine &
                               "            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                               "            SET CpTiers=@CpTiers," & Environment.NewLine &
                               "                NumTiers=@NumTiers," & Environment.NewLine &
                               "                TypeTiers=@TypeTiers," & Environment.NewLine &
                               "                CdAnnee=@CdAnnee," & Environment.NewLine &
                               "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                               "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                               "                TypeFacture=@TypeFacture," & Environment.NewLine &
                               "                DtCreation=@DtCreation," & Environment.NewLine &
                               "                Commentaire=@Commentaire," & Environment.NewLine &
                               "                Categorie=@Categorie," & Environment.NewLine &
                               "                AdhEstElevage=@AdhEstElevage," & Environment.NewLine &
                               "                SectCL=@SectCL," & Environment.NewLine &
                               "                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine &
                               "                NbBovins=@NbBovins," & Environment.NewLine &
                               "                NbPages=@NbPages," & Environment.NewLine &
                               "                NbMvtPapier=@NbMvtPapier," & Environment.NewLine &
                               "                NbMvtElectronique=@NbMvtElectronique," & Environment.NewLine &
                               "                NbMvtIgnore=@NbMvtIgnore," & Environment.NewLine &
                               "                AvecRemise=@AvecRemise," & Environment.NewLine &
                               "                QuantiteRemise=@QuantiteRemise," & Environment.NewLine &
                               "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                               "                AvecPartASDA=@AvecPartASDA," & Environment.NewLine &
                               "                AvecPartGDS=@AvecPartGDS," & Environment.NewLine &
                               "                AvecPartFDSEA=@AvecPartFDSEA," & Environment.NewLine &
                               "                AvecPartEDE=@AvecPartEDE," & Environment.NewLine &
                               "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & Environment.NewLine &
                               "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                               "                NbTotalN98=@NbTotalN98," & Environment.NewLine &
                               "                NbRemboursementN98=@NbRemboursementN98," & Environment.NewLine &
                               "                AvecCvoBovins=@AvecCvoBovins," & Environment.NewLine &
                               "                UbeVache=@UbeVache," & Environment.NewLine &
                               "                UbeAutreBovins=@UbeAutreBovins," & Environment.NewLine &
                               "                AvecForfaitIpg=@AvecForfaitIpg," & Environment.NewLine &
                               "                AvecIpgSurNbBovins=@AvecIpgSurNbBovins," & Environment.NewLine &
                               "                AvecForfaitOC=@AvecForfaitOC," & Environment.NewLine &
                               "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & Environment.NewLine &
                               "                AvecCvoOvins=@AvecCvoOvins," & Environment.NewLine &
                               "                AvecCvoCaprins=@AvecCvoCaprins," & Environment.NewLine &
                               "                AnneeRecensementOC=@AnneeRecensementOC," & Environment.NewLine &
                               "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & Environment.NewLine &
                               "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & Environment.NewLine &
                               "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & Environment.NewLine &
                               "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & Environment.NewLine &
                               "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & Environment.NewLine &
                               "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee" & Environment.NewLine &
                               "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
                               "     IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                               "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine & Environment.NewLine &
                               "END")

            ' Modification structurelle table FAC_TYPE_COTISATION : Ajout variables de gestion cotisation ovin-caprin 2021
            Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ADD DtRechActifOC datetime NULL;")
            ' DtRechActifOC stays nullable with no backfill, so existing cotisation types read
            ' NULL there. Only OnlyActifsDtJour goes through the add, backfill and NOT NULL
            ' sequence below.
            Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ADD OnlyActifsDtJour bit NULL;")
            ' Sets OnlyActifsDtJour to 0 on every existing cotisation type. The same order rule
            ' applies as for FAC_COMPL_COTISATION: this must sit between the ADD and the ALTER
            ' COLUMN ... NOT NULL.
            Me.Enqueue("UPDATE dbo.FAC_TYPE_COTISATION SET OnlyActifsDtJour=0;")
            ' After this, Action_FAC_TYPE_COTISATION writes @OnlyActifsDtJour straight into a NOT
            ' NULL column, so a NULL argument makes insert or update fail.
            Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN OnlyActifsDtJour bit NOT NULL;")

            ' Mise à jour procédure stockée Action_FAC_TYPE_COTISATION (ajout argument pour gestion cotisation ovin-caprin 2021)
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine &
                               "       @MODE char(1)," & Environment.NewLine &
                               "       @IdTypeCotisation int OUTPUT," & Environment.NewLine &
                               "       @CdCampagne char(2)," & Environment.NewLine &
                               "       @Espece char(2)," & Environment.NewLine &
                               "       @CdOrganisme char(5)," & Environment.NewLine &
                               "       @CdPrestation int," & Environment.NewLine &
                               "       @TauxMinRemiseNotifElectronique int," & Environment.NewLine &
                               "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                               "       @MinNbBovins int," & Environment.NewLine &
                               "       @MaxNbBovins int," & Environment.NewLine &
                               "       @Libelle varchar(100)," & Environment.NewLine &
                               "       @ModeSelection varchar(4)," & Environment.NewLine &
                               "       @DepartementSelection varchar(2)," & Environment.NewLine &
                               "       @SousTypeCotisation varchar(4)," & Environment.NewLine &
                               "       @AvecRemboursementN98 bit," & Environment.NewLine &
                               "       @FranchiseRemboursementN98 int," & Environment.NewLine &
                               "       @DtRechActifOC datetime," & Environment.NewLine &
                               "       @OnlyActifsDtJour bit" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     IF (@MODE='I')" & Environment.NewLine &
                               "            BEGIN" & Environment.NewLine &
                               "            INSERT INTO dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                               "                   (CdCampagne," & Environment.NewLine &
                               "                    Espece," & Environment.NewLine &
                               "                    CdOrganisme," & Environment.NewLine &
                               "                    CdPrestation," & Environment.NewLine &
                               "                    TauxMinRemiseNotifElectronique," & Environment.NewLine &
                               "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                               "                    MinNbBovins," & Environment.NewLine &
                               "                    MaxNbBovins," & Environment.NewLine &
                               "                    Libelle," & Environment.NewLine &
                               "                    ModeSelection," & Environment.NewLine &
                               "                    DepartementSelection," & Environment.NewLine &
                               "                    SousTypeCotisation," & Environment.NewLine &
                               "                    AvecRemboursementN98," & Environment.NewLine &
                               "                    FranchiseRemboursementN98," & Environment.NewLine &
                               "                    DtRechActifOC," & Environment.NewLine &
                               "                    OnlyActifsDtJour)" & Environment.NewLine &
                               "            VALUES" & Environment.NewLine &
                               "                   (@CdCampagne," & Environment.NewLine &
                               "                    @Espece," & Environment.NewLine &
                               "                    @CdOrganisme," & Environment.NewLine &
                               "                    @CdPrestation," & Environment.NewLine &
                               "                    @TauxMinRemiseNotifElectronique," & Environment.NewLine &
                               "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                               "                    @MinNbBovins," & Environment.NewLine &
                               "                    @MaxNbBovins," & Environment.NewLine &
                               "                    @Libelle," & Environment.NewLine &
                               "                    @ModeSelection," & Environment.NewLine &
                               "                    @DepartementSelection," & Environment.NewLine &
                               "                    @SousTypeCotisation," & Environment.NewLine &
                               "                    @AvecRemboursementN98," & Environment.NewLine &
                               "                    @FranchiseRemboursementN98," & Environment.NewLine &
                               "                    @DtRechActifOC," & Environment.NewLine &
                               "                    @OnlyActifsDtJour);" & Environment.NewLine &
                               "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                               "            END" & Environment.NewLine & Environment.NewLine &
                               "     IF (@MODE='U')" & Environment.NewLine &
                               "            UPDATE dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                               "            SET CdCampagne=@CdCampagne," & Environment.NewLine &
                               "                Espece=@Espece," & Environment.NewLine &
                               "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                               "                CdPrestation=@CdPrestation," & Environment.NewLine &
                               "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & Environment.NewLine &
                               "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                               "                MinNbBovins=@MinNbBovins," & Environment.NewLine &
                               "                MaxNbBovins=@MaxNbBovins," & Environment.NewLine &
                               "                Libelle=@Libelle," & Environment.NewLine &
                               "                ModeSelection=@ModeSelection," & Environment.NewLine &
                               "                DepartementSelection=@DepartementSelection," & Environment.NewLine &
                               "                SousTypeCotisation=@SousTypeCotisation," & Environment.NewLine &
                               "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                               "                FranchiseRemboursementN98=@FranchiseRemboursementN98," & Environment.NewLine &
                               "                DtRechActifOC=@DtRechActifOC," & Environment.NewLine &
                               "                OnlyActifsDtJour=@OnlyActifsDtJour" & Environment.NewLine &
                               "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
                               "     IF (@MODE='D')" & Environment.NewLine &
                               "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                               "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine & Environment.NewLine &
                               "END")

            ' Mise à jour procedure stockées sp_getcol_FAC_COMPL_COTISATION et sp_getcol_FAC_FACTURE_Cotisation pour prise en cpte des nouvelles variables de type cotisation
            ' (pas de modification de la procédure Action_FAC_FACTURE car les informations sur les factures FAC_COMPL_COTISATION ne sont gérées qu'en lecture par cette procédure)
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION" & Environment.NewLine &
                               "       @Annee char(2)," & Environment.NewLine &
                               "       @CdTypeCotisation int," & Environment.NewLine &
                               "       @Departement varchar(3)," & Environment.NewLine &
                               "       @TestMiseEnFact bit," & Environment.NewLine &
                               "       @EstMiseEnFact bit," & Environment.NewLine &
                               "       @TestDemandeFact bit," & Environment.NewLine &
                               "       @EstDemandeFact bit," & Environment.NewLine &
                               "       @TestAnnule bit," & Environment.NewLine &
                               "       @EstAnnule bit," & Environment.NewLine &
                               "       @TestPaye bit," & Environment.NewLine &
                               "       @EstPaye bit," & Environment.NewLine &
                               "       @AdhHCP bit," & Environment.NewLine &
                               "       @AdhCPL bit," & Environment.NewLine &
                               "       @AdhCPV bit," & Environment.NewLine &
                               "       @AdhCPLV bit" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "     --- IDEM dbo.sp_getcol_FAC_FACTURE_Cotisation mais renvoi un type FAC_COMPL_COTISATION" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                               "     WITH" & Environment.NewLine &
                               "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT IdFacture," & Environment.NewLine &
                               "                NumTiers," & Environment.NewLine &
                               "                Annule," & Environment.NewLine &
                               "                Categorie," & Environment.NewLine &
                               "                DtMiseEnFact," & Environment.NewLine &
                               "                CdDemandeFact," & Environment.NewLine &
                               "                CdComplCotisation," & Environment.NewLine &
                               "                NumOrdre," & Environment.NewLine &
                               "                ResteAPayer" & Environment.NewLine &
                               "         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                               "         WHERE (" & Environment.NewLine &
                               "                (Annee=@Annee)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (NumTiers like @Departement)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (" & Environment.NewLine &
                               "                 ((CdTypeCotisation=@CdTypeCotisation) AND (@CdTypeCotisation>0)) /* Un type de cotisation en particulier */" & Environment.NewLine &
                               "                 OR" & Environment.NewLine &
                               "                 (@CdTypeCotisation<=0) /* Tout type de cotisation */" & Environment.NewLine &
                               "                )" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpFiltreAnnule /* Recherche des cotisations si filtre sur annulation */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmpListeCot" & Environment.NewLine &
                               "         WHERE ((@TestAnnule=1) AND (Annule=@EstAnnule))" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (@TestAnnule=0)" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpFiltreMiseEnFact /* Recherche des cotisations si filtre sur mise en facturation */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmpFiltreAnnule" & Environment.NewLine &
                               "         WHERE (" & Environment.NewLine &
                               "                (@TestMiseEnFact=1)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (" & Environment.NewLine &
                               "                 ((@EstMiseEnFact=1) AND (DtMiseEnFact is not null))" & Environment.NewLine &
                               "                 OR" & Environment.NewLine &
                               "                 ((@EstMiseEnFact=0) AND (DtMiseEnFact is null))" & Environment.NewLine &
                               "                )" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (@TestMiseEnFact=0)" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpFiltreDemFact /* Recherche des cotisations si filtre sur demande de facturation */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmpFiltreMiseEnFact" & Environment.NewLine &
                               "         WHERE (" & Environment.NewLine &
                               "                (@TestDemandeFact=1)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (" & Environment.NewLine &
                               "                 ((@EstDemandeFact=1) AND (CdDemandeFact is not null))" & Environment.NewLine &
                               "                 OR" & Environment.NewLine &
                               "                 ((@EstDemandeFact=0) AND (CdDemandeFact is null))" & Environment.NewLine &
                               "                )" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (@TestDemandeFact=0)" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpFiltrePaye /* Recherche des cotisations si filtre sur paiement */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmpFiltreDemFact" & Environment.NewLine &
                               "         WHERE (" & Environment.NewLine &
                               "                (@TestPaye=1)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (" & Environment.NewLine &
                               "                 ((@EstPaye=1) AND (ResteAPayer=0))" & Environment.NewLine &
                               "                 OR" & Environment.NewLine &
                               "                 ((@EstPaye=0) AND (ResteAPayer>0))" & Environment.NewLine &
                               "                )" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (@TestPaye=0)" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT tmpFiltrePaye.*" & Environment.NewLine &
                               "         FROM tmpFiltrePaye" & Environment.NewLine &
                               "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                               "        )" & Environment.NewLine & Environment.NewLine &
                               "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                               "     SELECT dbo.FAC_COMPL_COTISATION.*" & Environment.NewLine &
                               "     FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                               "     INNER JOIN tmp_FiltreCategorie" & Environment.NewLine &
                               "     ON (tmp_FiltreCategorie.CdComplCotisation = dbo.FAC_COMPL_COTISATION.IdComplCotisation)" & Environment.NewLine &
                               "     ORDER BY tmp_FiltreCategorie.NumOrdre ASC;" & Environment.NewLine & Environment.NewLine &
                               "END")

            ' Runs the same chain of CTE filters as sp_getcol_FAC_COMPL_COTISATION just above.
            ' Only the final SELECT differs: it joins FAC_FACTURE on IdFacture instead of
            ' FAC_COMPL_COTISATION on CdComplCotisation. A change to one filter chain has to be
            ' repeated in the other, or the two results stop matching. Each Test* flag at 0
            ' switches off its filter and the matching Est* flag is then ignored. A
            ' @CdTypeCotisation of 0 or less means every type. @Departement is a LIKE pattern on
            ' NumTiers, so without a wildcard it matches only an equal NumTiers. A NULL Categorie
            ' counts as HCP. With @TestPaye=1, paid means ResteAPayer=0 and unpaid means
            ' ResteAPayer>0, so a row with a negative ResteAPayer is returned by neither. Results
            ' are sorted by NumOrdre. In the FAC_COMPL_COTISATION version, a row linked from
            ' several invoices comes back once per invoice, because the join is an inner join on
            ' the filtered invoice list.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_FACTURE_Cotisation" & Environment.NewLine &
                               "       @Annee char(2)," & Environment.NewLine &
                               "       @CdTypeCotisation int," & Environment.NewLine &
                               "       @Departement varchar(3)," & Environment.NewLine &
                               "       @TestMiseEnFact bit," & Environment.NewLine &
                               "       @EstMiseEnFact bit," & Environment.NewLine &
                               "       @TestDemandeFact bit," & Environment.NewLine &
                               "       @EstDemandeFact bit," & Environment.NewLine &
                               "       @TestAnnule bit," & Environment.NewLine &
                               "       @EstAnnule bit," & Environment.NewLine &
                               "       @TestPaye bit," & Environment.NewLine &
                               "       @EstPaye bit," & Environment.NewLine &
                               "       @AdhHCP bit," & Environment.NewLine &
                               "       @AdhCPL bit," & Environment.NewLine &
                               "       @AdhCPV bit," & Environment.NewLine &
                               "       @AdhCPLV bit" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "     --- IDEM dbo.sp_getcol_FAC_COMPL_COTISATION mais renvoi un type FAC_FACTURE" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                               "     WITH" & Environment.NewLine &
                               "     tmpListeCot /* Recherche des cotisations selon les critères définis */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT IdFacture," & Environment.NewLine &
                               "                NumTiers," & Environment.NewLine &
                               "                Annule," & Environment.NewLine &
                               "                Categorie," & Environment.NewLine &
                               "                DtMiseEnFact," & Environment.NewLine &
                               "                CdDemandeFact," & Environment.NewLine &
                               "                CdComplCotisation," & Environment.NewLine &
                               "                NumOrdre," & Environment.NewLine &
                               "                ResteAPayer" & Environment.NewLine &
                               "         FROM dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                               "         WHERE (" & Environment.NewLine &
                               "                (Annee=@Annee)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (NumTiers like @Departement)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (" & Environment.NewLine &
                               "                 ((CdTypeCotisation=@CdTypeCotisation) AND (@CdTypeCotisation>0)) /* Un type de cotisation en particulier */" & Environment.NewLine &
                               "                 OR" & Environment.NewLine &
                               "                 (@CdTypeCotisation<=0) /* Tout type de cotisation */" & Environment.NewLine &
                               "                )" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpFiltreAnnule /* Recherche des cotisations si filtre sur annulation */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmpListeCot" & Environment.NewLine &
                               "         WHERE ((@TestAnnule=1) AND (Annule=@EstAnnule))" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (@TestAnnule=0)" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpFiltreMiseEnFact /* Recherche des cotisations si filtre sur mise en facturation */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmpFiltreAnnule" & Environment.NewLine &
                               "         WHERE (" & Environment.NewLine &
                               "                (@TestMiseEnFact=1)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (" & Environment.NewLine &
                               "                 ((@EstMiseEnFact=1) AND (DtMiseEnFact is not null))" & Environment.NewLine &
                               "                 OR" & Environment.NewLine &
                               "                 ((@EstMiseEnFact=0) AND (DtMiseEnFact is null))" & Environment.NewLine &
                               "                )" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (@TestMiseEnFact=0)" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpFiltreDemFact /* Recherche des cotisations si filtre sur demande de facturation */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmpFiltreMiseEnFact" & Environment.NewLine &
                               "         WHERE (" & Environment.NewLine &
                               "                (@TestDemandeFact=1)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (" & Environment.NewLine &
                               "                 ((@EstDemandeFact=1) AND (CdDemandeFact is not null))" & Environment.NewLine &
                               "                 OR" & Environment.NewLine &
                               "                 ((@EstDemandeFact=0) AND (CdDemandeFact is null))" & Environment.NewLine &
                               "                )" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (@TestDemandeFact=0)" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmpFiltrePaye /* Recherche des cotisations si filtre sur paiement */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmpFiltreDemFact" & Environment.NewLine &
                               "         WHERE (" & Environment.NewLine &
                               "                (@TestPaye=1)" & Environment.NewLine &
                               "                AND" & Environment.NewLine &
                               "                (" & Environment.NewLine &
                               "                 ((@EstPaye=1) AND (ResteAPayer=0))" & Environment.NewLine &
                               "                 OR" & Environment.NewLine &
                               "                 ((@EstPaye=0) AND (ResteAPayer>0))" & Environment.NewLine &
                               "                )" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (@TestPaye=0)" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT tmpFiltrePaye.*" & Environment.NewLine &
                               "         FROM tmpFiltrePaye" & Environment.NewLine &
                               "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               (((Categorie='HCP') OR (Categorie IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
                               "               OR" & Environment.NewLine &
                               "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                               "        )" & Environment.NewLine & Environment.NewLine &
                               "     /* Renvoi des résultats selon les critères */" & Environment.NewLine &
                               "     SELECT dbo.FAC_FACTURE.*" & Environment.NewLine &
                               "     FROM dbo.FAC_FACTURE" & Environment.NewLine &
                               "     INNER JOIN tmp_FiltreCategorie" & Environment.NewLine &
                               "     ON (tmp_FiltreCategorie.IdFacture = dbo.FAC_FACTURE.IdFacture)" & Environment.NewLine &
                               "     ORDER BY tmp_FiltreCategorie.NumOrdre ASC;" & Environment.NewLine & Environment.NewLine &
                               "END")

            ' Mise à jour procedure stockée sp_cherche_edit_masse_cotisation : filtre sur Dt Mise en Facturation plutôt que sur type d'édition pour ramènement des cotisations susceptibles d'éditions de masse
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_cherche_edit_masse_cotisation" & Environment.NewLine &
                               "       @idEdit int," & Environment.NewLine &
                               "       @CdAnnee Char(2)," & Environment.NewLine &
                               "       @Departement varchar(3)," & Environment.NewLine &
                               "       @AdhCPL bit," & Environment.NewLine &
                               "       @AdhCPV bit," & Environment.NewLine &
                               "       @AdhHCP bit," & Environment.NewLine &
                               "       @AdhCPLV bit," & Environment.NewLine &
                               "       @CdTypeCotisation int," & Environment.NewLine &
                               "       @MaxTiers int" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine & Environment.NewLine &
                               "     IF ((@MaxTiers=0) OR (@MaxTiers is Null)) SELECT @MaxTiers=100000;" & Environment.NewLine & Environment.NewLine &
                               "     WITH" & Environment.NewLine &
                               "     tmp_Facture /* Table temporaire des factures pour lesquelle l'édition de masse doit être vérifiée */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT f.IdFacture," & Environment.NewLine &
                               "                f.NumTiers," & Environment.NewLine &
                               "                c.IdComplCotisation," & Environment.NewLine &
                               "                t.CategorieCheptelBovin" & Environment.NewLine &
                               "         FROM dbo.FAC_FACTURE f" & Environment.NewLine &
                               "         INNER JOIN dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
                               "         ON ((f.TypeTiers = t.TypeTiers) AND (f.CpTiers = t.PaysTiers) AND (f.NumTiers = t.NumTiers))" & Environment.NewLine &
                               "         INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                               "         ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                               "         WHERE ((c.CdTypeCotisation=@CdTypeCotisation)" & Environment.NewLine &
                               "               AND" & Environment.NewLine &
                               "               (f.Annee=@CdAnnee)" & Environment.NewLine &
                               "               AND" & Environment.NewLine &
                               "               (f.DtMiseEnFact Is Not Null)" & Environment.NewLine &
                               "               AND" & Environment.NewLine &
                               "               (f.Annule=0))" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmp_Editions /* Création de la table temporaire contenant les éditions de masse relatives à un type d'édition*/" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmp_Facture" & Environment.NewLine &
                               "              LEFT JOIN" & Environment.NewLine &
                               "                   (SELECT IdEditHisto," & Environment.NewLine &
                               "                           ExtLinkID" & Environment.NewLine &
                               "                    FROM dbo.FAC_EDI_HISTO" & Environment.NewLine &
                               "                    WHERE ((TypeEdition=1)" & Environment.NewLine &
                               "                          AND" & Environment.NewLine &
                               "                          (CdEdition=@idEDit)" & Environment.NewLine &
                               "                          AND" & Environment.NewLine &
                               "                          (ExtLinkType=1)" & Environment.NewLine &
                               "                          AND" & Environment.NewLine &
                               "                          (CdAnnee = @CdAnnee))" & Environment.NewLine &
                               "                   ) AS edit" & Environment.NewLine &
                               "         ON tmp_Facture.IdFacture = edit.ExtLinkID" & Environment.NewLine &
                               "         WHERE edit.IdEditHisto Is Null" & Environment.NewLine &
                               "        )," & Environment.NewLine &
                               "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                               "     AS (" & Environment.NewLine &
                               "         SELECT *" & Environment.NewLine &
                               "         FROM tmp_Editions" & Environment.NewLine &
                               "         WHERE (" & Environment.NewLine &
                               "                ((CategorieCheptelBovin='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                               "                OR" & Environment.NewLine &
                               "                ((CategorieCheptelBovin='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                               "                OR" & Environment.NewLine &
                               "                (((CategorieCheptelBovin='HCP') OR (CategorieCheptelBovin IS NULL)) AND (@AdhHCP=1))" & Environment.NewLine &
                               "                OR" & Environment.NewLine &
                               "                ((CategorieCheptelBovin='CPLV') AND (@AdhCPLV=1))" & Environment.NewLine &
                               "               )" & Environment.NewLine &
                               "               AND (NumTiers LIKE @Departement)" & Environment.NewLine &
                               "        )" & Environment.NewLine & Environment.NewLine &
                               "     /* Renvoi des données */" & Environment.NewLine &
                               "     SELECT TOP (@MaxTiers)" & Environment.NewLine &
                               "            c.*" & Environment.NewLine &
                               "     FROM tmp_FiltreCategorie" & Environment.NewLine &
                               "     INNER JOIN dbo.FAC_COMPL_COTISATION c" & Environment.NewLine &
                               "     ON c.IdComplCotisation = tmp_FiltreCategorie.IdComplCotisation" & Environment.NewLine &
                               "     ORDER BY CpTiers, NumTiers;" & Environment.NewLine & Environment.NewLine &
                               "END")

            ' Insertion REF_DIVERS pour gestion cotisation ovin-caprin 2021
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSELE','DTOC','Eleveurs Ovins/Caprins actifs à la date de recherche');")
            ' Plain inserts with no existence check. Running them against a database that already
            ' holds these rows adds them again, unless a key on REF_DIVERS rejects the duplicate,
            ' in which case the step fails at that statement.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COOC','Cotisation Ovins/Caprins');")
            ' Four rows share CodeRef 'COMODE' and differ only by ValRef, so ValRef is what tells
            ' them apart within that code.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIOC','Nb fixe (Cotisation OC)');")
            ' The string literals in these inserts carry no N prefix, so they are varchar in the
            ' database's code page. The accented 'à' in the COSELE label above survives only if
            ' that code page can hold it, and otherwise is stored as '?'. Every ValRef inserted by
            ' this step is four characters long.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIRT','Nb fixe (Absence de recensement OC)');")
            ' These inserts set only CodeRef, ValRef and LibRef. Any other REF_DIVERS column
            ' receives its default, or NULL if it has none, and a NOT NULL column without a
            ' default would make the insert fail. Insertion order gives no guaranteed order when
            ' the COMODE rows are read back. Sorting them by ValRef lists CVOC, CVOO, FIOC, FIRT.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','CVOO','C.V.O Ovins (Dernier recensement)');")
            ' Last command of the step. Each REF_DIVERS insert is its own text. If one of them
            ' fails, the rows from the inserts before it, and every schema change above, are
            ' already applied, unless the updater runs the whole step inside one transaction.
            Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','CVOC','C.V.O Caprins (Dernier recensement)');")

        End Sub

    End Class

End Namespace
