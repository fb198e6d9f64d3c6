Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Mise à jour version 0094 vers version 0095
    ''' </summary>
    Friend NotInheritable Class Version0094To0095Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Constructeur par defaut
        ''' </summary>
        Public Sub New()
            ' 94 and 95 match the versions in the class name: this class takes the database from
            ' 94 to 95, and the numbers must change together with the name.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 94, 95)
        End Sub

        ''' <summary>
        ''' Commands are queued in the order of these calls. Within each method, a statement that
        ''' names a new column comes after the one that adds it. SQL Server rejects an ALTER
        ''' PROCEDURE or ALTER VIEW that names a column missing from an existing table, so that
        ''' order has to hold whenever a call is moved.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Levy types come first. This step reads and writes only FAC_TYPE_COTISATION,
            ' references REF_ORGANISME through its new key, and replaces one procedure. No later
            ' step in this list names CdTypeCotisTrfAtm or this table's CdOrganismePrest, so no
            ' later call needs this one ahead of it. The UPDATE that copies CdOrganisme is what
            ' lets the NOT NULL change pass. On a database where some levy type has a NULL
            ' CdOrganisme, the first command to fail therefore belongs to this step.
            Maj_FAC_TYPE_COTISATION()
            ' Levy details come next. Besides its own table and procedure, this step republishes
            ' V_FAC_FACTURE_COTISATION, which reads invoices through dbo.V_FAC_FACTURE and lists
            ' their columns by name. That list holds none of the Diminution or Total columns that
            ' Maj_FAC_FACTURE adds later, so the view is valid at this point in the queue. Placing
            ' this call after Maj_FAC_FACTURE would give the same view. Nothing here depends on
            ' Maj_FAC_TYPE_COTISATION either: the two steps write different tables and both only
            ' reference REF_ORGANISME.
            Maj_FAC_COMPL_COTISATION()
            ' Runs before Maj_FAC_FACTURE, which starts every existing invoice at zero reductions;
            ' that matches the empty table created here.
            Create_FAC_DIMINUTION()
            ' Invoice columns come after the reduction table, whose key FAC_DIMINUTION_fk already
            ' points at FAC_FACTURE.IdFacture. That key involves only IdFacture, so it does not
            ' block adding the six amount columns or the ALTER COLUMN statements on them. Both
            ' invoice procedures replaced in this step take the six new values as their last
            ' parameters. Any caller of Action_FAC_FACTURE or Action_FAC_FACTURE_MajStatistiques
            ' therefore has to pass them from this version on.
            Maj_FAC_FACTURE()
            ' Accounting titles come last. This step adds one column to FAC_MUSE_TITRE and
            ' replaces Action_FAC_MUSE_TITRE. Nothing in it refers to FAC_DIMINUTION or
            ' FAC_FACTURE, and no key ties TotalDiminutions to the reduction rows. The value a
            ' title holds is whatever its caller passes as @TotalDiminutions, so keeping it equal
            ' to the reductions of the related invoices rests with the code that calls the
            ' procedure.
            Maj_FAC_MUSE_TITRE()
        End Sub

        ''' <summary>
        ''' Links each levy type to a transfer levy type in the same table and to a service
        ''' organisation. It then replaces Action_FAC_TYPE_COTISATION so that the procedure writes
        ''' both.
        ''' </summary>
        Private Sub Maj_FAC_TYPE_COTISATION()
            ' Nothing in this step fills CdTypeCotisTrfAtm or makes it NOT NULL, unlike
            ' CdOrganismePrest below. Existing levy types get a value only when a caller writes
            ' one through Action_FAC_TYPE_COTISATION.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "CdTypeCotisTrfAtm", "int", False)
            ' Index on the link column, on the PRIMARY filegroup like the other indexes of this
            ' step. It lets SQL Server find the types pointing at a row when that row is deleted,
            ' instead of scanning the table. The names idx5 and fk3 must not clash with names
            ' already used on this table.
            EnqueueCreateIndex("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_idx5", "CdTypeCotisTrfAtm", "PRIMARY")
            ' The link points back into the same table: CdTypeCotisTrfAtm holds the
            ' IdTypeCotisation of another levy type, or of the same row, which the key does not
            ' forbid. The referenced type must exist when a row is written; a NULL value is not
            ' checked against the key. With NO ACTION, a type that other types still point to
            ' cannot be deleted, so mode 'D' of Action_FAC_TYPE_COTISATION raises a constraint
            ' error until those links are cleared.
            EnqueueCreateForeignKey("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_fk3", "CdTypeCotisTrfAtm", "dbo.FAC_TYPE_COTISATION", "IdTypeCotisation", "NO ACTION", "NO ACTION")

            ' CdOrganismePrest is filled and made NOT NULL by the two statements that follow. The
            ' column has to exist before the UPDATE, and the UPDATE has to run before the ALTER,
            ' because NOT NULL cannot be set while any row still holds NULL.
            EnqueueCreateColumn("dbo", "FAC_TYPE_COTISATION", "CdOrganismePrest", "char(5)", False)
            ' No WHERE clause: every existing levy type starts with its service organisation equal
            ' to its own CdOrganisme. A row whose CdOrganisme is NULL leaves NULL here and makes
            ' the next statement fail.
            Enqueue("UPDATE dbo.FAC_TYPE_COTISATION SET CdOrganismePrest=CdOrganisme;")
            ' ALTER COLUMN has to restate the full type, and char(5) keeps the column equal to the
            ' char(5) @CdOrganismePrest parameter of the procedure below. This statement comes
            ' before the index and the foreign key on purpose. SQL Server refuses to alter a char
            ' column that an index or a foreign key already uses, so moving those two calls above
            ' this line makes the ALTER fail.
            Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN CdOrganismePrest char(5) NOT NULL")
            ' Serves lookups of levy types by service organisation, and the check SQL Server makes
            ' for referencing rows when a row of REF_ORGANISME is deleted.
            EnqueueCreateIndex("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_idx6", "CdOrganismePrest", "PRIMARY")
            ' Every CdOrganismePrest must match an IdOrganisme of REF_ORGANISME. With NO ACTION,
            ' an organisation that a levy type names as its service organisation cannot be
            ' deleted.
            EnqueueCreateForeignKey("dbo.FAC_TYPE_COTISATION", "FAC_TYPE_COTISATION_fk4", "CdOrganismePrest", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")

            ' ALTER, not CREATE: the procedure has to exist already, and its permissions stay as
            ' they are while the body is replaced. No parameter has a default, so from this
            ' version on each caller has to pass @CdTypeCotisTrfAtm and @CdOrganismePrest, even
            ' for 'D'; otherwise SQL Server rejects the call before any branch runs. Only 'I', 'U'
            ' and 'D' act; any other @MODE returns without touching the table or the OUTPUT
            ' parameter. 'I' reads the new key with SCOPE_IDENTITY, so an identity made by a
            ' trigger in another scope cannot end up in @IdTypeCotisation. 'U' rewrites every
            ' column, including the two new ones. A caller that passes NULL for @CdTypeCotisTrfAtm
            ' clears an existing link, and NULL for @CdOrganismePrest fails against the NOT NULL
            ' set above. 'U' or 'D' with an unknown id change no row and raise no error. The
            ' INSERT column list, the VALUES list and the SET list must stay in step with the
            ' parameter list.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & System.Environment.NewLine &
                             "       @MODE char(1)," & System.Environment.NewLine &
                             "       @IdTypeCotisation int OUTPUT," & System.Environment.NewLine &
                             "       @CdCampagne char(2)," & System.Environment.NewLine &
                             "       @Espece char(2)," & System.Environment.NewLine &
                             "       @CdOrganisme char(5)," & System.Environment.NewLine &
                             "       @CdPrestation int," & System.Environment.NewLine &
                             "       @TauxMinRemiseNotifElectronique int," & System.Environment.NewLine &
                             "       @AvecRemiseNotifElectronique bit," & System.Environment.NewLine &
                             "       @MinNbBovins decimal(8,2)," & System.Environment.NewLine &
                             "       @MaxNbBovins decimal(8,2)," & System.Environment.NewLine &
                             "       @Libelle varchar(100)," & System.Environment.NewLine &
                             "       @ModeSelection varchar(4)," & System.Environment.NewLine &
                             "       @DepartementSelection varchar(2)," & System.Environment.NewLine &
                             "       @SousTypeCotisation varchar(4)," & System.Environment.NewLine &
                             "       @AvecRemboursementN98 bit," & System.Environment.NewLine &
                             "       @FranchiseRemboursementN98 int," & System.Environment.NewLine &
                             "       @DtRechActifOC datetime," & System.Environment.NewLine &
                             "       @OnlyActifsDtJour bit," & System.Environment.NewLine &
                             "       @AvecForfaitNotifElec bit," & System.Environment.NewLine &
                             "       @AvecCotisationCPB bit," & System.Environment.NewLine &
                             "       @AvecDocCircOC bit," & System.Environment.NewLine &
                             "       @AvecForfaitElevageVolaille bit," & System.Environment.NewLine &
                             "       @AvecDetailVolaille bit," & System.Environment.NewLine &
                             "       @AvecFactBouclesN10 bit," & System.Environment.NewLine &
                             "       @AvecFactBouclesR2Elec bit," & System.Environment.NewLine &
                             "       @NbBovinsArrondi bit," & System.Environment.NewLine &
                             "       @AvecArticleFacultatif bit," & System.Environment.NewLine &
                             "       @CodeBarreVersion int," & System.Environment.NewLine &
                             "       @TitreArticleFacultatif varchar(30)," & System.Environment.NewLine &
                             "       @CdTypeCotisTrfAtm int," & System.Environment.NewLine &
                             "       @CdOrganismePrest char(5)" & System.Environment.NewLine &
                             "AS" & System.Environment.NewLine &
                             "BEGIN" & System.Environment.NewLine &
                             "     IF (@MODE='I')" & System.Environment.NewLine &
                             "            BEGIN" & System.Environment.NewLine &
                             "            INSERT INTO dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                             "                   (CdCampagne," & System.Environment.NewLine &
                             "                    Espece," & System.Environment.NewLine &
                             "                    CdOrganisme," & System.Environment.NewLine &
                             "                    CdPrestation," & System.Environment.NewLine &
                             "                    TauxMinRemiseNotifElectronique," & System.Environment.NewLine &
                             "                    AvecRemiseNotifElectronique," & System.Environment.NewLine &
                             "                    MinNbBovins," & System.Environment.NewLine &
                             "                    MaxNbBovins," & System.Environment.NewLine &
                             "                    Libelle," & System.Environment.NewLine &
                             "                    ModeSelection," & System.Environment.NewLine &
                             "                    DepartementSelection," & System.Environment.NewLine &
                             "                    SousTypeCotisation," & System.Environment.NewLine &
                             "                    AvecRemboursementN98," & System.Environment.NewLine &
                             "                    FranchiseRemboursementN98," & System.Environment.NewLine &
                             "                    DtRechActifOC," & System.Environment.NewLine &
                             "                    OnlyActifsDtJour," & System.Environment.NewLine &
                             "                    AvecForfaitNotifElec," & System.Environment.NewLine &
                             "                    AvecCotisationCPB," & System.Environment.NewLine &
                             "                    AvecDocCircOC," & System.Environment.NewLine &
                             "                    AvecForfaitElevageVolaille," & System.Environment.NewLine &
                             "                    AvecDetailVolaille," & System.Environment.NewLine &
                             "                    AvecFactBouclesN10," & System.Environment.NewLine &
                             "                    AvecFactBouclesR2Elec," & System.Environment.NewLine &
                             "                    NbBovinsArrondi," & System.Environment.NewLine &
                             "                    AvecArticleFacultatif," & System.Environment.NewLine &
                             "                    CodeBarreVersion," & System.Environment.NewLine &
                             "                    TitreArticleFacultatif," & System.Environment.NewLine &
                             "                    CdTypeCotisTrfAtm," & System.Environment.NewLine &
                             "                    CdOrganismePrest)" & System.Environment.NewLine &
                             "            VALUES" & System.Environment.NewLine &
                             "                   (@CdCampagne," & System.Environment.NewLine &
                             "                    @Espece," & System.Environment.NewLine &
                             "                    @CdOrganisme," & System.Environment.NewLine &
                             "                    @CdPrestation," & System.Environment.NewLine &
                             "                    @TauxMinRemiseNotifElectronique," & System.Environment.NewLine &
                             "                    @AvecRemiseNotifElectronique," & System.Environment.NewLine &
                             "                    @MinNbBovins," & System.Environment.NewLine &
                             "                    @MaxNbBovins," & System.Environment.NewLine &
                             "                    @Libelle," & System.Environment.NewLine &
                             "                    @ModeSelection," & System.Environment.NewLine &
                             "                    @DepartementSelection," & System.Environment.NewLine &
                             "                    @SousTypeCotisation," & System.Environment.NewLine &
                             "                    @AvecRemboursementN98," & System.Environment.NewLine &
                             "                    @FranchiseRemboursementN98," & System.Environment.NewLine &
                             "                    @DtRechActifOC," & System.Environment.NewLine &
                             "                    @OnlyActifsDtJour," & System.Environment.NewLine &
                             "                    @AvecForfaitNotifElec," & System.Environment.NewLine &
                             "                    @AvecCotisationCPB," & System.Environment.NewLine &
                             "                    @AvecDocCircOC," & System.Environment.NewLine &
                             "                    @AvecForfaitElevageVolaille," & System.Environment.NewLine &
                             "                    @AvecDetailVolaille," & System.Environment.NewLine &
                             "                    @AvecFactBouclesN10," & System.Environment.NewLine &
                             "                    @AvecFactBouclesR2Elec," & System.Environment.NewLine &
                             "                    @NbBovinsArrondi," & System.Environment.NewLine &
                             "                    @AvecArticleFacultatif," & System.Environment.NewLine &
                             "                    @CodeBarreVersion," & System.Environment.NewLine &
                             "                    @TitreArticleFacultatif," & System.Environment.NewLine &
                             "                    @CdTypeCotisTrfAtm," & System.Environment.NewLine &
                             "                    @CdOrganismePrest);" & System.Environment.NewLine &
                             "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & System.Environment.NewLine &
                             "            END" & System.Environment.NewLine &
                             "" & System.Environment.NewLine &
                             "     IF (@MODE='U')" & System.Environment.NewLine &
                             "            UPDATE dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                             "            SET CdCampagne=@CdCampagne," & System.Environment.NewLine &
                             "                Espece=@Espece," & System.Environment.NewLine &
                             "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                             "                CdPrestation=@CdPrestation," & System.Environment.NewLine &
                             "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & System.Environment.NewLine &
                             "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & System.Environment.NewLine &
                             "                MinNbBovins=@MinNbBovins," & System.Environment.NewLine &
                             "                MaxNbBovins=@MaxNbBovins," & System.Environment.NewLine &
                             "                Libelle=@Libelle," & System.Environment.NewLine &
                             "                ModeSelection=@ModeSelection," & System.Environment.NewLine &
                             "                DepartementSelection=@DepartementSelection," & System.Environment.NewLine &
                             "                SousTypeCotisation=@SousTypeCotisation," & System.Environment.NewLine &
                             "                AvecRemboursementN98=@AvecRemboursementN98," & System.Environment.NewLine &
                             "                FranchiseRemboursementN98=@FranchiseRemboursementN98," & System.Environment.NewLine &
                             "                DtRechActifOC=@DtRechActifOC," & System.Environment.NewLine &
                             "                OnlyActifsDtJour=@OnlyActifsDtJour," & System.Environment.NewLine &
                             "                AvecForfaitNotifElec=@AvecForfaitNotifElec," & System.Environment.NewLine &
                             "                AvecCotisationCPB=@AvecCotisationCPB," & System.Environment.NewLine &
                             "                AvecDocCircOC=@AvecDocCircOC," & System.Environment.NewLine &
                             "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & System.Environment.NewLine &
                             "                AvecDetailVolaille=@AvecDetailVolaille," & System.Environment.NewLine &
                             "                AvecFactBouclesN10=@AvecFactBouclesN10," & System.Environment.NewLine &
                             "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & System.Environment.NewLine &
                             "                NbBovinsArrondi=@NbBovinsArrondi," & System.Environment.NewLine &
                             "                AvecArticleFacultatif=@AvecArticleFacultatif," & System.Environment.NewLine &
                             "                CodeBarreVersion=@CodeBarreVersion," & System.Environment.NewLine &
                             "                TitreArticleFacultatif=@TitreArticleFacultatif," & System.Environment.NewLine &
                             "                CdTypeCotisTrfAtm=@CdTypeCotisTrfAtm," & System.Environment.NewLine &
                             "                CdOrganismePrest=@CdOrganismePrest" & System.Environment.NewLine &
                             "            WHERE IdTypeCotisation=@IdTypeCotisation;" & System.Environment.NewLine &
                             "" & System.Environment.NewLine &
                             "     IF (@MODE='D')" & System.Environment.NewLine &
                             "            DELETE FROM dbo.FAC_TYPE_COTISATION" & System.Environment.NewLine &
                             "            WHERE IdTypeCotisation = @IdTypeCotisation;" & System.Environment.NewLine &
                             "" & System.Environment.NewLine &
                             "END")
        End Sub

        ''' <summary>
        ''' Same pattern as Maj_FAC_TYPE_COTISATION, for levy details. It adds a self link, adds a
        ''' service organisation copied from CdOrganisme, extends Action_FAC_COMPL_COTISATION with
        ''' both, and republishes V_FAC_FACTURE_COTISATION with them. The view has to stay last,
        ''' since it names the two new columns.
        ''' </summary>
        Private Sub Maj_FAC_COMPL_COTISATION()
            ' Nothing fills CdComplCotisTrfAtm here; existing levy details get a value only when a
            ' caller writes one through Action_FAC_COMPL_COTISATION.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "CdComplCotisTrfAtm", "int", False)
            ' The index on the link column lets the delete check of fk4 find referencing details
            ' by seek rather than by scan.
            EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx6", "CdComplCotisTrfAtm", "PRIMARY")
            ' Self reference: CdComplCotisTrfAtm names another row of FAC_COMPL_COTISATION by
            ' IdComplCotisation; NULL is not checked. With NO ACTION, a detail still named by
            ' another detail cannot be deleted, so mode 'D' of Action_FAC_COMPL_COTISATION fails
            ' on it until the link is cleared.
            EnqueueCreateForeignKey("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_fk4", "CdComplCotisTrfAtm", "dbo.FAC_COMPL_COTISATION", "IdComplCotisation", "NO ACTION", "NO ACTION")

            ' Same order as for levy types: add the column, fill it from CdOrganisme, make it NOT
            ' NULL, then add the index and the key. The index and the key must stay after the
            ' ALTER COLUMN, which SQL Server rejects on a char column that either of them already
            ' uses.
            EnqueueCreateColumn("dbo", "FAC_COMPL_COTISATION", "CdOrganismePrest", "char(5)", False)
            ' Copies on every row. A detail whose CdOrganisme is NULL keeps NULL here, and the NOT
            ' NULL change below then fails.
            Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET CdOrganismePrest=CdOrganisme;")
            ' From here on, 'I' and 'U' of Action_FAC_COMPL_COTISATION fail when @CdOrganismePrest
            ' is NULL.
            Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN CdOrganismePrest char(5) NOT NULL")
            ' Serves lookups of details by service organisation, and the reference check when a
            ' row of REF_ORGANISME is deleted.
            EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_idx7", "CdOrganismePrest", "PRIMARY")
            ' With NO ACTION, an organisation named as service organisation by a levy detail
            ' cannot be deleted.
            EnqueueCreateForeignKey("dbo.FAC_COMPL_COTISATION", "FAC_COMPL_COTISATION_fk5", "CdOrganismePrest", "dbo.REF_ORGANISME", "IdOrganisme", "NO ACTION", "NO ACTION")

            ' DtCreation is not a parameter. 'I' stamps it with the server's GETDATE(), and 'U'
            ' leaves it out of the SET list, so an update never moves the creation date. No
            ' parameter has a default, so every caller now has to pass @CdComplCotisTrfAtm and
            ' @CdOrganismePrest, even for 'D'. 'U' rewrites both new columns from its arguments,
            ' so a caller that did not read them first overwrites them with whatever it passes.
            ' @IdComplCotisation is set only in mode 'I'. 'U' or 'D' with an unknown id change no
            ' row and raise no error, and an unknown @MODE does nothing.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & System.Environment.NewLine &
                             "       @MODE char(1)," & System.Environment.NewLine &
                             "       @IdComplCotisation int OUTPUT," & System.Environment.NewLine &
                             "       @TypeTiers int," & System.Environment.NewLine &
                             "       @CdAnnee char(2)," & System.Environment.NewLine &
                             "       @CdOrganisme char(5)," & System.Environment.NewLine &
                             "       @CdTypeCotisation int," & System.Environment.NewLine &
                             "       @TypeFacture char(1)," & System.Environment.NewLine &
                             "       @Commentaire varchar(255)," & System.Environment.NewLine &
                             "       @Categorie varchar(4)," & System.Environment.NewLine &
                             "       @AdhNotifElectronique bit," & System.Environment.NewLine &
                             "       @SectCL varchar(3)," & System.Environment.NewLine &
                             "       @DtEditLivreBovin datetime," & System.Environment.NewLine &
                             "       @NbBovins decimal(6,2)," & System.Environment.NewLine &
                             "       @NbPagesLivreBovin tinyint," & System.Environment.NewLine &
                             "       @NbMvtPapier int," & System.Environment.NewLine &
                             "       @NbMvtElectronique int," & System.Environment.NewLine &
                             "       @NbMvtIgnore int," & System.Environment.NewLine &
                             "       @AvecRemise bit," & System.Environment.NewLine &
                             "       @QuantiteRemise decimal(8,2)," & System.Environment.NewLine &
                             "       @AvecRemiseNotifElectronique bit," & System.Environment.NewLine &
                             "       @AvecPartASDA bit," & System.Environment.NewLine &
                             "       @AvecPartGDS bit," & System.Environment.NewLine &
                             "       @AvecPartFDSEA bit," & System.Environment.NewLine &
                             "       @AvecPartEDE bit," & System.Environment.NewLine &
                             "       @AvecPartCaisseSolidarite bit," & System.Environment.NewLine &
                             "       @AvecRemboursementN98 bit," & System.Environment.NewLine &
                             "       @NbTotalN98 decimal(3,0)," & System.Environment.NewLine &
                             "       @NbRemboursementN98 decimal(3,0)," & System.Environment.NewLine &
                             "       @AvecCvoBovins bit," & System.Environment.NewLine &
                             "       @UbeVache decimal(6,2)," & System.Environment.NewLine &
                             "       @UbeAutreBovins decimal(6,2)," & System.Environment.NewLine &
                             "       @AvecForfaitBovins bit," & System.Environment.NewLine &
                             "       @AvecNbBovins bit," & System.Environment.NewLine &
                             "       @AvecForfaitOC bit," & System.Environment.NewLine &
                             "       @AvecForfaitCvoOC bit," & System.Environment.NewLine &
                             "       @AvecCvoOvins bit," & System.Environment.NewLine &
                             "       @AvecCvoCaprins bit," & System.Environment.NewLine &
                             "       @AnneeRecensementOC varchar(4)," & System.Environment.NewLine &
                             "       @OvinsLaitReproducteurs decimal(5,0)," & System.Environment.NewLine &
                             "       @OvinsViandeReproducteurs decimal(5,0)," & System.Environment.NewLine &
                             "       @CaprinsLaitReproducteurs decimal(5,0)," & System.Environment.NewLine &
                             "       @CaprinsViandeReproducteurs decimal(5,0)," & System.Environment.NewLine &
                             "       @OvinsEngraissesAnneePassee decimal(5,0)," & System.Environment.NewLine &
                             "       @CaprinsEngraissesAnneePassee decimal(5,0)," & System.Environment.NewLine &
                             "       @DtValeur datetime," & System.Environment.NewLine &
                             "       @NumDetenteur varchar(12)," & System.Environment.NewLine &
                             "       @ModeNbBovins varchar(4)," & System.Environment.NewLine &
                             "       @AvecAboNotifElec bit," & System.Environment.NewLine &
                             "       @EstAboEstElevageBovin bit," & System.Environment.NewLine &
                             "       @EstAboEstElevageOvin bit," & System.Environment.NewLine &
                             "       @EstAboSiteNeutreBovin bit," & System.Environment.NewLine &
                             "       @EstAboSiteNeutreOvin bit," & System.Environment.NewLine &
                             "       @EstAboFTP bit," & System.Environment.NewLine &
                             "       @AvecAboCPB bit," & System.Environment.NewLine &
                             "       @AvecDocCircOC bit," & System.Environment.NewLine &
                             "       @NbDocCircOC int," & System.Environment.NewLine &
                             "       @CdTransfertDetteAtm int," & System.Environment.NewLine &
                             "       @AvecForfaitElevageBovin bit," & System.Environment.NewLine &
                             "       @AvecForfaitElevageBovinGDS bit," & System.Environment.NewLine &
                             "       @AvecForfaitElevageVolaille bit," & System.Environment.NewLine &
                             "       @AvecCvoVolaille bit," & System.Environment.NewLine &
                             "       @AvecPartCaisseSolidarite2 bit," & System.Environment.NewLine &
                             "       @AvecFactBouclesN10 bit," & System.Environment.NewLine &
                             "       @NbBouclesN10HDX smallint," & System.Environment.NewLine &
                             "       @NbBouclesN10FDX smallint," & System.Environment.NewLine &
                             "       @AvecFactBouclesR2Elec bit," & System.Environment.NewLine &
                             "       @NbBouclesR2HDX smallint," & System.Environment.NewLine &
                             "       @NbBouclesR2FDX smallint," & System.Environment.NewLine &
                             "       @NumeroTiers varchar(16)," & System.Environment.NewLine &
                             "       @CdComplCotisTrfAtm int," & System.Environment.NewLine &
                             "       @CdOrganismePrest char(5)" & System.Environment.NewLine &
                             "AS" & System.Environment.NewLine &
                             "BEGIN" & System.Environment.NewLine &
                             "     IF (@MODE='I')" & System.Environment.NewLine &
                             "            BEGIN" & System.Environment.NewLine &
                             "            INSERT INTO dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                             "                   (TypeTiers," & System.Environment.NewLine &
                             "                    CdAnnee," & System.Environment.NewLine &
                             "                    CdOrganisme," & System.Environment.NewLine &
                             "                    CdTypeCotisation," & System.Environment.NewLine &
                             "                    TypeFacture," & System.Environment.NewLine &
                             "                    DtCreation," & System.Environment.NewLine &
                             "                    Commentaire," & System.Environment.NewLine &
                             "                    Categorie," & System.Environment.NewLine &
                             "                    AdhNotifElectronique," & System.Environment.NewLine &
                             "                    SectCL," & System.Environment.NewLine &
                             "                    DtEditLivreBovin," & System.Environment.NewLine &
                             "                    NbBovins," & System.Environment.NewLine &
                             "                    NbPagesLivreBovin," & System.Environment.NewLine &
                             "                    NbMvtPapier," & System.Environment.NewLine &
                             "                    NbMvtElectronique," & System.Environment.NewLine &
                             "                    NbMvtIgnore," & System.Environment.NewLine &
                             "                    AvecRemise," & System.Environment.NewLine &
                             "                    QuantiteRemise," & System.Environment.NewLine &
                             "                    AvecRemiseNotifElectronique," & System.Environment.NewLine &
                             "                    AvecPartASDA," & System.Environment.NewLine &
                             "                    AvecPartGDS," & System.Environment.NewLine &
                             "                    AvecPartFDSEA," & System.Environment.NewLine &
                             "                    AvecPartEDE," & System.Environment.NewLine &
                             "                    AvecPartCaisseSolidarite," & System.Environment.NewLine &
                             "                    AvecRemboursementN98," & System.Environment.NewLine &
                             "                    NbTotalN98," & System.Environment.NewLine &
                             "                    NbRemboursementN98," & System.Environment.NewLine &
                             "                    AvecCvoBovins," & System.Environment.NewLine &
                             "                    UbeVache," & System.Environment.NewLine &
                             "                    UbeAutreBovins," & System.Environment.NewLine &
                             "                    AvecForfaitBovins," & System.Environment.NewLine &
                             "                    AvecNbBovins," & System.Environment.NewLine &
                             "                    AvecForfaitOC," & System.Environment.NewLine &
                             "                    AvecForfaitCvoOC," & System.Environment.NewLine &
                             "                    AvecCvoOvins," & System.Environment.NewLine &
                             "                    AvecCvoCaprins," & System.Environment.NewLine &
                             "                    AnneeRecensementOC," & System.Environment.NewLine &
                             "                    OvinsLaitReproducteurs," & System.Environment.NewLine &
                             "                    OvinsViandeReproducteurs," & System.Environment.NewLine &
                             "                    CaprinsLaitReproducteurs," & System.Environment.NewLine &
                             "                    CaprinsViandeReproducteurs," & System.Environment.NewLine &
                             "                    OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "                    CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "                    DtValeur," & System.Environment.NewLine &
                             "                    NumDetenteur," & System.Environment.NewLine &
                             "                    ModeNbBovins," & System.Environment.NewLine &
                             "                    AvecAboNotifElec," & System.Environment.NewLine &
                             "                    EstAboEstElevageBovin," & System.Environment.NewLine &
                             "                    EstAboEstElevageOvin," & System.Environment.NewLine &
                             "                    EstAboSiteNeutreBovin," & System.Environment.NewLine &
                             "                    EstAboSiteNeutreOvin," & System.Environment.NewLine &
                             "                    EstAboFTP," & System.Environment.NewLine &
                             "                    AvecAboCPB," & System.Environment.NewLine &
                             "                    AvecDocCircOC," & System.Environment.NewLine &
                             "                    NbDocCircOC," & System.Environment.NewLine &
                             "                    CdTransfertDetteAtm," & System.Environment.NewLine &
                             "                    AvecForfaitElevageBovin," & System.Environment.NewLine &
                             "                    AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
                             "                    AvecForfaitElevageVolaille," & System.Environment.NewLine &
                             "                    AvecCvoVolaille," & System.Environment.NewLine &
                             "                    AvecPartCaisseSolidarite2," & System.Environment.NewLine &
                             "                    AvecFactBouclesN10," & System.Environment.NewLine &
                             "                    NbBouclesN10HDX," & System.Environment.NewLine &
                             "                    NbBouclesN10FDX," & System.Environment.NewLine &
                             "                    AvecFactBouclesR2Elec," & System.Environment.NewLine &
                             "                    NbBouclesR2HDX," & System.Environment.NewLine &
                             "                    NbBouclesR2FDX," & System.Environment.NewLine &
                             "                    NumeroTiers," & System.Environment.NewLine &
                             "                    CdComplCotisTrfAtm," & System.Environment.NewLine &
                             "                    CdOrganismePrest)" & System.Environment.NewLine &
                             "            VALUES" & System.Environment.NewLine &
                             "                   (@TypeTiers," & System.Environment.NewLine &
                             "                    @CdAnnee," & System.Environment.NewLine &
                             "                    @CdOrganisme," & System.Environment.NewLine &
                             "                    @CdTypeCotisation," & System.Environment.NewLine &
                             "                    @TypeFacture," & System.Environment.NewLine &
                             "                    GETDATE()," & System.Environment.NewLine &
                             "                    @Commentaire," & System.Environment.NewLine &
                             "                    @Categorie," & System.Environment.NewLine &
                             "                    @AdhNotifElectronique," & System.Environment.NewLine &
                             "                    @SectCL," & System.Environment.NewLine &
                             "                    @DtEditLivreBovin," & System.Environment.NewLine &
                             "                    @NbBovins," & System.Environment.NewLine &
                             "                    @NbPagesLivreBovin," & System.Environment.NewLine &
                             "                    @NbMvtPapier," & System.Environment.NewLine &
                             "                    @NbMvtElectronique," & System.Environment.NewLine &
                             "                    @NbMvtIgnore," & System.Environment.NewLine &
                             "                    @AvecRemise," & System.Environment.NewLine &
                             "                    @QuantiteRemise," & System.Environment.NewLine &
                             "                    @AvecRemiseNotifElectronique," & System.Environment.NewLine &
                             "                    @AvecPartASDA," & System.Environment.NewLine &
                             "                    @AvecPartGDS," & System.Environment.NewLine &
                             "                    @AvecPartFDSEA," & System.Environment.NewLine &
                             "                    @AvecPartEDE," & System.Environment.NewLine &
                             "                    @AvecPartCaisseSolidarite," & System.Environment.NewLine &
                             "                    @AvecRemboursementN98," & System.Environment.NewLine &
                             "                    @NbTotalN98," & System.Environment.NewLine &
                             "                    @NbRemboursementN98," & System.Environment.NewLine &
                             "                    @AvecCvoBovins," & System.Environment.NewLine &
                             "                    @UbeVache," & System.Environment.NewLine &
                             "                    @UbeAutreBovins," & System.Environment.NewLine &
                             "                    @AvecForfaitBovins," & System.Environment.NewLine &
                             "                    @AvecNbBovins," & System.Environment.NewLine &
                             "                    @AvecForfaitOC," & System.Environment.NewLine &
                             "                    @AvecForfaitCvoOC," & System.Environment.NewLine &
                             "                    @AvecCvoOvins," & System.Environment.NewLine &
                             "                    @AvecCvoCaprins," & System.Environment.NewLine &
                             "                    @AnneeRecensementOC," & System.Environment.NewLine &
                             "                    @OvinsLaitReproducteurs," & System.Environment.NewLine &
                             "                    @OvinsViandeReproducteurs," & System.Environment.NewLine &
                             "                    @CaprinsLaitReproducteurs," & System.Environment.NewLine &
                             "                    @CaprinsViandeReproducteurs," & System.Environment.NewLine &
                             "                    @OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "                    @CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "                    @DtValeur," & System.Environment.NewLine &
                             "                    @NumDetenteur," & System.Environment.NewLine &
                             "                    @ModeNbBovins," & System.Environment.NewLine &
                             "                    @AvecAboNotifElec," & System.Environment.NewLine &
                             "                    @EstAboEstElevageBovin," & System.Environment.NewLine &
                             "                    @EstAboEstElevageOvin," & System.Environment.NewLine &
                             "                    @EstAboSiteNeutreBovin," & System.Environment.NewLine &
                             "                    @EstAboSiteNeutreOvin," & System.Environment.NewLine &
                             "                    @EstAboFTP," & System.Environment.NewLine &
                             "                    @AvecAboCPB," & System.Environment.NewLine &
                             "                    @AvecDocCircOC," & System.Environment.NewLine &
                             "                    @NbDocCircOC," & System.Environment.NewLine &
                             "                    @CdTransfertDetteAtm," & System.Environment.NewLine &
                             "                    @AvecForfaitElevageBovin," & System.Environment.NewLine &
                             "                    @AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
                             "                    @AvecForfaitElevageVolaille," & System.Environment.NewLine &
                             "                    @AvecCvoVolaille," & System.Environment.NewLine &
                             "                    @AvecPartCaisseSolidarite2," & System.Environment.NewLine &
                             "                    @AvecFactBouclesN10," & System.Environment.NewLine &
                             "                    @NbBouclesN10HDX," & System.Environment.NewLine &
                             "                    @NbBouclesN10FDX," & System.Environment.NewLine &
                             "                    @AvecFactBouclesR2Elec," & System.Environment.NewLine &
                             "                    @NbBouclesR2HDX," & System.Environment.NewLine &
                             "                    @NbBouclesR2FDX," & System.Environment.NewLine &
                             "                    @NumeroTiers," & System.Environment.NewLine &
                             "                    @CdComplCotisTrfAtm," & System.Environment.NewLine &
                             "                    @CdOrganismePrest);" & System.Environment.NewLine &
                             "            SET @IdComplCotisation = SCOPE_IDENTITY();" & System.Environment.NewLine &
                             "            END" & System.Environment.NewLine &
                             "" & System.Environment.NewLine &
                             "     IF (@MODE='U')" & System.Environment.NewLine &
                             "            UPDATE dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                             "            SET TypeTiers=@TypeTiers," & System.Environment.NewLine &
                             "                CdAnnee=@CdAnnee," & System.Environment.NewLine &
                             "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                             "                CdTypeCotisation=@CdTypeCotisation," & System.Environment.NewLine &
                             "                TypeFacture=@TypeFacture," & System.Environment.NewLine &
                             "                Commentaire=@Commentaire," & System.Environment.NewLine &
                             "                Categorie=@Categorie," & System.Environment.NewLine &
                             "                AdhNotifElectronique=@AdhNotifElectronique," & System.Environment.NewLine &
                             "                SectCL=@SectCL," & System.Environment.NewLine &
                             "                DtEditLivreBovin=@DtEditLivreBovin," & System.Environment.NewLine &
                             "                NbBovins=@NbBovins," & System.Environment.NewLine &
                             "                NbPagesLivreBovin=@NbPagesLivreBovin," & System.Environment.NewLine &
                             "                NbMvtPapier=@NbMvtPapier," & System.Environment.NewLine &
                             "                NbMvtElectronique=@NbMvtElectronique," & System.Environment.NewLine &
                             "                NbMvtIgnore=@NbMvtIgnore," & System.Environment.NewLine &
                             "                AvecRemise=@AvecRemise," & System.Environment.NewLine &
                             "                QuantiteRemise=@QuantiteRemise," & System.Environment.NewLine &
                             "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & System.Environment.NewLine &
                             "                AvecPartASDA=@AvecPartASDA," & System.Environment.NewLine &
                             "                AvecPartGDS=@AvecPartGDS," & System.Environment.NewLine &
                             "                AvecPartFDSEA=@AvecPartFDSEA," & System.Environment.NewLine &
                             "                AvecPartEDE=@AvecPartEDE," & System.Environment.NewLine &
                             "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & System.Environment.NewLine &
                             "                AvecRemboursementN98=@AvecRemboursementN98," & System.Environment.NewLine &
                             "                NbTotalN98=@NbTotalN98," & System.Environment.NewLine &
                             "                NbRemboursementN98=@NbRemboursementN98," & System.Environment.NewLine &
                             "                AvecCvoBovins=@AvecCvoBovins," & System.Environment.NewLine &
                             "                UbeVache=@UbeVache," & System.Environment.NewLine &
                             "                UbeAutreBovins=@UbeAutreBovins," & System.Environment.NewLine &
                             "                AvecForfaitBovins=@AvecForfaitBovins," & System.Environment.NewLine &
                             "                AvecNbBovins=@AvecNbBovins," & System.Environment.NewLine &
                             "                AvecForfaitOC=@AvecForfaitOC," & System.Environment.NewLine &
                             "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & System.Environment.NewLine &
                             "                AvecCvoOvins=@AvecCvoOvins," & System.Environment.NewLine &
                             "                AvecCvoCaprins=@AvecCvoCaprins," & System.Environment.NewLine &
                             "                AnneeRecensementOC=@AnneeRecensementOC," & System.Environment.NewLine &
                             "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & System.Environment.NewLine &
                             "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & System.Environment.NewLine &
                             "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & System.Environment.NewLine &
                             "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & System.Environment.NewLine &
                             "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "                DtValeur=@DtValeur," & System.Environment.NewLine &
                             "                NumDetenteur=@NumDetenteur," & System.Environment.NewLine &
                             "                ModeNbBovins=@ModeNbBovins," & System.Environment.NewLine &
                             "                AvecAboNotifElec=@AvecAboNotifElec," & System.Environment.NewLine &
                             "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & System.Environment.NewLine &
                             "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & System.Environment.NewLine &
                             "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & System.Environment.NewLine &
                             "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & System.Environment.NewLine &
                             "                EstAboFTP=@EstAboFTP," & System.Environment.NewLine &
                             "                AvecAboCPB=@AvecAboCPB," & System.Environment.NewLine &
                             "                AvecDocCircOC=@AvecDocCircOC," & System.Environment.NewLine &
                             "                NbDocCircOC=@NbDocCircOC," & System.Environment.NewLine &
                             "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & System.Environment.NewLine &
                             "                AvecForfaitElevageBovin=@AvecForfaitElevageBovin," & System.Environment.NewLine &
                             "                AvecForfaitElevageBovinGDS=@AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
                             "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & System.Environment.NewLine &
                             "                AvecCvoVolaille=@AvecCvoVolaille," & System.Environment.NewLine &
                             "                AvecPartCaisseSolidarite2=@AvecPartCaisseSolidarite2," & System.Environment.NewLine &
                             "                AvecFactBouclesN10=@AvecFactBouclesN10," & System.Environment.NewLine &
                             "                NbBouclesN10HDX=@NbBouclesN10HDX," & System.Environment.NewLine &
                             "                NbBouclesN10FDX=@NbBouclesN10FDX," & System.Environment.NewLine &
                             "                AvecFactBouclesR2Elec=@AvecFactBouclesR2Elec," & System.Environment.NewLine &
                             "                NbBouclesR2HDX=@NbBouclesR2HDX," & System.Environment.NewLine &
                             "                NbBouclesR2FDX=@NbBouclesR2FDX," & System.Environment.NewLine &
                             "                NumeroTiers=@NumeroTiers," & System.Environment.NewLine &
                             "                CdComplCotisTrfAtm=@CdComplCotisTrfAtm," & System.Environment.NewLine &
                             "                CdOrganismePrest=@CdOrganismePrest" & System.Environment.NewLine &
                             "            WHERE IdComplCotisation=@IdComplCotisation;" & System.Environment.NewLine &
                             "" & System.Environment.NewLine &
                             "     IF (@MODE='D')" & System.Environment.NewLine &
                             "            DELETE FROM dbo.FAC_COMPL_COTISATION" & System.Environment.NewLine &
                             "            WHERE IdComplCotisation = @IdComplCotisation;" & System.Environment.NewLine &
                             "" & System.Environment.NewLine &
                             "END")

            ' The two new columns are appended at the end, so every earlier column keeps its
            ' position. The INNER JOIN keeps only invoices whose CdComplCotisation matches a levy
            ' detail. The LEFT JOIN counts volaille rows per detail, and ISNULL turns a detail
            ' with none into 0. TauxNotifElectronique divides electronic moves by paper plus
            ' electronic: 30 paper and 10 electronic give 10 / 40 = 0.250000 as decimal(11,6). The
            ' CASE returns 0 when both counts are 0 or NULL, so no division by zero occurs. With
            ' SCHEMABINDING, columns this view names cannot be altered or dropped while it stands,
            ' hence its place after the ALTER COLUMN.
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_FACTURE_COTISATION" & System.Environment.NewLine &
                             "WITH SCHEMABINDING" & System.Environment.NewLine &
                             "AS" & System.Environment.NewLine &
                             "  SELECT f.IdFacture," & System.Environment.NewLine &
                             "         f.TypeTiers," & System.Environment.NewLine &
                             "         f.NumeroTiers," & System.Environment.NewLine &
                             "         f.NumDetenteur," & System.Environment.NewLine &
                             "         f.TypeFacture," & System.Environment.NewLine &
                             "         f.Annee," & System.Environment.NewLine &
                             "         f.NumOrdre," & System.Environment.NewLine &
                             "         f.CdOrganisme," & System.Environment.NewLine &
                             "         f.Destinataire1," & System.Environment.NewLine &
                             "         f.Destinataire2," & System.Environment.NewLine &
                             "         f.ComplAdresse," & System.Environment.NewLine &
                             "         f.AdresseVoie," & System.Environment.NewLine &
                             "         f.DistribSpeciale," & System.Environment.NewLine &
                             "         f.CPostal," & System.Environment.NewLine &
                             "         f.Commune," & System.Environment.NewLine &
                             "         f.Pays," & System.Environment.NewLine &
                             "         f.DtCreation," & System.Environment.NewLine &
                             "         f.UserCreation," & System.Environment.NewLine &
                             "         f.OrigineCreation," & System.Environment.NewLine &
                             "         f.DtMiseEnFact," & System.Environment.NewLine &
                             "         f.CdDemandeFact," & System.Environment.NewLine &
                             "         f.DtLimitePaiement," & System.Environment.NewLine &
                             "         f.Annule," & System.Environment.NewLine &
                             "         f.DtValeur," & System.Environment.NewLine &
                             "         f.Statut," & System.Environment.NewLine &
                             "         f.DtAnnulation," & System.Environment.NewLine &
                             "         f.MotifAnnulation," & System.Environment.NewLine &
                             "         f.UserAnnulation," & System.Environment.NewLine &
                             "         f.Observations," & System.Environment.NewLine &
                             "         f.SectCL," & System.Environment.NewLine &
                             "         f.MoisCL," & System.Environment.NewLine &
                             "         f.DtRealisationPrestation," & System.Environment.NewLine &
                             "         f.CdCommande," & System.Environment.NewLine &
                             "         f.CdComplCotisation," & System.Environment.NewLine &
                             "         f.CdPrestation," & System.Environment.NewLine &
                             "         f.CdLotPaiements," & System.Environment.NewLine &
                             "         f.OrdreLotPaiements," & System.Environment.NewLine &
                             "         f.CodePrestation," & System.Environment.NewLine &
                             "         f.CategoriePrestation," & System.Environment.NewLine &
                             "         f.LibPrestation," & System.Environment.NewLine &
                             "         f.LibTypeFacture," & System.Environment.NewLine &
                             "         f.LibOrigineCreation," & System.Environment.NewLine &
                             "         f.LibStatutLong," & System.Environment.NewLine &
                             "         f.LibStatutCourt," & System.Environment.NewLine &
                             "         f.CodeComptabilite," & System.Environment.NewLine &
                             "         f.LibOrganismeNomCourt," & System.Environment.NewLine &
                             "         f.LibOrganismeNomLong," & System.Environment.NewLine &
                             "         f.NbArticles," & System.Environment.NewLine &
                             "         f.BrutHT," & System.Environment.NewLine &
                             "         f.BrutTVA," & System.Environment.NewLine &
                             "         f.BrutTTC," & System.Environment.NewLine &
                             "         f.RemiseHT," & System.Environment.NewLine &
                             "         f.RemiseTVA," & System.Environment.NewLine &
                             "         f.RemiseTTC," & System.Environment.NewLine &
                             "         f.NetHT," & System.Environment.NewLine &
                             "         f.NetTVA," & System.Environment.NewLine &
                             "         f.NetTTC," & System.Environment.NewLine &
                             "         f.NbPaiements," & System.Environment.NewLine &
                             "         f.DerniereDatePaiement," & System.Environment.NewLine &
                             "         f.TotalPaye," & System.Environment.NewLine &
                             "         f.ResteAPayer," & System.Environment.NewLine &
                             "         f.CdBordereauATM," & System.Environment.NewLine &
                             "         f.CdMuseTitre," & System.Environment.NewLine &
                             "         f.AjustementSuiteTitre," & System.Environment.NewLine &
                             "         f.CdComptabilite," & System.Environment.NewLine &
                             "         f.Exercice," & System.Environment.NewLine &
                             "         f.DtTitre," & System.Environment.NewLine &
                             "         f.NumTitre," & System.Environment.NewLine &
                             "         f.TotalTtcTitre," & System.Environment.NewLine &
                             "         f.ResteAPayerTitre," & System.Environment.NewLine &
                             "         f.DtDerniereRelance," & System.Environment.NewLine &
                             "         f.NiveauRelance," & System.Environment.NewLine &
                             "         c.CdTypeCotisation," & System.Environment.NewLine &
                             "         c.Commentaire," & System.Environment.NewLine &
                             "         c.Categorie," & System.Environment.NewLine &
                             "         c.AdhNotifElectronique," & System.Environment.NewLine &
                             "         c.DtEditLivreBovin," & System.Environment.NewLine &
                             "         c.NbBovins," & System.Environment.NewLine &
                             "         c.NbPagesLivreBovin," & System.Environment.NewLine &
                             "         c.NbMvtPapier," & System.Environment.NewLine &
                             "         c.NbMvtElectronique," & System.Environment.NewLine &
                             "         c.NbMvtIgnore," & System.Environment.NewLine &
                             "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & System.Environment.NewLine &
                             "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & System.Environment.NewLine &
                             "          WHEN 0" & System.Environment.NewLine &
                             "          THEN 0" & System.Environment.NewLine &
                             "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & System.Environment.NewLine &
                             "          END) AS TauxNotifElectronique," & System.Environment.NewLine &
                             "         c.AvecRemise," & System.Environment.NewLine &
                             "         c.QuantiteRemise," & System.Environment.NewLine &
                             "         c.AvecRemiseNotifElectronique," & System.Environment.NewLine &
                             "         c.AvecPartASDA," & System.Environment.NewLine &
                             "         c.AvecPartGDS," & System.Environment.NewLine &
                             "         c.AvecPartFDSEA," & System.Environment.NewLine &
                             "         c.AvecPartEDE," & System.Environment.NewLine &
                             "         c.AvecPartCaisseSolidarite," & System.Environment.NewLine &
                             "         c.AvecRemboursementN98," & System.Environment.NewLine &
                             "         c.NbTotalN98," & System.Environment.NewLine &
                             "         c.NbRemboursementN98," & System.Environment.NewLine &
                             "         c.AvecCvoBovins," & System.Environment.NewLine &
                             "         c.UbeVache," & System.Environment.NewLine &
                             "         c.UbeAutreBovins," & System.Environment.NewLine &
                             "         c.AvecForfaitBovins," & System.Environment.NewLine &
                             "         c.AvecNbBovins," & System.Environment.NewLine &
                             "         c.AvecForfaitOC," & System.Environment.NewLine &
                             "         c.AvecForfaitCvoOC," & System.Environment.NewLine &
                             "         c.AvecCvoOvins," & System.Environment.NewLine &
                             "         c.AvecCvoCaprins," & System.Environment.NewLine &
                             "         c.AnneeRecensementOC," & System.Environment.NewLine &
                             "         c.OvinsLaitReproducteurs," & System.Environment.NewLine &
                             "         c.OvinsViandeReproducteurs," & System.Environment.NewLine &
                             "         c.CaprinsLaitReproducteurs," & System.Environment.NewLine &
                             "         c.CaprinsViandeReproducteurs," & System.Environment.NewLine &
                             "         c.OvinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "         c.CaprinsEngraissesAnneePassee," & System.Environment.NewLine &
                             "         c.ModeNbBovins," & System.Environment.NewLine &
                             "         c.AvecAboNotifElec," & System.Environment.NewLine &
                             "         c.EstAboEstElevageBovin," & System.Environment.NewLine &
                             "         c.EstAboEstElevageOvin," & System.Environment.NewLine &
                             "         c.EstAboSiteNeutreBovin," & System.Environment.NewLine &
                             "         c.EstAboSiteNeutreOvin," & System.Environment.NewLine &
                             "         c.EstAboFTP," & System.Environment.NewLine &
                             "         c.AvecAboCPB," & System.Environment.NewLine &
                             "         c.AvecDocCircOC," & System.Environment.NewLine &
                             "         c.NbDocCircOC," & System.Environment.NewLine &
                             "         c.CdTransfertDetteAtm," & System.Environment.NewLine &
                             "         c.AvecForfaitElevageBovin," & System.Environment.NewLine &
                             "         c.AvecForfaitElevageBovinGDS," & System.Environment.NewLine &
                             "         c.AvecForfaitElevageVolaille," & System.Environment.NewLine &
                             "         c.AvecCvoVolaille," & System.Environment.NewLine &
                             "         c.AvecPartCaisseSolidarite2," & System.Environment.NewLine &
                             "         c.AvecFactBouclesN10," & System.Environment.NewLine &
                             "         c.NbBouclesN10HDX," & System.Environment.NewLine &
                             "         c.NbBouclesN10FDX," & System.Environment.NewLine &
                             "         c.AvecFactBouclesR2Elec," & System.Environment.NewLine &
                             "         c.NbBouclesR2HDX," & System.Environment.NewLine &
                             "         c.NbBouclesR2FDX," & System.Environment.NewLine &
                             "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille," & System.Environment.NewLine &
                             "         c.CdComplCotisTrfAtm," & System.Environment.NewLine &
                             "         c.CdOrganismePrest" & System.Environment.NewLine &
                             "  FROM dbo.V_FAC_FACTURE f" & System.Environment.NewLine &
                             "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & System.Environment.NewLine &
                             "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & System.Environment.NewLine &
                             "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & System.Environment.NewLine &
                             "             GROUP BY CdComplCotisation) vol" & System.Environment.NewLine &
                             "  ON vol.CdComplCotisation = c.IdComplCotisation;")

        End Sub

        ''' <summary>
        ''' Invoice reductions: one row per reduction, tied to one invoice by CdFacture, with an
        ''' Action procedure, a read by id and a read by invoice. Everything here uses CREATE, so
        ''' the table and the three procedures must not exist yet. A second run on the same database
        ''' fails at the first statement.
        ''' </summary>
        Private Sub Create_FAC_DIMINUTION()
            ' Amounts are decimal(8,2): two decimals and at most 999999.99 either way, the same as
            ' the Diminution columns added to FAC_FACTURE. NbUbe is required too, so a reduction
            ' without a UBE count has to store 0. EspeceCVO and Commentaire are the only optional
            ' columns. The explicit French_CI_AS collation makes comparisons on them
            ' case-insensitive and accent-sensitive, whatever the database default. IdDiminution
            ' starts at 1 and grows by 1, and identity values of deleted or rolled-back rows are
            ' not reused.
            EnqueueWithInfo("CREATE TABLE dbo.FAC_DIMINUTION (" & System.Environment.NewLine &
                    "  [IdDiminution] int IDENTITY(1, 1) NOT NULL," & System.Environment.NewLine &
                    "  [CdFacture] int NOT NULL," & System.Environment.NewLine &
                    "  [MontantHT] decimal(8, 2) NOT NULL," & System.Environment.NewLine &
                    "  [MontantTVA] decimal(8, 2) NOT NULL," & System.Environment.NewLine &
                    "  [MontantTTC] decimal(8, 2) NOT NULL," & System.Environment.NewLine &
                    "  [NbUbe] decimal(8, 2) NOT NULL," & System.Environment.NewLine &
                    "  [EspeceCVO] varchar(2) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                    "  [Commentaire] varchar(250) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                    "  CONSTRAINT [FAC_DIMINUTION_pk] PRIMARY KEY CLUSTERED ([IdDiminution])" & System.Environment.NewLine &
                    "    WITH (" & System.Environment.NewLine &
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & System.Environment.NewLine &
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & System.Environment.NewLine &
                    ")" & System.Environment.NewLine &
                    "ON [PRIMARY]")

            ' sp_getcol_FAC_DIMINUTION filters on CdFacture. SQL Server also looks up reductions
            ' by this column whenever an invoice is deleted, to enforce the key below.
            EnqueueCreateIndex("dbo.FAC_DIMINUTION", "FAC_DIMINUTION_idx", "CdFacture", "PRIMARY")
            ' Every reduction must point at an existing invoice. With NO ACTION, an invoice that
            ' still has reductions cannot be deleted. Its reductions have to be removed through
            ' Action_FAC_DIMINUTION first, otherwise mode 'D' of Action_FAC_FACTURE fails. Mode
            ' 'U' of Action_FAC_DIMINUTION can move a reduction to another invoice, as long as
            ' that invoice exists.
            EnqueueCreateForeignKey("dbo.FAC_DIMINUTION", "FAC_DIMINUTION_fk", "CdFacture", "dbo.FAC_FACTURE", "IdFacture", "NO ACTION", "NO ACTION")

            ' Writes FAC_DIMINUTION only. The invoice's DiminutionHT, DiminutionTVA, DiminutionTTC
            ' and TotalHT, TotalTVA, TotalTTC are not recomputed here; in this step they are
            ' written only by Action_FAC_FACTURE and Action_FAC_FACTURE_MajStatistiques. A caller
            ' that adds, edits or removes a reduction therefore has to pass the new sums to one of
            ' those itself. The three amounts are stored as passed, with no check that MontantTTC
            ' equals MontantHT plus MontantTVA, as in 100.00 + 20.00 = 120.00. Mode 'I' returns
            ' the new key through @IdDiminution. Modes 'U' and 'D' act on that key and change
            ' nothing when it is unknown, and any other @MODE does nothing. All parameters are
            ' required, even those that 'D' does not read.
            EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_DIMINUTION" & System.Environment.NewLine &
                   "       @MODE char(1)," & System.Environment.NewLine &
                   "       @IdDiminution int OUTPUT," & System.Environment.NewLine &
                   "       @CdFacture int," & System.Environment.NewLine &
                   "       @MontantHT decimal(8,2)," & System.Environment.NewLine &
                   "       @MontantTVA decimal(8,2)," & System.Environment.NewLine &
                   "       @MontantTTC decimal(8,2)," & System.Environment.NewLine &
                   "       @NbUbe decimal(8,2)," & System.Environment.NewLine &
                   "       @EspeceCVO varchar(2)," & System.Environment.NewLine &
                   "       @Commentaire varchar(250)" & System.Environment.NewLine &
                   "AS" & System.Environment.NewLine &
                   "BEGIN" & System.Environment.NewLine &
                   "     IF (@MODE='I')" & System.Environment.NewLine &
                   "            BEGIN" & System.Environment.NewLine &
                   "            INSERT INTO dbo.FAC_DIMINUTION" & System.Environment.NewLine &
                   "                   (CdFacture," & System.Environment.NewLine &
                   "                    MontantHT," & System.Environment.NewLine &
                   "                    MontantTVA," & System.Environment.NewLine &
                   "                    MontantTTC," & System.Environment.NewLine &
                   "                    NbUbe," & System.Environment.NewLine &
                   "                    EspeceCVO," & System.Environment.NewLine &
                   "                    Commentaire)" & System.Environment.NewLine &
                   "            VALUES" & System.Environment.NewLine &
                   "                   (@CdFacture," & System.Environment.NewLine &
                   "                    @MontantHT," & System.Environment.NewLine &
                   "                    @MontantTVA," & System.Environment.NewLine &
                   "                    @MontantTTC," & System.Environment.NewLine &
                   "                    @NbUbe," & System.Environment.NewLine &
                   "                    @EspeceCVO," & System.Environment.NewLine &
                   "                    @Commentaire);" & System.Environment.NewLine &
                   "            SET @IdDiminution = SCOPE_IDENTITY();" & System.Environment.NewLine &
                   "            END" & System.Environment.NewLine &
                   "" & System.Environment.NewLine &
                   "     IF (@MODE='U')" & System.Environment.NewLine &
                   "            UPDATE dbo.FAC_DIMINUTION" & System.Environment.NewLine &
                   "            SET CdFacture=@CdFacture," & System.Environment.NewLine &
                   "                MontantHT=@MontantHT," & System.Environment.NewLine &
                   "                MontantTVA=@MontantTVA," & System.Environment.NewLine &
                   "                MontantTTC=@MontantTTC," & System.Environment.NewLine &
                   "                NbUbe=@NbUbe," & System.Environment.NewLine &
                   "                EspeceCVO=@EspeceCVO," & System.Environment.NewLine &
                   "                Commentaire=@Commentaire" & System.Environment.NewLine &
                   "            WHERE IdDiminution=@IdDiminution;" & System.Environment.NewLine &
                   "" & System.Environment.NewLine &
                   "     IF (@MODE='D')" & System.Environment.NewLine &
                   "            DELETE FROM dbo.FAC_DIMINUTION" & System.Environment.NewLine &
                   "            WHERE IdDiminution = @IdDiminution;" & System.Environment.NewLine &
                   "" & System.Environment.NewLine &
                   "END")

            ' Returns the full row of one reduction, or an empty result when the id is unknown.
            ' SELECT * follows the table's column order, so a column added to FAC_DIMINUTION later
            ' shows up here, at the end, without changing the procedure.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_DIMINUTION" & System.Environment.NewLine &
                                "       @IdDiminution int" & System.Environment.NewLine &
                                "AS" & System.Environment.NewLine &
                                "BEGIN" & System.Environment.NewLine &
                                "     SELECT *" & System.Environment.NewLine &
                                "     FROM dbo.FAC_DIMINUTION" & System.Environment.NewLine &
                                "     WHERE IdDiminution=@IdDiminution" & System.Environment.NewLine &
                                "END")

            ' Returns all reductions of one invoice, possibly none. There is no ORDER BY, so rows
            ' come back in no set order, and a caller that needs one has to sort them itself.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_DIMINUTION" & System.Environment.NewLine &
                       "       @CdFacture int" & System.Environment.NewLine &
                       "AS" & System.Environment.NewLine &
                       "BEGIN" & System.Environment.NewLine &
                       "     SELECT *" & System.Environment.NewLine &
                       "     FROM dbo.FAC_DIMINUTION" & System.Environment.NewLine &
                       "     WHERE CdFacture=@CdFacture" & System.Environment.NewLine &
                       "END")
        End Sub

        ''' <summary>
        ''' Adds reduction sums and totals to invoices, fills them for existing invoices, makes them
        ''' NOT NULL, then extends the two procedures that write invoice amounts. Inside this method
        ''' the order is fixed: columns first, then values, then NOT NULL, then the procedures that
        ''' name the columns.
        ''' </summary>
        Private Sub Maj_FAC_FACTURE()
            ' The six columns are decimal(8,2), like the @NetHT-style parameters of
            ' Action_FAC_FACTURE, so the net amounts copied below fit without change.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "DiminutionHT", "decimal(8, 2)", False)
            ' Holds the TVA sum of an invoice's reductions. It has the same decimal(8,2) type as
            ' MontantTVA of a FAC_DIMINUTION row, with the same bound of 999999.99 either way.
            ' Existing invoices get 0 from the UPDATE below before the NOT NULL change. Afterwards
            ' both invoice procedures write it from @DiminutionTVA.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "DiminutionTVA", "decimal(8, 2)", False)
            ' Holds the TTC sum of an invoice's reductions. Nothing in this step ties it to
            ' DiminutionHT plus DiminutionTVA or to the rows of FAC_DIMINUTION. For an invoice
            ' with one reduction of 100.00 HT, 20.00 TVA and 120.00 TTC, the value 120.00 lands
            ' here only if the caller passes it. Existing invoices start at 0, which agrees with
            ' the empty reduction table.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "DiminutionTTC", "decimal(8, 2)", False)
            ' Total* are kept apart from Net*. Both invoice procedures store each of them as
            ' passed, and nothing here works one out from the other.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "TotalHT", "decimal(8, 2)", False)
            ' TotalTVA starts as a copy of NetTVA on existing invoices. Afterwards it is written
            ' only from @TotalTVA, by Action_FAC_FACTURE and Action_FAC_FACTURE_MajStatistiques.
            ' Once a caller passes different values for the two, they differ, and what a report
            ' shows depends on which column it reads.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "TotalTVA", "decimal(8, 2)", False)
            ' TotalTTC is copied from NetTTC for existing invoices, so an invoice at 150.00 net
            ' TTC reads 150.00 here right after the update. This step sets no constraint or
            ' computed column relating TotalTTC to NetTTC or DiminutionTTC. The two procedures
            ' store whatever they receive.
            EnqueueCreateColumn("dbo", "FAC_FACTURE", "TotalTTC", "decimal(8, 2)", False)

            ' FAC_DIMINUTION was created empty earlier in this same update, so no invoice has a
            ' reduction yet and every reduction sum starts at 0.
            Enqueue("UPDATE dbo.FAC_FACTURE SET DiminutionHT=0, DiminutionTVA=0, DiminutionTTC=0;")
            ' With no reductions, each total copies the matching net amount. An invoice with NetHT
            ' 125.00, NetTVA 25.00 and NetTTC 150.00 gets TotalHT 125.00, TotalTVA 25.00 and
            ' TotalTTC 150.00. An invoice whose net value is NULL keeps a NULL total, and the NOT
            ' NULL change below then fails on it.
            Enqueue("UPDATE dbo.FAC_FACTURE SET TotalHT=NetHT, TotalTVA=NetTVA, TotalTTC=NetTTC;")

            ' Only after both updates, since ALTER COLUMN ... NOT NULL fails while any row holds
            ' NULL. From here on, the two invoice procedures below reject NULL for any of the six
            ' values.
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN DiminutionHT decimal(8, 2) NOT NULL;")
            ' DiminutionTVA was set to 0 on every row just above, so this change cannot meet a
            ' NULL in existing data. The type is restated in full as decimal(8, 2). Writing
            ' another type here would change the column's type as well as its nullability.
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN DiminutionTVA decimal(8, 2) NOT NULL;")
            ' As with DiminutionTVA, the zero fill above leaves no NULL, and the restated
            ' decimal(8, 2) keeps the type the column was created with. After this, a reduction
            ' sum can never be stored as NULL, so a caller for an invoice without reductions has
            ' to pass 0.
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN DiminutionTTC decimal(8, 2) NOT NULL;")
            ' TotalHT depends on NetHT: the copy above leaves NULL wherever NetHT is NULL. The
            ' DiminutionHT change just before it cannot fail on existing data, so this is the
            ' first statement of the method that can. An invoice with NetHT 125.00 passes, and one
            ' with NetHT NULL stops it.
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN TotalHT decimal(8, 2) NOT NULL;")
            ' TotalTVA follows NetTVA in the same way. An invoice whose NetTVA is NULL passes the
            ' TotalHT change above if its NetHT is set, and still fails here. Each Total change
            ' checks a different Net column.
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN TotalTVA decimal(8, 2) NOT NULL;")
            ' Last of the six. TotalTTC follows NetTTC: an invoice with NetTTC 150.00 passes, and
            ' one with NetTTC NULL makes this statement fail. Once it passes, every FAC_FACTURE
            ' row holds a non-NULL value in all six new columns.
            Enqueue("ALTER TABLE dbo.FAC_FACTURE ALTER COLUMN TotalTTC decimal(8, 2) NOT NULL;")

            ' Mode 'I' numbers invoices per CdOrganisme and Annee: it takes the largest NumOrdre
            ' already stored for that pair and adds 1. With 41 as the largest, the new invoice
            ' gets 42, and the first invoice of a pair gets 0 + 1 = 1. @NextNum is smallint, which
            ' bounds that number at 32767. 'U' leaves NumOrdre, DtCreation, UserCreation and
            ' OrigineCreation out of its SET list, so changing Annee or CdOrganisme keeps the old
            ' number. The six new parameters close the list without defaults, and 'I' and 'U'
            ' store them as given. Only 'I' sets @IdFacture, and an unknown @MODE does nothing.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE" & System.Environment.NewLine &
                                            "       @MODE char(1)," & System.Environment.NewLine &
                                            "       @IdFacture int OUTPUT," & System.Environment.NewLine &
                                            "       @TypeTiers int," & System.Environment.NewLine &
                                            "       @Annee char(2)," & System.Environment.NewLine &
                                            "       @CdOrganisme char(5)," & System.Environment.NewLine &
                                            "       @UserCreation varchar(10)," & System.Environment.NewLine &
                                            "       @OrigineCreation char(1)," & System.Environment.NewLine &
                                            "       @DtMiseEnFact datetime," & System.Environment.NewLine &
                                            "       @CdDemandeFact int," & System.Environment.NewLine &
                                            "       @DtLimitePaiement datetime," & System.Environment.NewLine &
                                            "       @Annule bit," & System.Environment.NewLine &
                                            "       @DtAnnulation datetime," & System.Environment.NewLine &
                                            "       @MotifAnnulation varchar(50)," & System.Environment.NewLine &
                                            "       @UserAnnulation varchar(10)," & System.Environment.NewLine &
                                            "       @SectCL varchar(3)," & System.Environment.NewLine &
                                            "       @CdComplCotisation int," & System.Environment.NewLine &
                                            "       @TypeFacture char(1)," & System.Environment.NewLine &
                                            "       @CdCommande int," & System.Environment.NewLine &
                                            "       @CdPrestation int," & System.Environment.NewLine &
                                            "       @CdLotPaiements int," & System.Environment.NewLine &
                                            "       @OrdreLotPaiements smallint," & System.Environment.NewLine &
                                            "       @MoisCL varchar(6)," & System.Environment.NewLine &
                                            "       @Observations varchar(255)," & System.Environment.NewLine &
                                            "       @DtValeur datetime," & System.Environment.NewLine &
                                            "       @Statut varchar(2)," & System.Environment.NewLine &
                                            "       @BrutHT decimal(8,2)," & System.Environment.NewLine &
                                            "       @BrutTVA decimal(8,2)," & System.Environment.NewLine &
                                            "       @BrutTTC decimal(8,2)," & System.Environment.NewLine &
                                            "       @RemiseHT decimal(8,2)," & System.Environment.NewLine &
                                            "       @RemiseTVA decimal(8,2)," & System.Environment.NewLine &
                                            "       @RemiseTTC decimal(8,2)," & System.Environment.NewLine &
                                            "       @NetHT decimal(8,2)," & System.Environment.NewLine &
                                            "       @NetTVA decimal(8,2)," & System.Environment.NewLine &
                                            "       @NetTTC decimal(8,2)," & System.Environment.NewLine &
                                            "       @TotalPaye decimal(8,2)," & System.Environment.NewLine &
                                            "       @ResteAPayer decimal(8,2)," & System.Environment.NewLine &
                                            "       @NbArticles int," & System.Environment.NewLine &
                                            "       @NbPaiements int," & System.Environment.NewLine &
                                            "       @DerniereDatePaiement datetime," & System.Environment.NewLine &
                                            "       @DtRealisationPrestation datetime," & System.Environment.NewLine &
                                            "       @NumDetenteur varchar(12)," & System.Environment.NewLine &
                                            "       @CdBordereauATM int," & System.Environment.NewLine &
                                            "       @CdMuseTitre int," & System.Environment.NewLine &
                                            "       @AjustementSuiteTitre decimal(9,3)," & System.Environment.NewLine &
                                            "       @TauxRemise decimal(5,3)," & System.Environment.NewLine &
                                            "       @NumeroTiers varchar(16)," & System.Environment.NewLine &
                                            "       @Destinataire1 varchar(38)," & System.Environment.NewLine &
                                            "       @Destinataire2 varchar(38)," & System.Environment.NewLine &
                                            "       @ComplAdresse varchar(38)," & System.Environment.NewLine &
                                            "       @AdresseVoie varchar(100)," & System.Environment.NewLine &
                                            "       @DistribSpeciale varchar(38)," & System.Environment.NewLine &
                                            "       @CPostal varchar(10)," & System.Environment.NewLine &
                                            "       @Commune varchar(100)," & System.Environment.NewLine &
                                            "       @Pays varchar(100)," & System.Environment.NewLine &
                                            "       @DiminutionHT decimal(8, 2)," & System.Environment.NewLine &
                                            "       @DiminutionTVA decimal(8, 2)," & System.Environment.NewLine &
                                            "       @DiminutionTTC decimal(8, 2)," & System.Environment.NewLine &
                                            "       @TotalHT decimal(8, 2)," & System.Environment.NewLine &
                                            "       @TotalTVA decimal(8, 2)," & System.Environment.NewLine &
                                            "       @TotalTTC decimal(8, 2)" & System.Environment.NewLine &
                                            "AS" & System.Environment.NewLine &
                                            "BEGIN" & System.Environment.NewLine &
                                            "     IF (@MODE='I')" & System.Environment.NewLine &
                                            "            BEGIN" & System.Environment.NewLine &
                                            "" & System.Environment.NewLine &
                                            "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & System.Environment.NewLine &
                                            "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(NumOrdre)" & System.Environment.NewLine &
                                            "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                                            "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  WHERE ((CdOrganisme=@CdOrganisme) AND (Annee=@Annee))" & System.Environment.NewLine &
                                            "               " & vbTab & "             )" & System.Environment.NewLine &
                                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & System.Environment.NewLine &
                                            "" & System.Environment.NewLine &
                                            "            INSERT INTO dbo.FAC_FACTURE" & System.Environment.NewLine &
                                            "                   (TypeTiers," & System.Environment.NewLine &
                                            "                    Annee," & System.Environment.NewLine &
                                            "                    NumOrdre," & System.Environment.NewLine &
                                            "                    CdOrganisme," & System.Environment.NewLine &
                                            "                    DtCreation," & System.Environment.NewLine &
                                            "                    UserCreation," & System.Environment.NewLine &
                                            "                    OrigineCreation," & System.Environment.NewLine &
                                            "                    DtMiseEnFact," & System.Environment.NewLine &
                                            "                    CdDemandeFact," & System.Environment.NewLine &
                                            "                    DtLimitePaiement," & System.Environment.NewLine &
                                            "                    Annule," & System.Environment.NewLine &
                                            "                    DtAnnulation," & System.Environment.NewLine &
                                            "                    MotifAnnulation," & System.Environment.NewLine &
                                            "                    UserAnnulation," & System.Environment.NewLine &
                                            "                    SectCL," & System.Environment.NewLine &
                                            "                    CdComplCotisation," & System.Environment.NewLine &
                                            "                    TypeFacture," & System.Environment.NewLine &
                                            "                    CdCommande," & System.Environment.NewLine &
                                            "                    CdPrestation," & System.Environment.NewLine &
                                            "                    CdLotPaiements," & System.Environment.NewLine &
                                            "                    OrdreLotPaiements," & System.Environment.NewLine &
                                            "                    MoisCL," & System.Environment.NewLine &
                                            "                    Observations," & System.Environment.NewLine &
                                            "                    DtValeur," & System.Environment.NewLine &
                                            "                    Statut," & System.Environment.NewLine &
                                            "                    BrutHT," & System.Environment.NewLine &
                                            "                    BrutTVA," & System.Environment.NewLine &
                                            "                    BrutTTC," & System.Environment.NewLine &
                                            "                    RemiseHT," & System.Environment.NewLine &
                                            "                    RemiseTVA," & System.Environment.NewLine &
                                            "                    RemiseTTC," & System.Environment.NewLine &
                                            "                    NetHT," & System.Environment.NewLine &
                                            "                    NetTVA," & System.Environment.NewLine &
                                            "                    NetTTC," & System.Environment.NewLine &
                                            "                    TotalPaye," & System.Environment.NewLine &
                                            "                    ResteAPayer," & System.Environment.NewLine &
                                            "                    NbArticles," & System.Environment.NewLine &
                                            "                    NbPaiements," & System.Environment.NewLine &
                                            "                    DerniereDatePaiement," & System.Environment.NewLine &
                                            "                    DtRealisationPrestation," & System.Environment.NewLine &
                                            "                    NumDetenteur," & System.Environment.NewLine &
                                            "                    CdBordereauATM," & System.Environment.NewLine &
                                            "                    CdMuseTitre," & System.Environment.NewLine &
                                            "                    AjustementSuiteTitre," & System.Environment.NewLine &
                                            "                    TauxRemise," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "NumeroTiers," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "Destinataire1," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "Destinataire2," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "ComplAdresse," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "AdresseVoie," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "DistribSpeciale," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "CPostal," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "Commune," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "Pays," & System.Environment.NewLine &
                                            "                    DiminutionHT," & System.Environment.NewLine &
                                            "                    DiminutionTVA," & System.Environment.NewLine &
                                            "                    DiminutionTTC," & System.Environment.NewLine &
                                            "                    TotalHT," & System.Environment.NewLine &
                                            "                    TotalTVA," & System.Environment.NewLine &
                                            "                    TotalTTC)" & System.Environment.NewLine &
                                            "            VALUES" & System.Environment.NewLine &
                                            "                   (@TypeTiers," & System.Environment.NewLine &
                                            "                    @Annee," & System.Environment.NewLine &
                                            "                    @NextNum + 1," & System.Environment.NewLine &
                                            "                    @CdOrganisme," & System.Environment.NewLine &
                                            "                    GETDATE()," & System.Environment.NewLine &
                                            "                    @UserCreation," & System.Environment.NewLine &
                                            "                    @OrigineCreation," & System.Environment.NewLine &
                                            "                    @DtMiseEnFact," & System.Environment.NewLine &
                                            "                    @CdDemandeFact," & System.Environment.NewLine &
                                            "                    @DtLimitePaiement," & System.Environment.NewLine &
                                            "                    @Annule," & System.Environment.NewLine &
                                            "                    @DtAnnulation," & System.Environment.NewLine &
                                            "                    @MotifAnnulation," & System.Environment.NewLine &
                                            "                    @UserAnnulation," & System.Environment.NewLine &
                                            "                    @SectCL," & System.Environment.NewLine &
                                            "                    @CdComplCotisation," & System.Environment.NewLine &
                                            "                    @TypeFacture," & System.Environment.NewLine &
                                            "                    @CdCommande," & System.Environment.NewLine &
                                            "                    @CdPrestation," & System.Environment.NewLine &
                                            "                    @CdLotPaiements," & System.Environment.NewLine &
                                            "                    @OrdreLotPaiements," & System.Environment.NewLine &
                                            "                    @MoisCL," & System.Environment.NewLine &
                                            "                    @Observations," & System.Environment.NewLine &
                                            "                    @DtValeur," & System.Environment.NewLine &
                                            "                    @Statut," & System.Environment.NewLine &
                                            "                    @BrutHT," & System.Environment.NewLine &
                                            "                    @BrutTVA," & System.Environment.NewLine &
                                            "                    @BrutTTC," & System.Environment.NewLine &
                                            "                    @RemiseHT," & System.Environment.NewLine &
                                            "                    @RemiseTVA," & System.Environment.NewLine &
                                            "                    @RemiseTTC," & System.Environment.NewLine &
                                            "                    @NetHT," & System.Environment.NewLine &
                                            "                    @NetTVA," & System.Environment.NewLine &
                                            "                    @NetTTC," & System.Environment.NewLine &
                                            "                    @TotalPaye," & System.Environment.NewLine &
                                            "                    @ResteAPayer," & System.Environment.NewLine &
                                            "                    @NbArticles," & System.Environment.NewLine &
                                            "                    @NbPaiements," & System.Environment.NewLine &
                                            "                    @DerniereDatePaiement," & System.Environment.NewLine &
                                            "                    @DtRealisationPrestation," & System.Environment.NewLine &
                                            "                    @NumDetenteur," & System.Environment.NewLine &
                                            "                    @CdBordereauATM," & System.Environment.NewLine &
                                            "                    @CdMuseTitre," & System.Environment.NewLine &
                                            "                    @AjustementSuiteTitre," & System.Environment.NewLine &
                                            "                    @TauxRemise," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "@NumeroTiers," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "@Destinataire1," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "@Destinataire2," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "@ComplAdresse," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "@AdresseVoie," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "@DistribSpeciale," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "@CPostal," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "@Commune," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & vbTab & "@Pays," & System.Environment.NewLine &
                                            "                    @DiminutionHT," & System.Environment.NewLine &
                                            "                    @DiminutionTVA," & System.Environment.NewLine &
                                            "                    @DiminutionTTC," & System.Environment.NewLine &
                                            "                    @TotalHT," & System.Environment.NewLine &
                                            "                    @TotalTVA," & System.Environment.NewLine &
                                            "                    @TotalTTC);" & System.Environment.NewLine &
                                            "            SET @IdFacture = SCOPE_IDENTITY();" & System.Environment.NewLine &
                                            "            END" & System.Environment.NewLine &
                                            "" & System.Environment.NewLine &
                                            "     IF (@MODE='U')" & System.Environment.NewLine &
                                            "            UPDATE dbo.FAC_FACTURE" & System.Environment.NewLine &
                                            "            SET TypeTiers=@TypeTiers," & System.Environment.NewLine &
                                            "                Annee=@Annee," & System.Environment.NewLine &
                                            "                CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                                            "                DtMiseEnFact=@DtMiseEnFact," & System.Environment.NewLine &
                                            "                CdDemandeFact=@CdDemandeFact," & System.Environment.NewLine &
                                            "                DtLimitePaiement=@DtLimitePaiement," & System.Environment.NewLine &
                                            "                Annule=@Annule," & System.Environment.NewLine &
                                            "                DtAnnulation=@DtAnnulation," & System.Environment.NewLine &
                                            "                MotifAnnulation=@MotifAnnulation," & System.Environment.NewLine &
                                            "                UserAnnulation=@UserAnnulation," & System.Environment.NewLine &
                                            "                SectCL=@SectCL," & System.Environment.NewLine &
                                            "                CdComplCotisation=@CdComplCotisation," & System.Environment.NewLine &
                                            "                TypeFacture=@TypeFacture," & System.Environment.NewLine &
                                            "                CdCommande=@CdCommande," & System.Environment.NewLine &
                                            "                CdPrestation=@CdPrestation," & System.Environment.NewLine &
                                            "                CdLotPaiements=@CdLotPaiements," & System.Environment.NewLine &
                                            "                OrdreLotPaiements=@OrdreLotPaiements," & System.Environment.NewLine &
                                            "                MoisCL=@MoisCL," & System.Environment.NewLine &
                                            "                Observations=@Observations," & System.Environment.NewLine &
                                            "                DtValeur=@DtValeur," & System.Environment.NewLine &
                                            "                Statut=@Statut," & System.Environment.NewLine &
                                            "                BrutHT=@BrutHT," & System.Environment.NewLine &
                                            "                BrutTVA=@BrutTVA," & System.Environment.NewLine &
                                            "                BrutTTC=@BrutTTC," & System.Environment.NewLine &
                                            "                RemiseHT=@RemiseHT," & System.Environment.NewLine &
                                            "                RemiseTVA=@RemiseTVA," & System.Environment.NewLine &
                                            "                RemiseTTC=@RemiseTTC," & System.Environment.NewLine &
                                            "                NetHT=@NetHT," & System.Environment.NewLine &
                                            "                NetTVA=@NetTVA," & System.Environment.NewLine &
                                            "                NetTTC=@NetTTC," & System.Environment.NewLine &
                                            "                TotalPaye=@TotalPaye," & System.Environment.NewLine &
                                            "                ResteAPayer=@ResteAPayer," & System.Environment.NewLine &
                                            "                NbArticles=@NbArticles," & System.Environment.NewLine &
                                            "                NbPaiements=@NbPaiements," & System.Environment.NewLine &
                                            "                DerniereDatePaiement=@DerniereDatePaiement," & System.Environment.NewLine &
                                            "                DtRealisationPrestation=@DtRealisationPrestation," & System.Environment.NewLine &
                                            "                NumDetenteur=@NumDetenteur," & System.Environment.NewLine &
                                            "                CdBordereauATM=@CdBordereauATM," & System.Environment.NewLine &
                                            "                CdMuseTitre=@CdMuseTitre," & System.Environment.NewLine &
                                            "                AjustementSuiteTitre=@AjustementSuiteTitre," & System.Environment.NewLine &
                                            "                TauxRemise=@TauxRemise," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & "NumeroTiers=@NumeroTiers," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & "Destinataire1=@Destinataire1," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & "Destinataire2=@Destinataire2," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & "ComplAdresse=@ComplAdresse," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & "AdresseVoie=@AdresseVoie," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & "DistribSpeciale=@DistribSpeciale," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & "CPostal=@CPostal," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & "Commune=@Commune," & System.Environment.NewLine &
                                            "       " & vbTab & vbTab & vbTab & "Pays=@Pays," & System.Environment.NewLine &
                                            "                DiminutionHT=@DiminutionHT," & System.Environment.NewLine &
                                            "                DiminutionTVA=@DiminutionTVA," & System.Environment.NewLine &
                                            "                DiminutionTTC=@DiminutionTTC," & System.Environment.NewLine &
                                            "                TotalHT=@TotalHT," & System.Environment.NewLine &
                                            "                TotalTVA=@TotalTVA," & System.Environment.NewLine &
                                            "                TotalTTC=@TotalTTC" & System.Environment.NewLine &
                                            "            WHERE IdFacture=@IdFacture;" & System.Environment.NewLine &
                                            "" & System.Environment.NewLine &
                                            "     IF (@MODE='D')" & System.Environment.NewLine &
                                            "            DELETE FROM dbo.FAC_FACTURE" & System.Environment.NewLine &
                                            "            WHERE IdFacture = @IdFacture;" & System.Environment.NewLine &
                                            "" & System.Environment.NewLine &
                                            "END")

            ' Rewrites only the status, the amounts and the payment figures of one invoice,
            ' including the six reduction and total columns. Numbering, address and creation
            ' fields set by Action_FAC_FACTURE stay as they are. All 22 parameters are required,
            ' and NULL for any of the six Diminution or Total values fails against NOT NULL. An
            ' unknown @IdFacture updates nothing and raises no error.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_FACTURE_MajStatistiques" & System.Environment.NewLine &
                                            "       @IdFacture int," & System.Environment.NewLine &
                                            "       @Statut varchar(2)," & System.Environment.NewLine &
                                            "       @BrutHT decimal(8,2)," & System.Environment.NewLine &
                                            "       @BrutTVA decimal(8,2)," & System.Environment.NewLine &
                                            "       @BrutTTC decimal(8,2)," & System.Environment.NewLine &
                                            "       @RemiseHT decimal(8,2)," & System.Environment.NewLine &
                                            "       @RemiseTVA decimal(8,2)," & System.Environment.NewLine &
                                            "       @RemiseTTC decimal(8,2)," & System.Environment.NewLine &
                                            "       @NetHT decimal(8,2)," & System.Environment.NewLine &
                                            "       @NetTVA decimal(8,2)," & System.Environment.NewLine &
                                            "       @NetTTC decimal(8,2)," & System.Environment.NewLine &
                                            "       @TotalPaye decimal(8,2)," & System.Environment.NewLine &
                                            "       @ResteAPayer decimal(8,2)," & System.Environment.NewLine &
                                            "       @NbArticles int," & System.Environment.NewLine &
                                            "       @NbPaiements int," & System.Environment.NewLine &
                                            "       @DerniereDatePaiement datetime," & System.Environment.NewLine &
                                            "       @DiminutionHT decimal(8, 2)," & System.Environment.NewLine &
                                            "       @DiminutionTVA decimal(8, 2)," & System.Environment.NewLine &
                                            "       @DiminutionTTC decimal(8, 2)," & System.Environment.NewLine &
                                            "       @TotalHT decimal(8, 2)," & System.Environment.NewLine &
                                            "       @TotalTVA decimal(8, 2)," & System.Environment.NewLine &
                                            "       @TotalTTC decimal(8, 2)" & System.Environment.NewLine &
                                            "AS" & System.Environment.NewLine &
                                            "BEGIN" & System.Environment.NewLine &
                                            "" & System.Environment.NewLine &
                                            "     UPDATE dbo.FAC_FACTURE" & System.Environment.NewLine &
                                            "     SET Statut=@Statut," & System.Environment.NewLine &
                                            "         BrutHT=@BrutHT," & System.Environment.NewLine &
                                            "         BrutTVA=@BrutTVA," & System.Environment.NewLine &
                                            "         BrutTTC=@BrutTTC," & System.Environment.NewLine &
                                            "         RemiseHT=@RemiseHT," & System.Environment.NewLine &
                                            "         RemiseTVA=@RemiseTVA," & System.Environment.NewLine &
                                            "         RemiseTTC=@RemiseTTC," & System.Environment.NewLine &
                                            "         NetHT=@NetHT," & System.Environment.NewLine &
                                            "         NetTVA=@NetTVA," & System.Environment.NewLine &
                                            "         NetTTC=@NetTTC," & System.Environment.NewLine &
                                            "         TotalPaye=@TotalPaye," & System.Environment.NewLine &
                                            "         ResteAPayer=@ResteAPayer," & System.Environment.NewLine &
                                            "         NbArticles=@NbArticles," & System.Environment.NewLine &
                                            "         NbPaiements=@NbPaiements," & System.Environment.NewLine &
                                            "         DerniereDatePaiement=@DerniereDatePaiement," & System.Environment.NewLine &
                                            "         DiminutionHT=@DiminutionHT," & System.Environment.NewLine &
                                            "         DiminutionTVA=@DiminutionTVA," & System.Environment.NewLine &
                                            "         DiminutionTTC=@DiminutionTTC," & System.Environment.NewLine &
                                            "         TotalHT=@TotalHT," & System.Environment.NewLine &
                                            "         TotalTVA=@TotalTVA," & System.Environment.NewLine &
                                            "         TotalTTC=@TotalTTC" & System.Environment.NewLine &
                                            "     WHERE IdFacture=@IdFacture;" & System.Environment.NewLine &
                                            "" & System.Environment.NewLine &
                                            "END")

        End Sub

        ''' <summary>
        ''' Adds the sum of reductions to accounting titles and extends Action_FAC_MUSE_TITRE so
        ''' that it writes that sum.
        ''' </summary>
        Private Sub Maj_FAC_MUSE_TITRE()
            ' Unlike the invoice columns, this one gets no UPDATE and no ALTER COLUMN in this
            ' step. The extra arguments of EnqueueCreateColumn, including "0", are all that set it
            ' up for titles already present. The type is written "decimal (8, 2)" with a space,
            ' which SQL Server reads the same as decimal(8,2). That matches the @TotalDiminutions
            ' parameter below.
            EnqueueCreateColumn("dbo", "FAC_MUSE_TITRE", "TotalDiminutions", "decimal (8, 2)", False, False, "0")

            ' DtMaj is not a parameter: both 'I' and 'U' set it to the server's GETDATE(), so
            ' every write through this procedure refreshes it. @TotalDiminutions has no default,
            ' like every other parameter here, so all callers must now supply it. It is written on
            ' insert and on every update, so a caller passing NULL or 0 replaces the stored sum.
            ' The amount parameters differ in type: TotalHT and TotalTTC are decimal(8,2),
            ' ResteAPayer is decimal(15,2), and DiffMontantMuse is decimal(15,3). 'I' returns the
            ' key in @IdMuseTitre. 'U' and 'D' on an unknown key change no row, and any other
            ' @MODE does nothing.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_MUSE_TITRE" & System.Environment.NewLine &
                             "      @MODE char(1)," & System.Environment.NewLine &
                             "      @IdMuseTitre int OUTPUT," & System.Environment.NewLine &
                             "      @CdComptabilite varchar(3)," & System.Environment.NewLine &
                             "  " & vbTab & "  @TypeFacture char(1)," & System.Environment.NewLine &
                             "  " & vbTab & "  @Exercice char(4)," & System.Environment.NewLine &
                             "      @NumTitre int," & System.Environment.NewLine &
                             "      @DtTitre datetime," & System.Environment.NewLine &
                             "      @TotalHT decimal(8, 2)," & System.Environment.NewLine &
                             "      @TotalTTC decimal(8, 2)," & System.Environment.NewLine &
                             "      @ResteAPayer decimal(15, 2)," & System.Environment.NewLine &
                             "      @NiveauRelance varchar(2)," & System.Environment.NewLine &
                             "      @DtDerniereRelance datetime ," & System.Environment.NewLine &
                             "      @IndicateurSynchroMuse tinyint," & System.Environment.NewLine &
                             "      @DiffMontantMuse decimal(15, 3)," & System.Environment.NewLine &
                             "      @TitreRecent bit," & System.Environment.NewLine &
                             "      @PaiementValideService bit," & System.Environment.NewLine &
                             "      @COETAB varchar(5)," & System.Environment.NewLine &
                             "      @COCOMP varchar(2)," & System.Environment.NewLine &
                             "      @TYLIQU varchar(2)," & System.Environment.NewLine &
                             "      @EXERCI smallint ," & System.Environment.NewLine &
                             "      @JOLIQU varchar(2)," & System.Environment.NewLine &
                             "      @NULIQU int," & System.Environment.NewLine &
                             "      @NUBORD varchar(15)," & System.Environment.NewLine &
                             "      @DASAIS datetime ," & System.Environment.NewLine &
                             "      @NUPRMA int," & System.Environment.NewLine &
                             "      @NUMAND int," & System.Environment.NewLine &
                             "      @REMAND int," & System.Environment.NewLine &
                             "      @COBILA varchar(10)," & System.Environment.NewLine &
                             "      @NATIER varchar(1)," & System.Environment.NewLine &
                             "      @COTIER varchar(15)," & System.Environment.NewLine &
                             "      @ANREMA smallint," & System.Environment.NewLine &
                             "      @TYMARC varchar(1)," & System.Environment.NewLine &
                             "      @NUMARC int," & System.Environment.NewLine &
                             "      @NUFACT varchar(20)," & System.Environment.NewLine &
                             "      @DAFACT datetime ," & System.Environment.NewLine &
                             "      @MONTTC decimal(15, 3) ," & System.Environment.NewLine &
                             "      @CODEVI varchar(3)," & System.Environment.NewLine &
                             "      @TACHAN decimal(10, 6) ," & System.Environment.NewLine &
                             "      @MOTTEU decimal(14, 2) ," & System.Environment.NewLine &
                             "      @DAECHE datetime," & System.Environment.NewLine &
                             "      @ZOUTI1 varchar(20)," & System.Environment.NewLine &
                             "      @ZOUTI2 varchar(20)," & System.Environment.NewLine &
                             "      @ZOUTI3 varchar(20)," & System.Environment.NewLine &
                             "      @STLIQU varchar(3)," & System.Environment.NewLine &
                             "      @AVANCE varchar(1)," & System.Environment.NewLine &
                             "      @DENULI smallint," & System.Environment.NewLine &
                             "      @NOLIGN smallint," & System.Environment.NewLine &
                             "      @MOHTLI decimal(15, 3) ," & System.Environment.NewLine &
                             "      @MOTTLI decimal(15, 3) ," & System.Environment.NewLine &
                             "      @MORETE decimal(15, 3) ," & System.Environment.NewLine &
                             "      @ZOCOCH varchar(1)," & System.Environment.NewLine &
                             "      @CLLIQU varchar(13)," & System.Environment.NewLine &
                             "      @TYCOMM varchar(2)," & System.Environment.NewLine &
                             "      @NUCOMM int," & System.Environment.NewLine &
                             "      @REOPRE varchar(15)," & System.Environment.NewLine &
                             "      @NUTIPA smallint ," & System.Environment.NewLine &
                             "      @TYTIRE varchar(2)," & System.Environment.NewLine &
                             "      @ARFACT datetime ," & System.Environment.NewLine &
                             "      @COBUDG varchar(15)," & System.Environment.NewLine &
                             "      @NUPIVE int," & System.Environment.NewLine &
                             "      @COREPA varchar(1)," & System.Environment.NewLine &
                             "      @DESTIN varchar(40)," & System.Environment.NewLine &
                             "      @LIBEL1 varchar(80)," & System.Environment.NewLine &
                             "      @LIBEL2 varchar(80)," & System.Environment.NewLine &
                             "      @LIBEL3 varchar(80)," & System.Environment.NewLine &
                             "      @LIBEL4 varchar(80)," & System.Environment.NewLine &
                             "      @LIBEL5 varchar(80)," & System.Environment.NewLine &
                             "      @CHPAPR tinyint," & System.Environment.NewLine &
                             "      @COCOEX varchar(10)," & System.Environment.NewLine &
                             "      @PIREEX tinyint," & System.Environment.NewLine &
                             "      @PODEST tinyint," & System.Environment.NewLine &
                             "      @PRINTE tinyint," & System.Environment.NewLine &
                             "      @DASEFA datetime," & System.Environment.NewLine &
                             "      @OBSERV varchar(80)," & System.Environment.NewLine &
                             "      @DELAI1 smallint," & System.Environment.NewLine &
                             "      @LIINMO tinyint," & System.Environment.NewLine &
                             "      @NUMAIM int," & System.Environment.NewLine &
                             "      @LIVIRE varchar(40)," & System.Environment.NewLine &
                             "      @NUCHEP varchar(8)," & System.Environment.NewLine &
                             "      @RASOTI varchar(30)," & System.Environment.NewLine &
                             "      @ADTIE1 varchar(35)," & System.Environment.NewLine &
                             "      @ADTIE2 varchar(35)," & System.Environment.NewLine &
                             "      @ADTIE3 varchar(35)," & System.Environment.NewLine &
                             "      @ADTIE4 varchar(35)," & System.Environment.NewLine &
                             "      @ADTIE5 varchar(35)," & System.Environment.NewLine &
                             "      @COPOTI varchar(5)," & System.Environment.NewLine &
                             "      @VITIER varchar(25)," & System.Environment.NewLine &
                             "      @PATIER varchar(20)," & System.Environment.NewLine &
                             "      @TotalDiminutions decimal(8 ,2)" & System.Environment.NewLine &
                             "AS" & System.Environment.NewLine &
                             "BEGIN" & System.Environment.NewLine &
                             "     IF (@MODE='I')" & System.Environment.NewLine &
                             "            BEGIN" & System.Environment.NewLine &
                             "            INSERT INTO dbo.FAC_MUSE_TITRE" & System.Environment.NewLine &
                             "                   (CdComptabilite," & System.Environment.NewLine &
                             "  " & vbTab & "  " & vbTab & vbTab & vbTab & vbTab & "TypeFacture," & System.Environment.NewLine &
                             "  " & vbTab & "  " & vbTab & vbTab & vbTab & vbTab & "Exercice," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NumTitre," & System.Environment.NewLine &
                             "     " & vbTab & " " & vbTab & vbTab & vbTab & "DtTitre," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "TotalHT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "TotalTTC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "ResteAPayer," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NiveauRelance," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DtDerniereRelance," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "IndicateurSynchroMuse," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DiffMontantMuse," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "TitreRecent," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "PaiementValideService," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DtMaj," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "COETAB," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "COCOMP," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "TYLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "EXERCI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "JOLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NULIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUBORD," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DASAIS," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUPRMA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUMAND," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "REMAND," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "COBILA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NATIER," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "COTIER," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "ANREMA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "TYMARC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUMARC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUFACT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DAFACT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "MONTTC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "CODEVI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "TACHAN," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "MOTTEU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DAECHE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "ZOUTI1," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "ZOUTI2," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "ZOUTI3," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "STLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "AVANCE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DENULI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NOLIGN," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "MOHTLI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "MOTTLI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "MORETE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "ZOCOCH," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "CLLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "TYCOMM," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUCOMM," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "REOPRE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUTIPA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "TYTIRE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "ARFACT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "COBUDG," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUPIVE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "COREPA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DESTIN," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "LIBEL1," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "LIBEL2," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "LIBEL3," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "LIBEL4," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "LIBEL5," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "CHPAPR," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "COCOEX," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "PIREEX," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "PODEST," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "PRINTE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DASEFA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "OBSERV," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "DELAI1," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "LIINMO," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUMAIM," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "LIVIRE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "NUCHEP," & System.Environment.NewLine &
                             "                    RASOTI," & System.Environment.NewLine &
                             "                    ADTIE1," & System.Environment.NewLine &
                             "                    ADTIE2," & System.Environment.NewLine &
                             "                    ADTIE3," & System.Environment.NewLine &
                             "                    ADTIE4," & System.Environment.NewLine &
                             "                    ADTIE5," & System.Environment.NewLine &
                             "                    COPOTI," & System.Environment.NewLine &
                             "                    VITIER," & System.Environment.NewLine &
                             "                    PATIER," & System.Environment.NewLine &
                             "                    TotalDiminutions)" & System.Environment.NewLine &
                             "            VALUES" & System.Environment.NewLine &
                             "                   (@CdComptabilite," & System.Environment.NewLine &
                             "  " & vbTab & "  " & vbTab & vbTab & vbTab & vbTab & "@TypeFacture," & System.Environment.NewLine &
                             "  " & vbTab & "  " & vbTab & vbTab & vbTab & vbTab & "@Exercice," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NumTitre," & System.Environment.NewLine &
                             "     " & vbTab & " " & vbTab & vbTab & vbTab & "@DtTitre," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@TotalHT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@TotalTTC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@ResteAPayer," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NiveauRelance," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@DtDerniereRelance," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@IndicateurSynchroMuse," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@DiffMontantMuse," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@TitreRecent," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@PaiementValideService," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "GETDATE()," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@COETAB," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@COCOMP," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@TYLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@EXERCI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@JOLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NULIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUBORD," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@DASAIS," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUPRMA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUMAND," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@REMAND," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@COBILA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NATIER," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@COTIER," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@ANREMA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@TYMARC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUMARC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUFACT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@DAFACT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@MONTTC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@CODEVI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@TACHAN," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@MOTTEU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@DAECHE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@ZOUTI1," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@ZOUTI2," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@ZOUTI3," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@STLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@AVANCE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@DENULI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NOLIGN," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@MOHTLI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@MOTTLI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@MORETE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@ZOCOCH," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@CLLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@TYCOMM," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUCOMM," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@REOPRE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUTIPA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@TYTIRE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@ARFACT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@COBUDG," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUPIVE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@COREPA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@DESTIN," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@LIBEL1," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@LIBEL2," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@LIBEL3," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@LIBEL4," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@LIBEL5," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@CHPAPR," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@COCOEX," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@PIREEX," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@PODEST," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@PRINTE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@DASEFA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@OBSERV," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@DELAI1," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@LIINMO," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUMAIM," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@LIVIRE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & vbTab & "@NUCHEP," & System.Environment.NewLine &
                             "                    @RASOTI," & System.Environment.NewLine &
                             "                    @ADTIE1," & System.Environment.NewLine &
                             "                    @ADTIE2," & System.Environment.NewLine &
                             "                    @ADTIE3," & System.Environment.NewLine &
                             "                    @ADTIE4," & System.Environment.NewLine &
                             "                    @ADTIE5," & System.Environment.NewLine &
                             "                    @COPOTI," & System.Environment.NewLine &
                             "                    @VITIER," & System.Environment.NewLine &
                             "                    @PATIER," & System.Environment.NewLine &
                             "                    @TotalDiminutions);" & System.Environment.NewLine &
                             "            SET @IdMuseTitre = SCOPE_IDENTITY();" & System.Environment.NewLine &
                             "            END" & System.Environment.NewLine &
                             "" & System.Environment.NewLine &
                             "     IF (@MODE='U')" & System.Environment.NewLine &
                             "            UPDATE dbo.FAC_MUSE_TITRE" & System.Environment.NewLine &
                             "            SET CdComptabilite=@CdComptabilite," & System.Environment.NewLine &
                             "                TypeFacture=@TypeFacture," & System.Environment.NewLine &
                             "                Exercice=@Exercice," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NumTitre=@NumTitre," & System.Environment.NewLine &
                             "     " & vbTab & " " & vbTab & vbTab & "DtTitre=@DtTitre," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "TotalHT=@TotalHT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "TotalTTC=@TotalTTC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "ResteAPayer=@ResteAPayer," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NiveauRelance=@NiveauRelance," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DtDerniereRelance=@DtDerniereRelance," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "IndicateurSynchroMuse=@IndicateurSynchroMuse," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DiffMontantMuse=@DiffMontantMuse," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "TitreRecent=@TitreRecent," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "PaiementValideService=@PaiementValideService," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DtMaj=GETDATE()," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "COETAB=@COETAB," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "COCOMP=@COCOMP," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "TYLIQU=@TYLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "EXERCI=@EXERCI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "JOLIQU=@JOLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NULIQU=@NULIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUBORD=@NUBORD," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DASAIS=@DASAIS," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUPRMA=@NUPRMA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUMAND=@NUMAND," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "REMAND=@REMAND," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "COBILA=@COBILA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NATIER=@NATIER," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "COTIER=@COTIER," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "ANREMA=@ANREMA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "TYMARC=@TYMARC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUMARC=@NUMARC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUFACT=@NUFACT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DAFACT=@DAFACT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "MONTTC=@MONTTC," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "CODEVI=@CODEVI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "TACHAN=@TACHAN," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "MOTTEU=@MOTTEU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DAECHE=@DAECHE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "ZOUTI1=@ZOUTI1," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "ZOUTI2=@ZOUTI2," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "ZOUTI3=@ZOUTI3," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "STLIQU=@STLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "AVANCE=@AVANCE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DENULI=@DENULI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NOLIGN=@NOLIGN," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "MOHTLI=@MOHTLI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "MOTTLI=@MOTTLI," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "MORETE=@MORETE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "ZOCOCH=@ZOCOCH," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "CLLIQU=@CLLIQU," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "TYCOMM=@TYCOMM," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUCOMM=@NUCOMM," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "REOPRE=@REOPRE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUTIPA=@NUTIPA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "TYTIRE=@TYTIRE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "ARFACT=@ARFACT," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "COBUDG=@COBUDG," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUPIVE=@NUPIVE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "COREPA=@COREPA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DESTIN=@DESTIN," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "LIBEL1=@LIBEL1," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "LIBEL2=@LIBEL2," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "LIBEL3=@LIBEL3," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "LIBEL4=@LIBEL4," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "LIBEL5=@LIBEL5," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "CHPAPR=@CHPAPR," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "COCOEX=@COCOEX," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "PIREEX=@PIREEX," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "PODEST=@PODEST," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "PRINTE=@PRINTE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DASEFA=@DASEFA," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "OBSERV=@OBSERV," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "DELAI1=@DELAI1," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "LIINMO=@LIINMO," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUMAIM=@NUMAIM," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "LIVIRE=@LIVIRE," & System.Environment.NewLine &
                             "      " & vbTab & vbTab & vbTab & "NUCHEP=@NUCHEP," & System.Environment.NewLine &
                             "                RASOTI=@RASOTI," & System.Environment.NewLine &
                             "                ADTIE1=@ADTIE1," & System.Environment.NewLine &
                             "                ADTIE2=@ADTIE2," & System.Environment.NewLine &
                             "                ADTIE3=@ADTIE3," & System.Environment.NewLine &
                             "                ADTIE4=@ADTIE4," & System.Environment.NewLine &
                             "                ADTIE5=@ADTIE5," & System.Environment.NewLine &
                             "                COPOTI=@COPOTI," & System.Environment.NewLine &
                             "                VITIER=@VITIER," & System.Environment.NewLine &
                             "                PATIER=@PATIER," & System.Environment.NewLine &
                             "                TotalDiminutions=@TotalDiminutions" & System.Environment.NewLine &
                             "            WHERE IdMuseTitre=@IdMuseTitre;" & System.Environment.NewLine &
                             System.Environment.NewLine &
                             "     IF (@MODE='D')" & System.Environment.NewLine &
                             "            DELETE FROM dbo.FAC_MUSE_TITRE" & System.Environment.NewLine &
                             "            WHERE IdMuseTitre = @IdMuseTitre;" & System.Environment.NewLine &
                             System.Environment.NewLine &
                             "END")
        End Sub

    End Class

End Namespace
