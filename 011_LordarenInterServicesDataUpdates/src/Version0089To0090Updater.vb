Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Upgrade step that alters the MS_PRD sync procedure, creates MS_RIB, MS_TIE, MS_PVE and
    ''' MS_ENL with their procedures, then ties all five to dbo.REF_COMPTABILITE on CdComptabilite.
    ''' </summary>
    Friend NotInheritable Class Version0089To0090Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments: the worker, the checker and both version numbers are fixed in this
        ''' one base call, so every instance of this step is set up alike and a caller cannot aim it
        ''' at other versions. A new InterServicesDataChecker is built for each instance.
        ''' </summary>
        Public Sub New()
            ' The last two arguments are the schema versions this step moves between, 89 and 90.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 89, 90)
        End Sub

        ''' <summary>
        ''' Order matters only where a step needs an object from an earlier one. The MS_PRD change
        ''' and the four create steps come before the foreign keys, which need their tables. Among
        ''' the four create steps the order is free, since no constraint links MS_RIB, MS_TIE,
        ''' MS_PVE and MS_ENL to one another. Every CREATE fails if its object already exists, so
        ''' running the step again against a database that already has these objects stops at the
        ''' first of them.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Runs first, but it creates nothing, so none of the later steps depend on it.
            Maj_MS_PRD()

            ' Queues five statements in this order: the table, the COTIER index, the NUIBAN index,
            ' sp_Sync_MS_RIB and sp_get_MS_RIB_Pk. The procedures come after the table, so SQL
            ' Server checks their column names against MS_RIB when they are created. A column
            ' renamed in the table but not in a procedure then makes that CREATE PROCEDURE fail.
            ' MS_RIB is created before MS_TIE even though its key extends the MS_TIE key. No
            ' constraint needs MS_TIE to exist first.
            Create_MS_RIB()

            ' Queues four statements: the table, then sp_Sync_MS_TIE, sp_get_MS_TIE_Pk and
            ' sp_getcol_MS_TIE_AvecRemise. Each of them names only MS_TIE columns, so the three
            ' procedures depend on this table alone and not on MS_RIB queued just before. Unlike
            ' MS_RIB, no secondary index is created here.
            Create_MS_TIE()

            ' Queues three statements: the table, then sp_Sync_MS_PVE and sp_get_MS_PVE_Pk. MS_PVE
            ' stores NATIER and COTIER like MS_TIE, but none of these statements refers to MS_TIE.
            ' So this step does not depend on MS_TIE having been created first.
            Create_MS_PVE()

            ' Queues four statements: the table, sp_Sync_MS_ENL, sp_get_MS_ENL_Pk and
            ' sp_get_MS_ENL_Titre. After this call, 17 statements have been queued: 1 for MS_PRD,
            ' 5 for MS_RIB, 4 for MS_TIE, 3 for MS_PVE and 4 for MS_ENL. Only then are the five
            ' foreign keys queued, which brings the total to 22.
            Create_MS_ENL()

            ' The five foreign keys are queued after the MS_PRD change and the four create steps
            ' because each constraint needs its table to exist. All five reference
            ' dbo.REF_COMPTABILITE.IdComptabilite. That column must already exist, carry a primary
            ' key or unique constraint, and match CdComptabilite's varchar(3) in type and length,
            ' or the constraint is refused. Both actions are NO ACTION. So a REF_COMPTABILITE row
            ' cannot be deleted, nor its IdComptabilite changed, while any row in these tables
            ' still refers to it. From here on, every sync procedure also fails on a
            ' CdComptabilite that has no match there.
            EnqueueCreateForeignKey("muse.MS_ENL", "MS_ENL_fk", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")
            ' muse.MS_PRD is not created in this step, so it is the one table here that can
            ' already hold rows; the other four were just created empty. If the constraint is
            ' checked against existing data, an MS_PRD row whose CdComptabilite has no match in
            ' REF_COMPTABILITE makes this statement fail.
            EnqueueCreateForeignKey("muse.MS_PRD", "MS_PRD_fk", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")
            ' MS_PVE carries NATIER and COTIER but has no foreign key to MS_TIE; only
            ' CdComptabilite is constrained, so a row can name a third party absent from MS_TIE.
            EnqueueCreateForeignKey("muse.MS_PVE", "MS_PVE_fk", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")
            ' MS_RIB is tied only to the accounting reference, not to MS_TIE, even though its key
            ' begins with the full MS_TIE key.
            EnqueueCreateForeignKey("muse.MS_RIB", "MS_RIB_fk", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")
            ' With this last constraint, deleting a REF_COMPTABILITE row requires first removing
            ' its rows from all five tables.
            EnqueueCreateForeignKey("muse.MS_TIE", "MS_TIE_fk", "CdComptabilite", "dbo.REF_COMPTABILITE", "IdComptabilite", "NO ACTION", "NO ACTION")

        End Sub


#Region "Index de Production"
        ''' <summary>
        ''' Only the procedure is redefined; no column of muse.MS_PRD is added or changed in this
        ''' step.
        ''' </summary>
        Private Sub Maj_MS_PRD()

            ' ALTER fails unless muse.sp_Sync_MS_PRD already exists, so this step requires that
            ' procedure to be in place. Because muse.MS_PRD is not created here, it must already
            ' exist. SQL Server checks every column named in the INSERT against an existing table
            ' when the procedure is altered, so the table must already have all of them or this
            ' statement fails. ALTER keeps any permissions granted on the procedure, which
            ' dropping and recreating it would lose. None of the parameters has a default, so
            ' every caller must now pass all of them. A call that omits one, or still passes a
            ' parameter not listed here, is rejected before anything is inserted. The column list
            ' and the VALUES list pair up by position, so a new column has to go at the same place
            ' in both. The decimal(12, 3) parameters hold at most 999,999,999.999, and a larger
            ' value raises an arithmetic overflow.
            EnqueueWithInfo("ALTER PROCEDURE muse.sp_Sync_MS_PRD" & Environment.NewLine &
                "    @CdComptabilite varchar(3)," & Environment.NewLine &
                "    @COETAB varchar(5)," & Environment.NewLine &
                "    @COPROD varchar(15)," & Environment.NewLine &
                "    @DECOUR varchar(30)," & Environment.NewLine &
                "    @DELON1 varchar(50)," & Environment.NewLine &
                "    @DELON2 varchar(50)," & Environment.NewLine &
                "    @DELON3 varchar(50)," & Environment.NewLine &
                "    @TYPROD varchar(1)," & Environment.NewLine &
                "    @FASTAT varchar(4)," & Environment.NewLine &
                "    @FATARI varchar(4)," & Environment.NewLine &
                "    @COIMP varchar(2)," & Environment.NewLine &
                "    @GESTOC varchar(1)," & Environment.NewLine &
                "    @REMISA varchar(1)," & Environment.NewLine &
                "    @UNVENT varchar(4)," & Environment.NewLine &
                "    @DADEVE int," & Environment.NewLine &
                "    @PUDEVE decimal(12, 3)," & Environment.NewLine &
                "    @DALIUT int," & Environment.NewLine &
                "    @TA1MHT decimal(12, 3)," & Environment.NewLine &
                "    @TA1MTT decimal(12, 3)," & Environment.NewLine &
                "    @TA1DAD int," & Environment.NewLine &
                "    @TA2MHT decimal(12, 3)," & Environment.NewLine &
                "    @TA2MTT decimal(12, 3)," & Environment.NewLine &
                "    @TA2DAD int," & Environment.NewLine &
                "    @TA3MHT decimal(12, 3)," & Environment.NewLine &
                "    @TA3MTT decimal(12, 3)," & Environment.NewLine &
                "    @TA3DAD int," & Environment.NewLine &
                "    @NOIMPU int," & Environment.NewLine &
                "    @EXDEVA int," & Environment.NewLine &
                "    @EXFIVA int," & Environment.NewLine &
                "    @IMPLGA int," & Environment.NewLine &
                "    @COVALG varchar(1)," & Environment.NewLine &
                "    @PRPECU varchar(1)," & Environment.NewLine &
                "    @COSETV varchar(2)," & Environment.NewLine &
                "    @ANCOPM varchar(15)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                "	INSERT INTO muse.MS_PRD" & Environment.NewLine &
                "    	(CdComptabilite," & Environment.NewLine &
                "         COETAB," & Environment.NewLine &
                "         COPROD," & Environment.NewLine &
                "         DECOUR," & Environment.NewLine &
                "         DELON1," & Environment.NewLine &
                "         DELON2," & Environment.NewLine &
                "         DELON3," & Environment.NewLine &
                "         TYPROD," & Environment.NewLine &
                "         FASTAT," & Environment.NewLine &
                "         FATARI," & Environment.NewLine &
                "         COIMP," & Environment.NewLine &
                "         GESTOC," & Environment.NewLine &
                "         REMISA," & Environment.NewLine &
                "         UNVENT," & Environment.NewLine &
                "         DADEVE," & Environment.NewLine &
                "         PUDEVE," & Environment.NewLine &
                "         DALIUT," & Environment.NewLine &
                "         TA1MHT," & Environment.NewLine &
                "         TA1MTT," & Environment.NewLine &
                "         TA1DAD," & Environment.NewLine &
                "         TA2MHT," & Environment.NewLine &
                "         TA2MTT," & Environment.NewLine &
                "         TA2DAD," & Environment.NewLine &
                "         TA3MHT," & Environment.NewLine &
                "         TA3MTT," & Environment.NewLine &
                "         TA3DAD," & Environment.NewLine &
                "         NOIMPU," & Environment.NewLine &
                "         EXDEVA," & Environment.NewLine &
                "         EXFIVA," & Environment.NewLine &
                "         IMPLGA," & Environment.NewLine &
                "         COVALG," & Environment.NewLine &
                "         PRPECU," & Environment.NewLine &
                "         COSETV," & Environment.NewLine &
                "         ANCOPM)" & Environment.NewLine &
                "	VALUES" & Environment.NewLine &
                "    	(@CdComptabilite," & Environment.NewLine &
                "         @COETAB," & Environment.NewLine &
                "         @COPROD," & Environment.NewLine &
                "         @DECOUR," & Environment.NewLine &
                "         @DELON1," & Environment.NewLine &
                "         @DELON2," & Environment.NewLine &
                "         @DELON3," & Environment.NewLine &
                "         @TYPROD," & Environment.NewLine &
                "         @FASTAT," & Environment.NewLine &
                "         @FATARI," & Environment.NewLine &
                "         @COIMP," & Environment.NewLine &
                "         @GESTOC," & Environment.NewLine &
                "         @REMISA," & Environment.NewLine &
                "         @UNVENT," & Environment.NewLine &
                "         @DADEVE," & Environment.NewLine &
                "         @PUDEVE," & Environment.NewLine &
                "         @DALIUT," & Environment.NewLine &
                "         @TA1MHT," & Environment.NewLine &
                "         @TA1MTT," & Environment.NewLine &
                "         @TA1DAD," & Environment.NewLine &
                "         @TA2MHT," & Environment.NewLine &
                "         @TA2MTT," & Environment.NewLine &
                "         @TA2DAD," & Environment.NewLine &
                "         @TA3MHT," & Environment.NewLine &
                "         @TA3MTT," & Environment.NewLine &
                "         @TA3DAD," & Environment.NewLine &
                "         @NOIMPU," & Environment.NewLine &
                "         @EXDEVA," & Environment.NewLine &
                "         @EXFIVA," & Environment.NewLine &
                "         @IMPLGA," & Environment.NewLine &
                "         @COVALG," & Environment.NewLine &
                "         @PRPECU," & Environment.NewLine &
                "         @COSETV," & Environment.NewLine &
                "         @ANCOPM);" & Environment.NewLine & Environment.NewLine &
                "END")

        End Sub
#End Region


#Region "Tiers des relevés d'identité bancaire"
        ''' <summary>
        ''' Creates MS_RIB, then its two nonclustered indexes, its insert procedure and its full-key
        ''' lookup. The indexes follow the table directly, while it is still empty.
        ''' </summary>
        Private Sub Create_MS_RIB()
            ' The key is the MS_TIE key plus NUMRIB, so one COTIER under a given CdComptabilite,
            ' COETAB and NATIER can have several rows told apart by NUMRIB. No constraint links
            ' this table to MS_TIE. An MS_RIB row can therefore be inserted before, or without, a
            ' matching MS_TIE row. Every text column uses French_CI_AS, which ignores case but not
            ' accents, and equality on varchar also ignores trailing spaces. So the COTIER values
            ' 'ab1' and 'AB1 ' count as the same key, and the second insert is rejected, while
            ' 'e1' and 'é1' stay distinct.
            EnqueueWithInfo("CREATE TABLE [muse].[MS_RIB] (" & Environment.NewLine &
                    "  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COETAB] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NATIER] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COTIER] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUMRIB] int NOT NULL," & Environment.NewLine &
                    "  [STARIB] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COUTIL] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [MOPAIE] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DEPAIE] int NOT NULL," & Environment.NewLine &
                    "  [JOPAIE] int NOT NULL," & Environment.NewLine &
                    "  [COBANQ] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COGUIC] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [LIBANQ] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUCOMP] varchar(11) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [CLERIB] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [INCOMP] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COMMEN] varchar(60) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ZOCOCH] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DADEVA] int NOT NULL," & Environment.NewLine &
                    "  [DAFIVA] int NOT NULL," & Environment.NewLine &
                    "  [NUIBAN] varchar(34) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUMBIC] varchar(11) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUMAND] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DADEUT] int NOT NULL," & Environment.NewLine &
                    "  [TYDEPR] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COTYMA] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  CONSTRAINT [MS_RIB_pk] PRIMARY KEY CLUSTERED ([CdComptabilite], [COETAB], [NATIER], [COTIER], [NUMRIB])" & Environment.NewLine &
                    "    WITH (" & Environment.NewLine &
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                    ")" & Environment.NewLine &
                    "ON [PRIMARY]")

            ' COTIER is only the fourth column of the clustered key, so a search on COTIER alone
            ' cannot seek that key; this index gives such searches a seek. It is not unique: the
            ' same COTIER can appear under several CdComptabilite, COETAB, NATIER and NUMRIB
            ' values. Each entry also carries the clustered key columns, so a search here yields
            ' the full key of every match without reading the table. ONLINE = OFF locks the table
            ' while the index builds, which costs little here because the table was created empty
            ' just above. DROP_EXISTING = OFF makes the statement fail if an index with this name
            ' already exists.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [MS_RIB_idx] ON [muse].[MS_RIB]" & Environment.NewLine &
                        "  ([COTIER])" & Environment.NewLine &
                        "WITH (" & Environment.NewLine &
                        "  PAD_INDEX = OFF," & Environment.NewLine &
                        "  DROP_EXISTING = OFF," & Environment.NewLine &
                        "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                        "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                        "  ONLINE = OFF," & Environment.NewLine &
                        "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                        "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                        "ON [PRIMARY]")

            ' Not unique, so several rows may share a NUIBAN, and a lookup by NUIBAN can return
            ' more than one row. The French_CI_AS collation makes such a search ignore case, so
            ' 'ab12' finds 'AB12'.
            EnqueueWithInfo("CREATE NONCLUSTERED INDEX [MS_RIB_idx2] ON [muse].[MS_RIB]" & Environment.NewLine &
                        "  ([NUIBAN])" & Environment.NewLine &
                        "WITH (" & Environment.NewLine &
                        "  PAD_INDEX = OFF," & Environment.NewLine &
                        "  DROP_EXISTING = OFF," & Environment.NewLine &
                        "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                        "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                        "  ONLINE = OFF," & Environment.NewLine &
                        "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                        "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                        "ON [PRIMARY]")

            ' The body is a single INSERT and never updates. A second call with the same
            ' CdComptabilite, COETAB, NATIER, COTIER and NUMRIB violates MS_RIB_pk and raises an
            ' error, because the key is built with IGNORE_DUP_KEY = OFF, and the existing row
            ' stays as it was. Every column is NOT NULL, so a NULL in any parameter makes the
            ' insert fail. Each parameter length equals its column length. A longer string is cut
            ' to the declared length when bound to the parameter, so the insert itself never
            ' raises a truncation error. For example, a 40-character LIBANQ is stored as its first
            ' 30 characters. Widening a column therefore means widening the matching parameter
            ' here as well.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_Sync_MS_RIB" & Environment.NewLine &
                "    @CdComptabilite varchar(3)," & Environment.NewLine &
                "    @COETAB varchar(5)," & Environment.NewLine &
                "    @NATIER varchar(1)," & Environment.NewLine &
                "    @COTIER varchar(15)," & Environment.NewLine &
                "    @NUMRIB int," & Environment.NewLine &
                "    @STARIB varchar(1)," & Environment.NewLine &
                "    @COUTIL varchar(1)," & Environment.NewLine &
                "    @MOPAIE varchar(2)," & Environment.NewLine &
                "    @DEPAIE int," & Environment.NewLine &
                "    @JOPAIE int," & Environment.NewLine &
                "    @COBANQ varchar(5)," & Environment.NewLine &
                "    @COGUIC varchar(5)," & Environment.NewLine &
                "    @LIBANQ varchar(30)," & Environment.NewLine &
                "    @NUCOMP varchar(11)," & Environment.NewLine &
                "    @CLERIB varchar(2)," & Environment.NewLine &
                "    @INCOMP varchar(30)," & Environment.NewLine &
                "    @COMMEN varchar(60)," & Environment.NewLine &
                "    @ZOCOCH varchar(1)," & Environment.NewLine &
                "    @DADEVA int," & Environment.NewLine &
                "    @DAFIVA int," & Environment.NewLine &
                "    @NUIBAN varchar(34)," & Environment.NewLine &
                "    @NUMBIC varchar(11)," & Environment.NewLine &
                "    @NUMAND varchar(35)," & Environment.NewLine &
                "    @DADEUT int," & Environment.NewLine &
                "    @TYDEPR varchar(1)," & Environment.NewLine &
                "    @COTYMA varchar(30)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "	INSERT INTO muse.MS_RIB" & Environment.NewLine &
                "    	(CdComptabilite," & Environment.NewLine &
                "         COETAB," & Environment.NewLine &
                "         NATIER," & Environment.NewLine &
                "         COTIER," & Environment.NewLine &
                "         NUMRIB," & Environment.NewLine &
                "         STARIB," & Environment.NewLine &
                "         COUTIL," & Environment.NewLine &
                "         MOPAIE," & Environment.NewLine &
                "         DEPAIE," & Environment.NewLine &
                "         JOPAIE," & Environment.NewLine &
                "         COBANQ," & Environment.NewLine &
                "         COGUIC," & Environment.NewLine &
                "         LIBANQ," & Environment.NewLine &
                "         NUCOMP," & Environment.NewLine &
                "         CLERIB," & Environment.NewLine &
                "         INCOMP," & Environment.NewLine &
                "         COMMEN," & Environment.NewLine &
                "         ZOCOCH," & Environment.NewLine &
                "         DADEVA," & Environment.NewLine &
                "         DAFIVA," & Environment.NewLine &
                "         NUIBAN," & Environment.NewLine &
                "         NUMBIC," & Environment.NewLine &
                "         NUMAND," & Environment.NewLine &
                "         DADEUT," & Environment.NewLine &
                "         TYDEPR," & Environment.NewLine &
                "         COTYMA)" & Environment.NewLine &
                "   	VALUES" & Environment.NewLine &
                "    	(@CdComptabilite," & Environment.NewLine &
                "         @COETAB," & Environment.NewLine &
                "         @NATIER," & Environment.NewLine &
                "         @COTIER," & Environment.NewLine &
                "         @NUMRIB," & Environment.NewLine &
                "         @STARIB," & Environment.NewLine &
                "         @COUTIL," & Environment.NewLine &
                "         @MOPAIE," & Environment.NewLine &
                "         @DEPAIE," & Environment.NewLine &
                "         @JOPAIE," & Environment.NewLine &
                "         @COBANQ," & Environment.NewLine &
                "         @COGUIC," & Environment.NewLine &
                "         @LIBANQ," & Environment.NewLine &
                "         @NUCOMP," & Environment.NewLine &
                "         @CLERIB," & Environment.NewLine &
                "         @INCOMP," & Environment.NewLine &
                "         @COMMEN," & Environment.NewLine &
                "         @ZOCOCH," & Environment.NewLine &
                "         @DADEVA," & Environment.NewLine &
                "         @DAFIVA," & Environment.NewLine &
                "         @NUIBAN," & Environment.NewLine &
                "         @NUMBIC," & Environment.NewLine &
                "         @NUMAND," & Environment.NewLine &
                "         @DADEUT," & Environment.NewLine &
                "         @TYDEPR," & Environment.NewLine &
                "         @COTYMA);" & Environment.NewLine & Environment.NewLine &
                "END")

            ' The WHERE covers every column of MS_RIB_pk, so the result is one row or none, found
            ' with a single seek on the clustered key. SELECT * returns columns in table order, so
            ' a column added to MS_RIB later changes the result shape and shifts any reader that
            ' reads by position.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_RIB_Pk" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)," & Environment.NewLine &
                    "       @COETAB varchar(5)," & Environment.NewLine &
                    "       @NATIER varchar(1)," & Environment.NewLine &
                    "       @COTIER varchar(15)," & Environment.NewLine &
                    "       @NUMRIB int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT * FROM muse.MS_RIB" & Environment.NewLine &
                    "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (NATIER=@NATIER) AND (COTIER=@COTIER) AND (NUMRIB=@NUMRIB));" & Environment.NewLine &
                    "END")

        End Sub
#End Region


#Region "Tiers des tiers"
        ''' <summary>
        ''' Creates MS_TIE with an insert procedure, a full-key lookup and a per-CdComptabilite
        ''' query on TARECL.
        ''' </summary>
        Private Sub Create_MS_TIE()
            ' The key is CdComptabilite, COETAB, NATIER and COTIER, so the same COTIER can exist
            ' once under each NATIER value. TARECL is decimal(5, 2), giving a range of -999.99 to
            ' 999.99. A value of 1000 overflows, and 12.5 is stored as 12.50. The clustered key is
            ' the only index. A search that does not start with CdComptabilite, or with a leading
            ' run of the key columns, reads the whole table.
            EnqueueWithInfo("CREATE TABLE muse.MS_TIE (" & Environment.NewLine &
                    "  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COETAB] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NATIER] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COTIER] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TYTIE1] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TIREGR] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [RASOCI] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [MODIRE] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [EXRETE] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE1] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE2] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE3] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE4] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE5] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COPOST] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [VITIER] varchar(25) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [PATIER] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TELEPH] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TELECO] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TELEXT] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUSIRN] varchar(9) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUSIRT] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [UNINSE] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADPAT1] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADPAT2] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADPAT3] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADPAT4] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADPAT5] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COPOPA] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [VIPAIE] varchar(25) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TYTIE2] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COCODE] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COREGU] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COREG1] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [LIUTIL] int NOT NULL," & Environment.NewLine &
                    "  [DEUTIL] int NOT NULL," & Environment.NewLine &
                    "  [TERELA] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [EDRELE] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [REGTVA] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [VALZU1] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [VALZU2] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [VALZU3] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DADERE] int NOT NULL," & Environment.NewLine &
                    "  [DAPRRE] int NOT NULL," & Environment.NewLine &
                    "  [COCLIE] varchar(60) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COCORV] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COCORE] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COCODR] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COCORC] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [FASTCL] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [FATACL] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TARECL] decimal(5, 2) NOT NULL," & Environment.NewLine &
                    "  [FACTTC] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [FAMTVA] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [CLINEX] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [INTERL] varchar(40) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NORRIB] int NOT NULL," & Environment.NewLine &
                    "  [DENURI] int NOT NULL," & Environment.NewLine &
                    "  [NURIDE] int NOT NULL," & Environment.NewLine &
                    "  [DEEDFA] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [RASOLO] varchar(120) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUTVIN] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUMNIR] varchar(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TIHOUE] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TINOCO] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DACREA] int NOT NULL," & Environment.NewLine &
                    "  [HECREA] int NOT NULL," & Environment.NewLine &
                    "  [ANCOTI] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TIMAIL] varchar(100) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  CONSTRAINT [MS_TIE_pk] PRIMARY KEY CLUSTERED ([CdComptabilite], [COETAB], [NATIER], [COTIER])" & Environment.NewLine &
                    "    WITH (" & Environment.NewLine &
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                    ")" & Environment.NewLine &
                    "ON [PRIMARY]")

            ' As with the other sync procedures, the body is one INSERT with no defaults and no
            ' update path. Every parameter is required, a repeated four-column key raises a
            ' MS_TIE_pk violation, and a NULL anywhere makes the insert fail. Strings longer than
            ' their parameter are cut on binding: for example, only the first 100 characters of
            ' TIMAIL and the first 120 of RASOLO are kept. The column list and the VALUES list
            ' must stay in the same order, since they pair by position.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_Sync_MS_TIE" & Environment.NewLine &
                    "    @CdComptabilite varchar(3)," & Environment.NewLine &
                    "    @COETAB varchar(5)," & Environment.NewLine &
                    "    @NATIER varchar(1)," & Environment.NewLine &
                    "    @COTIER varchar(15)," & Environment.NewLine &
                    "    @TYTIE1 varchar(1)," & Environment.NewLine &
                    "    @TIREGR varchar(15)," & Environment.NewLine &
                    "    @RASOCI varchar(30)," & Environment.NewLine &
                    "    @MODIRE varchar(30)," & Environment.NewLine &
                    "    @EXRETE varchar(1)," & Environment.NewLine &
                    "    @ADTIE1 varchar(35)," & Environment.NewLine &
                    "    @ADTIE2 varchar(35)," & Environment.NewLine &
                    "    @ADTIE3 varchar(35)," & Environment.NewLine &
                    "    @ADTIE4 varchar(35)," & Environment.NewLine &
                    "    @ADTIE5 varchar(35)," & Environment.NewLine &
                    "    @COPOST varchar(5)," & Environment.NewLine &
                    "    @VITIER varchar(25)," & Environment.NewLine &
                    "    @PATIER varchar(20)," & Environment.NewLine &
                    "    @TELEPH varchar(20)," & Environment.NewLine &
                    "    @TELECO varchar(20)," & Environment.NewLine &
                    "    @TELEXT varchar(15)," & Environment.NewLine &
                    "    @NUSIRN varchar(9)," & Environment.NewLine &
                    "    @NUSIRT varchar(5)," & Environment.NewLine &
                    "    @UNINSE varchar(4)," & Environment.NewLine &
                    "    @ADPAT1 varchar(35)," & Environment.NewLine &
                    "    @ADPAT2 varchar(35)," & Environment.NewLine &
                    "    @ADPAT3 varchar(35)," & Environment.NewLine &
                    "    @ADPAT4 varchar(35)," & Environment.NewLine &
                    "    @ADPAT5 varchar(35)," & Environment.NewLine &
                    "    @COPOPA varchar(5)," & Environment.NewLine &
                    "    @VIPAIE varchar(25)," & Environment.NewLine &
                    "    @TYTIE2 varchar(1)," & Environment.NewLine &
                    "    @COCODE varchar(10)," & Environment.NewLine &
                    "    @COREGU varchar(10)," & Environment.NewLine &
                    "    @COREG1 varchar(10)," & Environment.NewLine &
                    "    @LIUTIL int," & Environment.NewLine &
                    "    @DEUTIL int," & Environment.NewLine &
                    "    @TERELA varchar(5)," & Environment.NewLine &
                    "    @EDRELE varchar(1)," & Environment.NewLine &
                    "    @REGTVA varchar(30)," & Environment.NewLine &
                    "    @VALZU1 varchar(20)," & Environment.NewLine &
                    "    @VALZU2 varchar(20)," & Environment.NewLine &
                    "    @VALZU3 varchar(20)," & Environment.NewLine &
                    "    @DADERE int," & Environment.NewLine &
                    "    @DAPRRE int," & Environment.NewLine &
                    "    @COCLIE varchar(60)," & Environment.NewLine &
                    "    @COCORV varchar(10)," & Environment.NewLine &
                    "    @COCORE varchar(10)," & Environment.NewLine &
                    "    @COCODR varchar(10)," & Environment.NewLine &
                    "    @COCORC varchar(10)," & Environment.NewLine &
                    "    @FASTCL varchar(4)," & Environment.NewLine &
                    "    @FATACL varchar(4)," & Environment.NewLine &
                    "    @TARECL decimal(5, 2)," & Environment.NewLine &
                    "    @FACTTC varchar(1)," & Environment.NewLine &
                    "    @FAMTVA varchar(1)," & Environment.NewLine &
                    "    @CLINEX varchar(1)," & Environment.NewLine &
                    "    @INTERL varchar(40)," & Environment.NewLine &
                    "    @NORRIB int," & Environment.NewLine &
                    "    @DENURI int," & Environment.NewLine &
                    "    @NURIDE int," & Environment.NewLine &
                    "    @DEEDFA varchar(3)," & Environment.NewLine &
                    "    @RASOLO varchar(120)," & Environment.NewLine &
                    "    @NUTVIN varchar(20)," & Environment.NewLine &
                    "    @NUMNIR varchar(13)," & Environment.NewLine &
                    "    @TIHOUE varchar(1)," & Environment.NewLine &
                    "    @TINOCO varchar(1)," & Environment.NewLine &
                    "    @DACREA int," & Environment.NewLine &
                    "    @HECREA int," & Environment.NewLine &
                    "    @ANCOTI varchar(15)," & Environment.NewLine &
                    "    @TIMAIL varchar(100)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine & Environment.NewLine &
                    "	INSERT INTO muse.MS_TIE" & Environment.NewLine &
                    "    	(CdComptabilite," & Environment.NewLine &
                    "         COETAB," & Environment.NewLine &
                    "         NATIER," & Environment.NewLine &
                    "         COTIER," & Environment.NewLine &
                    "         TYTIE1," & Environment.NewLine &
                    "         TIREGR," & Environment.NewLine &
                    "         RASOCI," & Environment.NewLine &
                    "         MODIRE," & Environment.NewLine &
                    "         EXRETE," & Environment.NewLine &
                    "         ADTIE1," & Environment.NewLine &
                    "         ADTIE2," & Environment.NewLine &
                    "         ADTIE3," & Environment.NewLine &
                    "         ADTIE4," & Environment.NewLine &
                    "         ADTIE5," & Environment.NewLine &
                    "         COPOST," & Environment.NewLine &
                    "         VITIER," & Environment.NewLine &
                    "         PATIER," & Environment.NewLine &
                    "         TELEPH," & Environment.NewLine &
                    "         TELECO," & Environment.NewLine &
                    "         TELEXT," & Environment.NewLine &
                    "         NUSIRN," & Environment.NewLine &
                    "         NUSIRT," & Environment.NewLine &
                    "         UNINSE," & Environment.NewLine &
                    "         ADPAT1," & Environment.NewLine &
                    "         ADPAT2," & Environment.NewLine &
                    "         ADPAT3," & Environment.NewLine &
                    "         ADPAT4," & Environment.NewLine &
                    "         ADPAT5," & Environment.NewLine &
                    "         COPOPA," & Environment.NewLine &
                    "         VIPAIE," & Environment.NewLine &
                    "         TYTIE2," & Environment.NewLine &
                    "         COCODE," & Environment.NewLine &
                    "         COREGU," & Environment.NewLine &
                    "         COREG1," & Environment.NewLine &
                    "         LIUTIL," & Environment.NewLine &
                    "         DEUTIL," & Environment.NewLine &
                    "         TERELA," & Environment.NewLine &
                    "         EDRELE," & Environment.NewLine &
                    "         REGTVA," & Environment.NewLine &
                    "         VALZU1," & Environment.NewLine &
                    "         VALZU2," & Environment.NewLine &
                    "         VALZU3," & Environment.NewLine &
                    "         DADERE," & Environment.NewLine &
                    "         DAPRRE," & Environment.NewLine &
                    "         COCLIE," & Environment.NewLine &
                    "         COCORV," & Environment.NewLine &
                    "         COCORE," & Environment.NewLine &
                    "         COCODR," & Environment.NewLine &
                    "         COCORC," & Environment.NewLine &
                    "         FASTCL," & Environment.NewLine &
                    "         FATACL," & Environment.NewLine &
                    "         TARECL," & Environment.NewLine &
                    "         FACTTC," & Environment.NewLine &
                    "         FAMTVA," & Environment.NewLine &
                    "         CLINEX," & Environment.NewLine &
                    "         INTERL," & Environment.NewLine &
                    "         NORRIB," & Environment.NewLine &
                    "         DENURI," & Environment.NewLine &
                    "         NURIDE," & Environment.NewLine &
                    "         DEEDFA," & Environment.NewLine &
                    "         RASOLO," & Environment.NewLine &
                    "         NUTVIN," & Environment.NewLine &
                    "         NUMNIR," & Environment.NewLine &
                    "         TIHOUE," & Environment.NewLine &
                    "         TINOCO," & Environment.NewLine &
                    "         DACREA," & Environment.NewLine &
                    "         HECREA," & Environment.NewLine &
                    "         ANCOTI," & Environment.NewLine &
                    "         TIMAIL)" & Environment.NewLine &
                    "   	VALUES" & Environment.NewLine &
                    "    	(@CdComptabilite," & Environment.NewLine &
                    "         @COETAB," & Environment.NewLine &
                    "         @NATIER," & Environment.NewLine &
                    "         @COTIER," & Environment.NewLine &
                    "         @TYTIE1," & Environment.NewLine &
                    "         @TIREGR," & Environment.NewLine &
                    "         @RASOCI," & Environment.NewLine &
                    "         @MODIRE," & Environment.NewLine &
                    "         @EXRETE," & Environment.NewLine &
                    "         @ADTIE1," & Environment.NewLine &
                    "         @ADTIE2," & Environment.NewLine &
                    "         @ADTIE3," & Environment.NewLine &
                    "         @ADTIE4," & Environment.NewLine &
                    "         @ADTIE5," & Environment.NewLine &
                    "         @COPOST," & Environment.NewLine &
                    "         @VITIER," & Environment.NewLine &
                    "         @PATIER," & Environment.NewLine &
                    "         @TELEPH," & Environment.NewLine &
                    "         @TELECO," & Environment.NewLine &
                    "         @TELEXT," & Environment.NewLine &
                    "         @NUSIRN," & Environment.NewLine &
                    "         @NUSIRT," & Environment.NewLine &
                    "         @UNINSE," & Environment.NewLine &
                    "         @ADPAT1," & Environment.NewLine &
                    "         @ADPAT2," & Environment.NewLine &
                    "         @ADPAT3," & Environment.NewLine &
                    "         @ADPAT4," & Environment.NewLine &
                    "         @ADPAT5," & Environment.NewLine &
                    "         @COPOPA," & Environment.NewLine &
                    "         @VIPAIE," & Environment.NewLine &
                    "         @TYTIE2," & Environment.NewLine &
                    "         @COCODE," & Environment.NewLine &
                    "         @COREGU," & Environment.NewLine &
                    "         @COREG1," & Environment.NewLine &
                    "         @LIUTIL," & Environment.NewLine &
                    "         @DEUTIL," & Environment.NewLine &
                    "         @TERELA," & Environment.NewLine &
                    "         @EDRELE," & Environment.NewLine &
                    "         @REGTVA," & Environment.NewLine &
                    "         @VALZU1," & Environment.NewLine &
                    "         @VALZU2," & Environment.NewLine &
                    "         @VALZU3," & Environment.NewLine &
                    "         @DADERE," & Environment.NewLine &
                    "         @DAPRRE," & Environment.NewLine &
                    "         @COCLIE," & Environment.NewLine &
                    "         @COCORV," & Environment.NewLine &
                    "         @COCORE," & Environment.NewLine &
                    "         @COCODR," & Environment.NewLine &
                    "         @COCORC," & Environment.NewLine &
                    "         @FASTCL," & Environment.NewLine &
                    "         @FATACL," & Environment.NewLine &
                    "         @TARECL," & Environment.NewLine &
                    "         @FACTTC," & Environment.NewLine &
                    "         @FAMTVA," & Environment.NewLine &
                    "         @CLINEX," & Environment.NewLine &
                    "         @INTERL," & Environment.NewLine &
                    "         @NORRIB," & Environment.NewLine &
                    "         @DENURI," & Environment.NewLine &
                    "         @NURIDE," & Environment.NewLine &
                    "         @DEEDFA," & Environment.NewLine &
                    "         @RASOLO," & Environment.NewLine &
                    "         @NUTVIN," & Environment.NewLine &
                    "         @NUMNIR," & Environment.NewLine &
                    "         @TIHOUE," & Environment.NewLine &
                    "         @TINOCO," & Environment.NewLine &
                    "         @DACREA," & Environment.NewLine &
                    "         @HECREA," & Environment.NewLine &
                    "         @ANCOTI," & Environment.NewLine &
                    "         @TIMAIL);" & Environment.NewLine & Environment.NewLine &
                    "END")

            ' All four key columns are in the WHERE, so at most one row comes back. An empty
            ' result means the third party is absent for that CdComptabilite, COETAB and NATIER,
            ' even if the same COTIER exists under another NATIER.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_TIE_Pk" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)," & Environment.NewLine &
                    "       @COETAB varchar(5)," & Environment.NewLine &
                    "       @NATIER varchar(1)," & Environment.NewLine &
                    "       @COTIER varchar(15)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT * FROM muse.MS_TIE" & Environment.NewLine &
                    "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (NATIER=@NATIER) AND (COTIER=@COTIER));" & Environment.NewLine &
                    "END")

            ' Returns every MS_TIE row of one CdComptabilite whose TARECL is not zero, negative
            ' values included; rows at 0.00 are left out. Only CdComptabilite, the first column of
            ' the clustered key, narrows the search. All rows for that code are read and TARECL is
            ' tested on each, since TARECL has no index. With no ORDER BY, the row order is not
            ' guaranteed.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_getcol_MS_TIE_AvecRemise" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT * FROM muse.MS_TIE" & Environment.NewLine &
                    "     WHERE ((CdComptabilite=@CdComptabilite) AND (TARECL<>0));" & Environment.NewLine &
                    "END")

        End Sub
#End Region


#Region "Pièces d'engagement ventes"
        ''' <summary>
        ''' Creates MS_PVE with an insert procedure and a full-key lookup; the clustered key is its
        ''' only index.
        ''' </summary>
        Private Sub Create_MS_PVE()
            ' The six-column key means NUPIEC only has to be unique within one combination of
            ' CdComptabilite, COETAB, COCOMP, EXERCI and COJOUR, not across the table. The decimal
            ' columns bound what can be stored. TAREMI, decimal(4, 2), holds at most 99.99, so
            ' 100.00 overflows. TACHAN, decimal(10, 6), holds up to 9999.999999. MOHTDE, MOTVDE,
            ' MOTTDE and MOACCO, decimal(15, 3), hold up to 999,999,999,999.999. MOTTEU and
            ' CUMOAV, decimal(14, 2), hold up to 999,999,999,999.99. The row has its own RASOTI,
            ' ADTIE1 to ADTIE5, COPOTI, VITIER and PATIER, and nothing in this schema keeps them
            ' in step with MS_TIE.
            EnqueueWithInfo("CREATE TABLE muse.MS_PVE (" & Environment.NewLine &
                    "  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COETAB] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COCOMP] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [EXERCI] int NOT NULL," & Environment.NewLine &
                    "  [COJOUR] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUPIEC] int NOT NULL," & Environment.NewLine &
                    "  [DAPIEC] int NOT NULL," & Environment.NewLine &
                    "  [DA1ESA] int NOT NULL," & Environment.NewLine &
                    "  [TYPIEC] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [CACOCH] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [JOINIT] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUFAIN] int NOT NULL," & Environment.NewLine &
                    "  [NUFARE] int NOT NULL," & Environment.NewLine &
                    "  [NUMEOR] int NOT NULL," & Environment.NewLine &
                    "  [NUORIN] int NOT NULL," & Environment.NewLine &
                    "  [NUBOJO] int NOT NULL," & Environment.NewLine &
                    "  [NATIER] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COTIER] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [RITIER] int NOT NULL," & Environment.NewLine &
                    "  [TAREMI] decimal(4, 2) NOT NULL," & Environment.NewLine &
                    "  [MOPAIE] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ECHEAN] int NOT NULL," & Environment.NewLine &
                    "  [DAECHE] int NOT NULL," & Environment.NewLine &
                    "  [CODTVA] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [INEXT] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NOINTE] varchar(40) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [FACTTC] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COIMPU] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COPRES] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [MOHTDE] decimal(15, 3) NOT NULL," & Environment.NewLine &
                    "  [MOTVDE] decimal(15, 3) NOT NULL," & Environment.NewLine &
                    "  [MOTTDE] decimal(15, 3) NOT NULL," & Environment.NewLine &
                    "  [CODEVI] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TACHAN] decimal(10, 6) NOT NULL," & Environment.NewLine &
                    "  [MOTTEU] decimal(14, 2) NOT NULL," & Environment.NewLine &
                    "  [NUDOSS] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DENULI] int NOT NULL," & Environment.NewLine &
                    "  [NOLIGN] int NOT NULL," & Environment.NewLine &
                    "  [FREQUE] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DADEPA] int NOT NULL," & Environment.NewLine &
                    "  [NOFACT] int NOT NULL," & Environment.NewLine &
                    "  [RECOND] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [AVANCE] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [INUTIL] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [RESTOC] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [CUMOAV] decimal(14, 2) NOT NULL," & Environment.NewLine &
                    "  [PIEDIT] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [MOACCO] decimal(15, 3) NOT NULL," & Environment.NewLine &
                    "  [COREAC] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [CORETE] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DESTIN] varchar(40) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [LEACCO] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUABOR] int NOT NULL," & Environment.NewLine &
                    "  [OBJET1] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [OBJET2] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [OBJET3] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [OBJET4] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [OBJET5] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [PIREEX] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [PODEST] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [PRAREC] int NOT NULL," & Environment.NewLine &
                    "  [COCOEX] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [PECSTE] int NOT NULL," & Environment.NewLine &
                    "  [DADEPR] int NOT NULL," & Environment.NewLine &
                    "  [DAFIPR] int NOT NULL," & Environment.NewLine &
                    "  [ACCONT] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [PECDLG] int NOT NULL," & Environment.NewLine &
                    "  [NUCHEP] varchar(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [RASOTI] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE1] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE2] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE3] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE4] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE5] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COPOTI] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [VITIER] varchar(25) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [PATIER] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUMBAF] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  CONSTRAINT [MS_PVE_pk] PRIMARY KEY CLUSTERED ([CdComptabilite], [COETAB], [COCOMP], [EXERCI], [COJOUR], [NUPIEC])" & Environment.NewLine &
                    "    WITH (" & Environment.NewLine &
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                    ")" & Environment.NewLine &
                    "ON [PRIMARY]")

            ' The body is a single INSERT; a row whose six key values already exist is rejected
            ' with a MS_PVE_pk violation, not overwritten. TAREMI is bound as decimal(4, 2), so a
            ' value of 100 fails the call before any row is written. TACHAN keeps six decimals, so
            ' a rate such as 1.0850000 arrives as 1.085000. Any NULL argument fails the insert,
            ' because every column is NOT NULL.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_Sync_MS_PVE" & Environment.NewLine &
                    "    @CdComptabilite varchar(3)," & Environment.NewLine &
                    "    @COETAB varchar(5)," & Environment.NewLine &
                    "    @COCOMP varchar(2)," & Environment.NewLine &
                    "    @EXERCI int," & Environment.NewLine &
                    "    @COJOUR varchar(2)," & Environment.NewLine &
                    "    @NUPIEC int," & Environment.NewLine &
                    "    @DAPIEC int," & Environment.NewLine &
                    "    @DA1ESA int," & Environment.NewLine &
                    "    @TYPIEC varchar(2)," & Environment.NewLine &
                    "    @CACOCH varchar(1)," & Environment.NewLine &
                    "    @JOINIT varchar(2)," & Environment.NewLine &
                    "    @NUFAIN int," & Environment.NewLine &
                    "    @NUFARE int," & Environment.NewLine &
                    "    @NUMEOR int," & Environment.NewLine &
                    "    @NUORIN int," & Environment.NewLine &
                    "    @NUBOJO int," & Environment.NewLine &
                    "    @NATIER varchar(1)," & Environment.NewLine &
                    "    @COTIER varchar(15)," & Environment.NewLine &
                    "    @RITIER int," & Environment.NewLine &
                    "    @TAREMI decimal(4, 2)," & Environment.NewLine &
                    "    @MOPAIE varchar(2)," & Environment.NewLine &
                    "    @ECHEAN int," & Environment.NewLine &
                    "    @DAECHE int," & Environment.NewLine &
                    "    @CODTVA varchar(1)," & Environment.NewLine &
                    "    @INEXT varchar(1)," & Environment.NewLine &
                    "    @NOINTE varchar(40)," & Environment.NewLine &
                    "    @FACTTC varchar(1)," & Environment.NewLine &
                    "    @COIMPU varchar(10)," & Environment.NewLine &
                    "    @COPRES varchar(4)," & Environment.NewLine &
                    "    @MOHTDE decimal(15, 3)," & Environment.NewLine &
                    "    @MOTVDE decimal(15, 3)," & Environment.NewLine &
                    "    @MOTTDE decimal(15, 3)," & Environment.NewLine &
                    "    @CODEVI varchar(3)," & Environment.NewLine &
                    "    @TACHAN decimal(10, 6)," & Environment.NewLine &
                    "    @MOTTEU decimal(14, 2)," & Environment.NewLine &
                    "    @NUDOSS varchar(15)," & Environment.NewLine &
                    "    @DENULI int," & Environment.NewLine &
                    "    @NOLIGN int," & Environment.NewLine &
                    "    @FREQUE varchar(1)," & Environment.NewLine &
                    "    @DADEPA int," & Environment.NewLine &
                    "    @NOFACT int," & Environment.NewLine &
                    "    @RECOND varchar(1)," & Environment.NewLine &
                    "    @AVANCE varchar(1)," & Environment.NewLine &
                    "    @INUTIL varchar(4)," & Environment.NewLine &
                    "    @RESTOC varchar(1)," & Environment.NewLine &
                    "    @CUMOAV decimal(14, 2)," & Environment.NewLine &
                    "    @PIEDIT varchar(1)," & Environment.NewLine &
                    "    @MOACCO decimal(15, 3)," & Environment.NewLine &
                    "    @COREAC varchar(2)," & Environment.NewLine &
                    "    @CORETE varchar(10)," & Environment.NewLine &
                    "    @DESTIN varchar(40)," & Environment.NewLine &
                    "    @LEACCO varchar(20)," & Environment.NewLine &
                    "    @NUABOR int," & Environment.NewLine &
                    "    @OBJET1 varchar(80)," & Environment.NewLine &
                    "    @OBJET2 varchar(80)," & Environment.NewLine &
                    "    @OBJET3 varchar(80)," & Environment.NewLine &
                    "    @OBJET4 varchar(80)," & Environment.NewLine &
                    "    @OBJET5 varchar(80)," & Environment.NewLine &
                    "    @PIREEX varchar(1)," & Environment.NewLine &
                    "    @PODEST varchar(1)," & Environment.NewLine &
                    "    @PRAREC int," & Environment.NewLine &
                    "    @COCOEX varchar(10)," & Environment.NewLine &
                    "    @PECSTE int," & Environment.NewLine &
                    "    @DADEPR int," & Environment.NewLine &
                    "    @DAFIPR int," & Environment.NewLine &
                    "    @ACCONT varchar(30)," & Environment.NewLine &
                    "    @PECDLG int," & Environment.NewLine &
                    "    @NUCHEP varchar(8)," & Environment.NewLine &
                    "    @RASOTI varchar(30)," & Environment.NewLine &
                    "    @ADTIE1 varchar(35)," & Environment.NewLine &
                    "    @ADTIE2 varchar(35)," & Environment.NewLine &
                    "    @ADTIE3 varchar(35)," & Environment.NewLine &
                    "    @ADTIE4 varchar(35)," & Environment.NewLine &
                    "    @ADTIE5 varchar(35)," & Environment.NewLine &
                    "    @COPOTI varchar(5)," & Environment.NewLine &
                    "    @VITIER varchar(25)," & Environment.NewLine &
                    "    @PATIER varchar(20)," & Environment.NewLine &
                    "    @NUMBAF varchar(30)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine & Environment.NewLine &
                    "	INSERT INTO muse.MS_PVE" & Environment.NewLine &
                    "    	(CdComptabilite," & Environment.NewLine &
                    "         COETAB," & Environment.NewLine &
                    "         COCOMP," & Environment.NewLine &
                    "         EXERCI," & Environment.NewLine &
                    "         COJOUR," & Environment.NewLine &
                    "         NUPIEC," & Environment.NewLine &
                    "         DAPIEC," & Environment.NewLine &
                    "         DA1ESA," & Environment.NewLine &
                    "         TYPIEC," & Environment.NewLine &
                    "         CACOCH," & Environment.NewLine &
                    "         JOINIT," & Environment.NewLine &
                    "         NUFAIN," & Environment.NewLine &
                    "         NUFARE," & Environment.NewLine &
                    "         NUMEOR," & Environment.NewLine &
                    "         NUORIN," & Environment.NewLine &
                    "         NUBOJO," & Environment.NewLine &
                    "         NATIER," & Environment.NewLine &
                    "         COTIER," & Environment.NewLine &
                    "         RITIER," & Environment.NewLine &
                    "         TAREMI," & Environment.NewLine &
                    "         MOPAIE," & Environment.NewLine &
                    "         ECHEAN," & Environment.NewLine &
                    "         DAECHE," & Environment.NewLine &
                    "         CODTVA," & Environment.NewLine &
                    "         INEXT," & Environment.NewLine &
                    "         NOINTE," & Environment.NewLine &
                    "         FACTTC," & Environment.NewLine &
                    "         COIMPU," & Environment.NewLine &
                    "         COPRES," & Environment.NewLine &
                    "         MOHTDE," & Environment.NewLine &
                    "         MOTVDE," & Environment.NewLine &
                    "         MOTTDE," & Environment.NewLine &
                    "         CODEVI," & Environment.NewLine &
                    "         TACHAN," & Environment.NewLine &
                    "         MOTTEU," & Environment.NewLine &
                    "         NUDOSS," & Environment.NewLine &
                    "         DENULI," & Environment.NewLine &
                    "         NOLIGN," & Environment.NewLine &
                    "         FREQUE," & Environment.NewLine &
                    "         DADEPA," & Environment.NewLine &
                    "         NOFACT," & Environment.NewLine &
                    "         RECOND," & Environment.NewLine &
                    "         AVANCE," & Environment.NewLine &
                    "         INUTIL," & Environment.NewLine &
                    "         RESTOC," & Environment.NewLine &
                    "         CUMOAV," & Environment.NewLine &
                    "         PIEDIT," & Environment.NewLine &
                    "         MOACCO," & Environment.NewLine &
                    "         COREAC," & Environment.NewLine &
                    "         CORETE," & Environment.NewLine &
                    "         DESTIN," & Environment.NewLine &
                    "         LEACCO," & Environment.NewLine &
                    "         NUABOR," & Environment.NewLine &
                    "         OBJET1," & Environment.NewLine &
                    "         OBJET2," & Environment.NewLine &
                    "         OBJET3," & Environment.NewLine &
                    "         OBJET4," & Environment.NewLine &
                    "         OBJET5," & Environment.NewLine &
                    "         PIREEX," & Environment.NewLine &
                    "         PODEST," & Environment.NewLine &
                    "         PRAREC," & Environment.NewLine &
                    "         COCOEX," & Environment.NewLine &
                    "         PECSTE," & Environment.NewLine &
                    "         DADEPR," & Environment.NewLine &
                    "         DAFIPR," & Environment.NewLine &
                    "         ACCONT," & Environment.NewLine &
                    "         PECDLG," & Environment.NewLine &
                    "         NUCHEP," & Environment.NewLine &
                    "         RASOTI," & Environment.NewLine &
                    "         ADTIE1," & Environment.NewLine &
                    "         ADTIE2," & Environment.NewLine &
                    "         ADTIE3," & Environment.NewLine &
                    "         ADTIE4," & Environment.NewLine &
                    "         ADTIE5," & Environment.NewLine &
                    "         COPOTI," & Environment.NewLine &
                    "         VITIER," & Environment.NewLine &
                    "         PATIER," & Environment.NewLine &
                    "         NUMBAF)" & Environment.NewLine &
                    "   	VALUES" & Environment.NewLine &
                    "    	(@CdComptabilite," & Environment.NewLine &
                    "         @COETAB," & Environment.NewLine &
                    "         @COCOMP," & Environment.NewLine &
                    "         @EXERCI," & Environment.NewLine &
                    "         @COJOUR," & Environment.NewLine &
                    "         @NUPIEC," & Environment.NewLine &
                    "         @DAPIEC," & Environment.NewLine &
                    "         @DA1ESA," & Environment.NewLine &
                    "         @TYPIEC," & Environment.NewLine &
                    "         @CACOCH," & Environment.NewLine &
                    "         @JOINIT," & Environment.NewLine &
                    "         @NUFAIN," & Environment.NewLine &
                    "         @NUFARE," & Environment.NewLine &
                    "         @NUMEOR," & Environment.NewLine &
                    "         @NUORIN," & Environment.NewLine &
                    "         @NUBOJO," & Environment.NewLine &
                    "         @NATIER," & Environment.NewLine &
                    "         @COTIER," & Environment.NewLine &
                    "         @RITIER," & Environment.NewLine &
                    "         @TAREMI," & Environment.NewLine &
                    "         @MOPAIE," & Environment.NewLine &
                    "         @ECHEAN," & Environment.NewLine &
                    "         @DAECHE," & Environment.NewLine &
                    "         @CODTVA," & Environment.NewLine &
                    "         @INEXT," & Environment.NewLine &
                    "         @NOINTE," & Environment.NewLine &
                    "         @FACTTC," & Environment.NewLine &
                    "         @COIMPU," & Environment.NewLine &
                    "         @COPRES," & Environment.NewLine &
                    "         @MOHTDE," & Environment.NewLine &
                    "         @MOTVDE," & Environment.NewLine &
                    "         @MOTTDE," & Environment.NewLine &
                    "         @CODEVI," & Environment.NewLine &
                    "         @TACHAN," & Environment.NewLine &
                    "         @MOTTEU," & Environment.NewLine &
                    "         @NUDOSS," & Environment.NewLine &
                    "         @DENULI," & Environment.NewLine &
                    "         @NOLIGN," & Environment.NewLine &
                    "         @FREQUE," & Environment.NewLine &
                    "         @DADEPA," & Environment.NewLine &
                    "         @NOFACT," & Environment.NewLine &
                    "         @RECOND," & Environment.NewLine &
                    "         @AVANCE," & Environment.NewLine &
                    "         @INUTIL," & Environment.NewLine &
                    "         @RESTOC," & Environment.NewLine &
                    "         @CUMOAV," & Environment.NewLine &
                    "         @PIEDIT," & Environment.NewLine &
                    "         @MOACCO," & Environment.NewLine &
                    "         @COREAC," & Environment.NewLine &
                    "         @CORETE," & Environment.NewLine &
                    "         @DESTIN," & Environment.NewLine &
                    "         @LEACCO," & Environment.NewLine &
                    "         @NUABOR," & Environment.NewLine &
                    "         @OBJET1," & Environment.NewLine &
                    "         @OBJET2," & Environment.NewLine &
                    "         @OBJET3," & Environment.NewLine &
                    "         @OBJET4," & Environment.NewLine &
                    "         @OBJET5," & Environment.NewLine &
                    "         @PIREEX," & Environment.NewLine &
                    "         @PODEST," & Environment.NewLine &
                    "         @PRAREC," & Environment.NewLine &
                    "         @COCOEX," & Environment.NewLine &
                    "         @PECSTE," & Environment.NewLine &
                    "         @DADEPR," & Environment.NewLine &
                    "         @DAFIPR," & Environment.NewLine &
                    "         @ACCONT," & Environment.NewLine &
                    "         @PECDLG," & Environment.NewLine &
                    "         @NUCHEP," & Environment.NewLine &
                    "         @RASOTI," & Environment.NewLine &
                    "         @ADTIE1," & Environment.NewLine &
                    "         @ADTIE2," & Environment.NewLine &
                    "         @ADTIE3," & Environment.NewLine &
                    "         @ADTIE4," & Environment.NewLine &
                    "         @ADTIE5," & Environment.NewLine &
                    "         @COPOTI," & Environment.NewLine &
                    "         @VITIER," & Environment.NewLine &
                    "         @PATIER," & Environment.NewLine &
                    "         @NUMBAF);" & Environment.NewLine & Environment.NewLine &
                    "END")

            ' The six conditions cover the whole of MS_PVE_pk, so the result is one row or none,
            ' reached by a single clustered seek. Key comparisons follow French_CI_AS, so a COJOUR
            ' given in lower case still matches.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_PVE_Pk" & Environment.NewLine &
                "       @CdComptabilite varchar(3)," & Environment.NewLine &
                "       @COETAB varchar(5)," & Environment.NewLine &
                "       @COCOMP varchar(2)," & Environment.NewLine &
                "       @EXERCI int," & Environment.NewLine &
                "       @COJOUR varchar(2)," & Environment.NewLine &
                "       @NUPIEC int" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT * FROM muse.MS_PVE" & Environment.NewLine &
                "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB)" & Environment.NewLine &
                "        AND (COCOMP=@COCOMP) AND (EXERCI=@EXERCI)" & Environment.NewLine &
                "        AND (COJOUR=@COJOUR) AND (NUPIEC=@NUPIEC));" & Environment.NewLine &
                "END")

        End Sub
#End Region


#Region "Engagements de liquidations ventes"
        ''' <summary>
        ''' Creates MS_ENL with an insert procedure, a full-key lookup and a lookup by NUMAND within
        ''' the five leading key columns.
        ''' </summary>
        Private Sub Create_MS_ENL()
            ' The key has seven columns, with TYLIQU between COCOMP and EXERCI, so its order
            ' differs from MS_PVE's key. MONTTC, MOHTLI, MOTTLI and MORETE, decimal(15, 3), hold
            ' up to 999,999,999,999.999. MOTTEU, decimal(14, 2), holds up to 999,999,999,999.99,
            ' and TACHAN, decimal(10, 6), up to 9999.999999. Several columns share names with
            ' MS_PVE but not types. PIREEX and PODEST are int here but varchar(1) there, and
            ' NUCHEP is varchar(9) here but varchar(8) there. A value moved between the two tables
            ' needs converting, and a nine-character NUCHEP does not fit in MS_PVE.
            EnqueueWithInfo("CREATE TABLE muse.MS_ENL (" & Environment.NewLine &
                    "  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COETAB] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COCOMP] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TYLIQU] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [EXERCI] int NOT NULL," & Environment.NewLine &
                    "  [JOLIQU] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NULIQU] int NOT NULL," & Environment.NewLine &
                    "  [NUBORD] varchar(25) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DASAIS] int NOT NULL," & Environment.NewLine &
                    "  [NUPRMA] int NOT NULL," & Environment.NewLine &
                    "  [NUMAND] int NOT NULL," & Environment.NewLine &
                    "  [REMAND] int NOT NULL," & Environment.NewLine &
                    "  [COBILA] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NATIER] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COTIER] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ANREMA] int NOT NULL," & Environment.NewLine &
                    "  [TYMARC] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUMARC] int NOT NULL," & Environment.NewLine &
                    "  [NUFACT] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DAFACT] int NOT NULL," & Environment.NewLine &
                    "  [MONTTC] decimal(15, 3) NOT NULL," & Environment.NewLine &
                    "  [CODEVI] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TACHAN] decimal(10, 6) NOT NULL," & Environment.NewLine &
                    "  [MOTTEU] decimal(14, 2) NOT NULL," & Environment.NewLine &
                    "  [DAECHE] int NOT NULL," & Environment.NewLine &
                    "  [ZOUTI1] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ZOUTI2] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ZOUTI3] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [STLIQU] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [AVANCE] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DENULI] int NOT NULL," & Environment.NewLine &
                    "  [NOLIGN] int NOT NULL," & Environment.NewLine &
                    "  [MOHTLI] decimal(15, 3) NOT NULL," & Environment.NewLine &
                    "  [MOTTLI] decimal(15, 3) NOT NULL," & Environment.NewLine &
                    "  [MORETE] decimal(15, 3) NOT NULL," & Environment.NewLine &
                    "  [ZOCOCH] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [CLLIQU] varchar(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [TYCOMM] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUCOMM] int NOT NULL," & Environment.NewLine &
                    "  [REOPRE] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUTIPA] int NOT NULL," & Environment.NewLine &
                    "  [TYTIRE] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ARFACT] int NOT NULL," & Environment.NewLine &
                    "  [COBUDG] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUPIVE] int NOT NULL," & Environment.NewLine &
                    "  [COREPA] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DESTIN] varchar(40) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [LIBEL1] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [LIBEL2] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [LIBEL3] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [LIBEL4] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [LIBEL5] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [CHPAPR] varchar(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COCOEX] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [PIREEX] int NOT NULL," & Environment.NewLine &
                    "  [PODEST] int NOT NULL," & Environment.NewLine &
                    "  [PRINTE] int NOT NULL," & Environment.NewLine &
                    "  [DASEFA] int NOT NULL," & Environment.NewLine &
                    "  [OBESRV] varchar(80) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [DELAI1] int NOT NULL," & Environment.NewLine &
                    "  [LIINMO] int NOT NULL," & Environment.NewLine &
                    "  [NUMAIM] int NOT NULL," & Environment.NewLine &
                    "  [LIVIRE] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [NUCHEP] varchar(9) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [RASOTI] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE1] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE2] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE3] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE4] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [ADTIE5] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [COPOTI] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [VITIER] varchar(25) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  [PATIER] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                    "  CONSTRAINT [MS_ENL_pk] PRIMARY KEY CLUSTERED ([CdComptabilite], [COETAB], [COCOMP], [TYLIQU], [EXERCI], [JOLIQU], [NULIQU])" & Environment.NewLine &
                    "    WITH (" & Environment.NewLine &
                    "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                    "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                    ")" & Environment.NewLine &
                    "ON [PRIMARY]")

            ' Same single-INSERT rule as the other sync procedures: no update, a repeated
            ' seven-column key is rejected by MS_ENL_pk, and a NULL in any parameter fails the
            ' insert. Nothing checks NUMAND, so several rows can carry the same NUMAND, which is
            ' why sp_get_MS_ENL_Titre may return more than one row. The column and VALUES lists
            ' pair by position and must change together.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_Sync_MS_ENL" & Environment.NewLine &
                "    @CdComptabilite varchar(3)," & Environment.NewLine &
                "    @COETAB varchar(5)," & Environment.NewLine &
                "    @COCOMP varchar(2)," & Environment.NewLine &
                "    @TYLIQU varchar(2)," & Environment.NewLine &
                "    @EXERCI int," & Environment.NewLine &
                "    @JOLIQU varchar(2)," & Environment.NewLine &
                "    @NULIQU int," & Environment.NewLine &
                "    @NUBORD varchar(25)," & Environment.NewLine &
                "    @DASAIS int," & Environment.NewLine &
                "    @NUPRMA int," & Environment.NewLine &
                "    @NUMAND int," & Environment.NewLine &
                "    @REMAND int," & Environment.NewLine &
                "    @COBILA varchar(10)," & Environment.NewLine &
                "    @NATIER varchar(1)," & Environment.NewLine &
                "    @COTIER varchar(15)," & Environment.NewLine &
                "    @ANREMA int," & Environment.NewLine &
                "    @TYMARC varchar(1)," & Environment.NewLine &
                "    @NUMARC int," & Environment.NewLine &
                "    @NUFACT varchar(20)," & Environment.NewLine &
                "    @DAFACT int," & Environment.NewLine &
                "    @MONTTC decimal(15, 3)," & Environment.NewLine &
                "    @CODEVI varchar(3)," & Environment.NewLine &
                "    @TACHAN decimal(10, 6)," & Environment.NewLine &
                "    @MOTTEU decimal(14, 2)," & Environment.NewLine &
                "    @DAECHE int ," & Environment.NewLine &
                "    @ZOUTI1 varchar(20)," & Environment.NewLine &
                "    @ZOUTI2 varchar(20)," & Environment.NewLine &
                "    @ZOUTI3 varchar(20)," & Environment.NewLine &
                "    @STLIQU varchar(3)," & Environment.NewLine &
                "    @AVANCE varchar(1)," & Environment.NewLine &
                "    @DENULI int," & Environment.NewLine &
                "    @NOLIGN int," & Environment.NewLine &
                "    @MOHTLI decimal(15, 3)," & Environment.NewLine &
                "    @MOTTLI decimal(15, 3)," & Environment.NewLine &
                "    @MORETE decimal(15, 3)," & Environment.NewLine &
                "    @ZOCOCH varchar(1)," & Environment.NewLine &
                "    @CLLIQU varchar(13)," & Environment.NewLine &
                "    @TYCOMM varchar(2)," & Environment.NewLine &
                "    @NUCOMM int," & Environment.NewLine &
                "    @REOPRE varchar(15)," & Environment.NewLine &
                "    @NUTIPA int," & Environment.NewLine &
                "    @TYTIRE varchar(2)," & Environment.NewLine &
                "    @ARFACT int," & Environment.NewLine &
                "    @COBUDG varchar(15)," & Environment.NewLine &
                "    @NUPIVE int," & Environment.NewLine &
                "    @COREPA varchar(1)," & Environment.NewLine &
                "    @DESTIN varchar(40)," & Environment.NewLine &
                "    @LIBEL1 varchar(80)," & Environment.NewLine &
                "    @LIBEL2 varchar(80)," & Environment.NewLine &
                "    @LIBEL3 varchar(80)," & Environment.NewLine &
                "    @LIBEL4 varchar(80)," & Environment.NewLine &
                "    @LIBEL5 varchar(80)," & Environment.NewLine &
                "    @CHPAPR varchar(1)," & Environment.NewLine &
                "    @COCOEX varchar(10)," & Environment.NewLine &
                "    @PIREEX int," & Environment.NewLine &
                "    @PODEST int," & Environment.NewLine &
                "    @PRINTE int," & Environment.NewLine &
                "    @DASEFA int," & Environment.NewLine &
                "    @OBESRV varchar(80)," & Environment.NewLine &
                "    @DELAI1 int," & Environment.NewLine &
                "    @LIINMO int," & Environment.NewLine &
                "    @NUMAIM int," & Environment.NewLine &
                "    @LIVIRE varchar(30)," & Environment.NewLine &
                "    @NUCHEP varchar(9)," & Environment.NewLine &
                "    @RASOTI varchar(30)," & Environment.NewLine &
                "    @ADTIE1 varchar(35)," & Environment.NewLine &
                "    @ADTIE2 varchar(35)," & Environment.NewLine &
                "    @ADTIE3 varchar(35)," & Environment.NewLine &
                "    @ADTIE4 varchar(35)," & Environment.NewLine &
                "    @ADTIE5 varchar(35)," & Environment.NewLine &
                "    @COPOTI varchar(5)," & Environment.NewLine &
                "    @VITIER varchar(25)," & Environment.NewLine &
                "    @PATIER varchar(20)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "	INSERT INTO muse.MS_ENL" & Environment.NewLine &
                "    	(CdComptabilite," & Environment.NewLine &
                "         COETAB," & Environment.NewLine &
                "         COCOMP," & Environment.NewLine &
                "         TYLIQU," & Environment.NewLine &
                "         EXERCI," & Environment.NewLine &
                "         JOLIQU," & Environment.NewLine &
                "         NULIQU," & Environment.NewLine &
                "         NUBORD," & Environment.NewLine &
                "         DASAIS," & Environment.NewLine &
                "         NUPRMA," & Environment.NewLine &
                "         NUMAND," & Environment.NewLine &
                "         REMAND," & Environment.NewLine &
                "         COBILA," & Environment.NewLine &
                "         NATIER," & Environment.NewLine &
                "         COTIER," & Environment.NewLine &
                "         ANREMA," & Environment.NewLine &
                "         TYMARC," & Environment.NewLine &
                "         NUMARC," & Environment.NewLine &
                "         NUFACT," & Environment.NewLine &
                "         DAFACT," & Environment.NewLine &
                "         MONTTC," & Environment.NewLine &
                "         CODEVI," & Environment.NewLine &
                "         TACHAN," & Environment.NewLine &
                "         MOTTEU," & Environment.NewLine &
                "         DAECHE," & Environment.NewLine &
                "         ZOUTI1," & Environment.NewLine &
                "         ZOUTI2," & Environment.NewLine &
                "         ZOUTI3," & Environment.NewLine &
                "         STLIQU," & Environment.NewLine &
                "         AVANCE," & Environment.NewLine &
                "         DENULI," & Environment.NewLine &
                "         NOLIGN," & Environment.NewLine &
                "         MOHTLI," & Environment.NewLine &
                "         MOTTLI," & Environment.NewLine &
                "         MORETE," & Environment.NewLine &
                "         ZOCOCH," & Environment.NewLine &
                "         CLLIQU," & Environment.NewLine &
                "         TYCOMM," & Environment.NewLine &
                "         NUCOMM," & Environment.NewLine &
                "         REOPRE," & Environment.NewLine &
                "         NUTIPA," & Environment.NewLine &
                "         TYTIRE," & Environment.NewLine &
                "         ARFACT," & Environment.NewLine &
                "         COBUDG," & Environment.NewLine &
                "         NUPIVE," & Environment.NewLine &
                "         COREPA," & Environment.NewLine &
                "         DESTIN," & Environment.NewLine &
                "         LIBEL1," & Environment.NewLine &
                "         LIBEL2," & Environment.NewLine &
                "         LIBEL3," & Environment.NewLine &
                "         LIBEL4," & Environment.NewLine &
                "         LIBEL5," & Environment.NewLine &
                "         CHPAPR," & Environment.NewLine &
                "         COCOEX," & Environment.NewLine &
                "         PIREEX," & Environment.NewLine &
                "         PODEST," & Environment.NewLine &
                "         PRINTE," & Environment.NewLine &
                "         DASEFA," & Environment.NewLine &
                "         OBESRV," & Environment.NewLine &
                "         DELAI1," & Environment.NewLine &
                "         LIINMO," & Environment.NewLine &
                "         NUMAIM," & Environment.NewLine &
                "         LIVIRE," & Environment.NewLine &
                "         NUCHEP," & Environment.NewLine &
                "         RASOTI," & Environment.NewLine &
                "         ADTIE1," & Environment.NewLine &
                "         ADTIE2," & Environment.NewLine &
                "         ADTIE3," & Environment.NewLine &
                "         ADTIE4," & Environment.NewLine &
                "         ADTIE5," & Environment.NewLine &
                "         COPOTI," & Environment.NewLine &
                "         VITIER," & Environment.NewLine &
                "         PATIER)" & Environment.NewLine &
                "   	VALUES" & Environment.NewLine &
                "    	(@CdComptabilite," & Environment.NewLine &
                "         @COETAB," & Environment.NewLine &
                "         @COCOMP," & Environment.NewLine &
                "         @TYLIQU," & Environment.NewLine &
                "         @EXERCI," & Environment.NewLine &
                "         @JOLIQU," & Environment.NewLine &
                "         @NULIQU," & Environment.NewLine &
                "         @NUBORD," & Environment.NewLine &
                "         @DASAIS," & Environment.NewLine &
                "         @NUPRMA," & Environment.NewLine &
                "         @NUMAND," & Environment.NewLine &
                "         @REMAND," & Environment.NewLine &
                "         @COBILA," & Environment.NewLine &
                "         @NATIER," & Environment.NewLine &
                "         @COTIER," & Environment.NewLine &
                "         @ANREMA," & Environment.NewLine &
                "         @TYMARC," & Environment.NewLine &
                "         @NUMARC," & Environment.NewLine &
                "         @NUFACT," & Environment.NewLine &
                "         @DAFACT," & Environment.NewLine &
                "         @MONTTC," & Environment.NewLine &
                "         @CODEVI," & Environment.NewLine &
                "         @TACHAN," & Environment.NewLine &
                "         @MOTTEU," & Environment.NewLine &
                "         @DAECHE," & Environment.NewLine &
                "         @ZOUTI1," & Environment.NewLine &
                "         @ZOUTI2," & Environment.NewLine &
                "         @ZOUTI3," & Environment.NewLine &
                "         @STLIQU," & Environment.NewLine &
                "         @AVANCE," & Environment.NewLine &
                "         @DENULI," & Environment.NewLine &
                "         @NOLIGN," & Environment.NewLine &
                "         @MOHTLI," & Environment.NewLine &
                "         @MOTTLI," & Environment.NewLine &
                "         @MORETE," & Environment.NewLine &
                "         @ZOCOCH," & Environment.NewLine &
                "         @CLLIQU," & Environment.NewLine &
                "         @TYCOMM," & Environment.NewLine &
                "         @NUCOMM," & Environment.NewLine &
                "         @REOPRE," & Environment.NewLine &
                "         @NUTIPA," & Environment.NewLine &
                "         @TYTIRE," & Environment.NewLine &
                "         @ARFACT," & Environment.NewLine &
                "         @COBUDG," & Environment.NewLine &
                "         @NUPIVE," & Environment.NewLine &
                "         @COREPA," & Environment.NewLine &
                "         @DESTIN," & Environment.NewLine &
                "         @LIBEL1," & Environment.NewLine &
                "         @LIBEL2," & Environment.NewLine &
                "         @LIBEL3," & Environment.NewLine &
                "         @LIBEL4," & Environment.NewLine &
                "         @LIBEL5," & Environment.NewLine &
                "         @CHPAPR," & Environment.NewLine &
                "         @COCOEX," & Environment.NewLine &
                "         @PIREEX," & Environment.NewLine &
                "         @PODEST," & Environment.NewLine &
                "         @PRINTE," & Environment.NewLine &
                "         @DASEFA," & Environment.NewLine &
                "         @OBESRV," & Environment.NewLine &
                "         @DELAI1," & Environment.NewLine &
                "         @LIINMO," & Environment.NewLine &
                "         @NUMAIM," & Environment.NewLine &
                "         @LIVIRE," & Environment.NewLine &
                "         @NUCHEP," & Environment.NewLine &
                "         @RASOTI," & Environment.NewLine &
                "         @ADTIE1," & Environment.NewLine &
                "         @ADTIE2," & Environment.NewLine &
                "         @ADTIE3," & Environment.NewLine &
                "         @ADTIE4," & Environment.NewLine &
                "         @ADTIE5," & Environment.NewLine &
                "         @COPOTI," & Environment.NewLine &
                "         @VITIER," & Environment.NewLine &
                "         @PATIER);" & Environment.NewLine & Environment.NewLine &
                "END")


            ' The seven conditions cover the whole of MS_ENL_pk, so at most one row is returned.
            ' For a search by NUMAND without JOLIQU and NULIQU, sp_get_MS_ENL_Titre below applies
            ' instead.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_ENL_Pk" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)," & Environment.NewLine &
                    "       @COETAB varchar(5)," & Environment.NewLine &
                    "       @COCOMP varchar(2)," & Environment.NewLine &
                    "       @TYLIQU varchar(2)," & Environment.NewLine &
                    "       @EXERCI int," & Environment.NewLine &
                    "       @JOLIQU varchar(2)," & Environment.NewLine &
                    "       @NULIQU int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT * FROM muse.MS_ENL" & Environment.NewLine &
                    "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB)" & Environment.NewLine &
                    "        AND (COCOMP=@COCOMP) AND (TYLIQU=@TYLIQU) AND (EXERCI=@EXERCI)" & Environment.NewLine &
                    "        AND (JOLIQU=@JOLIQU) AND (NULIQU=@NULIQU));" & Environment.NewLine &
                    "END")

            ' Unlike the full-key lookup, this one leaves out JOLIQU and NULIQU and filters on
            ' NUMAND instead. NUMAND is neither part of the key nor indexed, and nothing makes it
            ' unique. So the result can be several rows, one for each JOLIQU and NULIQU pair that
            ' shares the NUMAND, or none. The first five conditions match the five leading columns
            ' of MS_ENL_pk in order, so SQL Server can seek to that range and then test NUMAND row
            ' by row. The cost grows with the number of rows under one CdComptabilite, COETAB,
            ' COCOMP, TYLIQU and EXERCI. NUMAND here is the int column of MS_ENL, not the
            ' varchar(35) column of the same name in MS_RIB.
            EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_ENL_Titre" & Environment.NewLine &
                    "       @CdComptabilite varchar(3)," & Environment.NewLine &
                    "       @COETAB varchar(5)," & Environment.NewLine &
                    "       @COCOMP varchar(2)," & Environment.NewLine &
                    "       @TYLIQU varchar(2)," & Environment.NewLine &
                    "       @EXERCI int," & Environment.NewLine &
                    "       @NUMAND int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    "     SELECT * FROM muse.MS_ENL" & Environment.NewLine &
                    "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB)" & Environment.NewLine &
                    "        AND (COCOMP=@COCOMP) AND (TYLIQU=@TYLIQU) AND (EXERCI=@EXERCI)" & Environment.NewLine &
                    "        AND (NUMAND=@NUMAND));" & Environment.NewLine &
                    "END")

        End Sub
#End Region

    End Class
End Namespace
