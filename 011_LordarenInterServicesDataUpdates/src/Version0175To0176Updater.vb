Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Upgrade from 175 to 176: adds the BfTechIdQualiac column and its index, then redefines
    ''' octave.sp_Sync_BAF to read and write it.
    ''' </summary>
    Friend NotInheritable Class Version0175To0176Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The from and to numbers passed here must chain with the neighbouring steps, each step's
        ''' to value equal to the next step's from value.
        ''' </summary>
        Public Sub New()
            ' The base constructor gets the worker returned by
            ' InterServicesDataWorker.NewInstance(), a newly built InterServicesDataChecker, and
            ' the pair 175/176. Every step in this file builds its checker with New inside its own
            ' constructor, so no checker instance is shared between two steps. The 176 given here
            ' is the value that the next class passes as its from number.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       175,
                       176)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' Create the new BfTechIdQualiac column
            EnqueueCreateColumn("octave", "BAF", "BfTechIdQualiac", "varchar(28)", True)

            ' Create index on the BfTechIdQualiac column
            EnqueueCreateIndex("octave.BAF", "BAF_idx3", "BfTechIdQualiac", "PRIMARY")

            ' Update the sp_Sync_BAF stored procedure
            EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_BAF" & Environment.NewLine &
            "    @bf_id char(16)," & Environment.NewLine &
            "    @bf_creid char(16)," & Environment.NewLine &
            "    @bf_modid char(16)," & Environment.NewLine &
            "    @bf_crdt varchar(20)," & Environment.NewLine &
            "    @bf_upd varchar(20)," & Environment.NewLine &
            "    @bf_codeid varchar(25)," & Environment.NewLine &
            "    @bf_numcde varchar(16)," & Environment.NewLine &
            "    @bf_datecrbl varchar(20)," & Environment.NewLine &
            "    @bf_statutid varchar(16)," & Environment.NewLine &
            "    @statutlibelle varchar(250)," & Environment.NewLine &
            "    @bf_montantht decimal(8,2)," & Environment.NewLine &
            "    @bf_montantttc decimal(8,2)," & Environment.NewLine &
            "    @bf_datesaisie varchar(20)," & Environment.NewLine &
            "    @bf_datemaj varchar(20)," & Environment.NewLine &
            "    @bf_montantrecette decimal(8,2)," & Environment.NewLine &
            "    @bf_montantencaissement decimal(8,2)," & Environment.NewLine &
            "    @bf_encours decimal(8,2)," & Environment.NewLine &
            "    @bf_numbaf int," & Environment.NewLine &
            "    @bf_edep varchar(50)," & Environment.NewLine &
            "    @bf_numref varchar(50)," & Environment.NewLine &
            "    @bf_modepmt varchar(16)," & Environment.NewLine &
            "    @modepmtlibelle varchar(250)," & Environment.NewLine &
            "    @bf_codetpent varchar(16)," & Environment.NewLine &
            "    @bf_codetpper varchar(16)," & Environment.NewLine &
            "    @bf_techidqualiac varchar(28)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine & Environment.NewLine &
            "	IF ((SELECT COUNT(*) FROM octave.BAF WHERE BfId=@bf_id) = 0)" & Environment.NewLine &
            "    	INSERT INTO octave.BAF" & Environment.NewLine &
            "    	(BfId," & Environment.NewLine &
            "         BfCreId," & Environment.NewLine &
            "         BfModId," & Environment.NewLine &
            "         BfCrDt," & Environment.NewLine &
            "         BfUpd," & Environment.NewLine &
            "         BfCodeId," & Environment.NewLine &
            "         BfNumCde," & Environment.NewLine &
            "         BfDateCrBl," & Environment.NewLine &
            "         BfStatutId," & Environment.NewLine &
            "         StatutLibelle," & Environment.NewLine &
            "         BfMontantHT," & Environment.NewLine &
            "         BfMontantTTC," & Environment.NewLine &
            "         BfDateSaisie," & Environment.NewLine &
            "         BfDateMaj," & Environment.NewLine &
            "         BfMontantRecette," & Environment.NewLine &
            "         BfMontantEncaissement," & Environment.NewLine &
            "         BfEnCours," & Environment.NewLine &
            "         BfNumBaf," & Environment.NewLine &
            "         BfEdeP," & Environment.NewLine &
            "         BfNumRef," & Environment.NewLine &
            "         BfModePmt," & Environment.NewLine &
            "         ModePmtLibelle," & Environment.NewLine &
            "         BfCodeTpEnt," & Environment.NewLine &
            "         BfCodeTpPer," & Environment.NewLine &
            "         BfTechIdQualiac)" & Environment.NewLine &
            "    	VALUES" & Environment.NewLine &
            "    	(@bf_id," & Environment.NewLine &
            "         @bf_creid," & Environment.NewLine &
            "         @bf_modid," & Environment.NewLine &
            "         CONVERT(datetime, @bf_crdt, 103)," & Environment.NewLine &
            "         CONVERT(datetime, @bf_upd, 103)," & Environment.NewLine &
            "         @bf_codeid," & Environment.NewLine &
            "         @bf_numcde," & Environment.NewLine &
            "         CONVERT(datetime, @bf_datecrbl, 103)," & Environment.NewLine &
            "         @bf_statutid," & Environment.NewLine &
            "         @statutlibelle," & Environment.NewLine &
            "         @bf_montantht," & Environment.NewLine &
            "         @bf_montantttc," & Environment.NewLine &
            "         CONVERT(datetime, @bf_datesaisie, 103)," & Environment.NewLine &
            "         CONVERT(datetime, @bf_datemaj, 103)," & Environment.NewLine &
            "         @bf_montantrecette," & Environment.NewLine &
            "         @bf_montantencaissement," & Environment.NewLine &
            "         @bf_encours," & Environment.NewLine &
            "         @bf_numbaf," & Environment.NewLine &
            "         @bf_edep," & Environment.NewLine &
            "         @bf_numref," & Environment.NewLine &
            "         @bf_modepmt," & Environment.NewLine &
            "         @modepmtlibelle," & Environment.NewLine &
            "         @bf_codetpent," & Environment.NewLine &
            "         @bf_codetpper," & Environment.NewLine &
            "         @bf_techidqualiac)" & Environment.NewLine &
            "    ELSE" & Environment.NewLine &
            "    	UPDATE octave.BAF" & Environment.NewLine &
            "    	SET BfCreId=@bf_creid," & Environment.NewLine &
            "            BfModId=@bf_modid," & Environment.NewLine &
            "            BfCrDt=CONVERT(datetime, @bf_crdt, 103)," & Environment.NewLine &
            "            BfUpd=CONVERT(datetime, @bf_upd, 103)," & Environment.NewLine &
            "            BfCodeId=@bf_codeid," & Environment.NewLine &
            "            BfNumCde=@bf_numcde," & Environment.NewLine &
            "            BfDateCrBl=CONVERT(datetime, @bf_datecrbl, 103)," & Environment.NewLine &
            "            BfStatutId=@bf_statutid," & Environment.NewLine &
            "            StatutLibelle=@statutlibelle," & Environment.NewLine &
            "            BfMontantHT=@bf_montantht," & Environment.NewLine &
            "            BfMontantTTC=@bf_montantttc," & Environment.NewLine &
            "            BfDateSaisie=CONVERT(datetime, @bf_datesaisie, 103)," & Environment.NewLine &
            "            BfDateMaj=CONVERT(datetime, @bf_datemaj, 103)," & Environment.NewLine &
            "            BfMontantRecette=@bf_montantrecette," & Environment.NewLine &
            "            BfMontantEncaissement=@bf_montantencaissement," & Environment.NewLine &
            "            BfEnCours=@bf_encours," & Environment.NewLine &
            "            BfNumBaf=@bf_numbaf," & Environment.NewLine &
            "            BfEdeP=@bf_edep," & Environment.NewLine &
            "            BfNumRef=@bf_numref," & Environment.NewLine &
            "            BfModePmt=@bf_modepmt," & Environment.NewLine &
            "            ModePmtLibelle=@modepmtlibelle," & Environment.NewLine &
            "            BfCodeTpEnt=@bf_codetpent," & Environment.NewLine &
            "            BfCodeTpPer=@bf_codetpper," & Environment.NewLine &
            "            BfTechIdQualiac=@bf_techidqualiac" & Environment.NewLine &
            "        WHERE BfId=@bf_id;" & Environment.NewLine & Environment.NewLine &
            "END")

        End Sub

    End Class

    ''' <summary>
    ''' Upgrade from 176 to 177: adds the two read procedures over octave.BAF. It relies on
    ''' BfTechIdQualiac, which the previous step created.
    ''' </summary>
    Friend NotInheritable Class Version0176To0177Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' 176 and 177 must match the from and to values of the neighbouring steps so the chain
        ''' stays unbroken.
        ''' </summary>
        Public Sub New()
            ' Because this step starts at 176, its CREATE PROCEDURE statements run only after the
            ' column step above has added BfTechIdQualiac and the BAF_idx3 index on it, and
            ' sp_get_BAF_TechIdQualiac filters on that column. sp_getcol_BAF_Commande returns
            ' every row for one BfNumCde, ordered by BfNumBaf, so several rows can come back for
            ' one order number. Both procedures use SELECT *, so after the 178 step adds
            ' BfMontantAvoir, their result sets include that column as well.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       176,
                       177)
        End Sub

        ''' <summary>
        ''' CREATE PROCEDURE fails if the procedure already exists, so this step can only run once
        ''' against a database at version 176.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Create the BAF get SP
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_get_BAF_TechIdQualiac" & Environment.NewLine &
            "       @BfTechIdQualiac varchar(28)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     SELECT * FROM octave.BAF" & Environment.NewLine &
            "     WHERE BfTechIdQualiac=@BfTechIdQualiac;" & Environment.NewLine &
            "END")

            ' Create the BAF get collection by Commande ID SP
            EnqueueWithInfo("CREATE PROCEDURE octave.sp_getcol_BAF_Commande" & Environment.NewLine &
            "       @BfNumCde varchar(16)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine &
            "     SELECT * FROM octave.BAF" & Environment.NewLine &
            "     WHERE BfNumCde=@BfNumCde" & Environment.NewLine &
            "     ORDER BY BfNumBaf;" & Environment.NewLine &
            "END")

        End Sub

    End Class

    ''' <summary>
    ''' Upgrade from 177 to 178: adds the BfMontantAvoir credit column and widens sp_Sync_BAF to
    ''' carry it.
    ''' </summary>
    Friend NotInheritable Class Version0177To0178Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' 177 and 178 must match the from and to values of the neighbouring steps so the chain
        ''' stays unbroken.
        ''' </summary>
        Public Sub New()
            ' The from value 177 equals the to value of the read-procedure step above, and the to
            ' value 178 is the from value of the table step below. The ALTER that this step queues
            ' restates @bf_techidqualiac and BfTechIdQualiac. For that reason it can only compile
            ' against a table where the 175 step has already created that column.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       177,
                       178)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' Add the BfMontantAvoir column
            EnqueueCreateColumn("octave", "BAF", "BfMontantAvoir", "decimal(8,2)", True)

            ' Update the sp_Sync_BAF stored procedure
            EnqueueWithInfo("ALTER PROCEDURE octave.sp_Sync_BAF" & Environment.NewLine &
            "    @bf_id char(16)," & Environment.NewLine &
            "    @bf_creid char(16)," & Environment.NewLine &
            "    @bf_modid char(16)," & Environment.NewLine &
            "    @bf_crdt varchar(20)," & Environment.NewLine &
            "    @bf_upd varchar(20)," & Environment.NewLine &
            "    @bf_codeid varchar(25)," & Environment.NewLine &
            "    @bf_numcde varchar(16)," & Environment.NewLine &
            "    @bf_datecrbl varchar(20)," & Environment.NewLine &
            "    @bf_statutid varchar(16)," & Environment.NewLine &
            "    @statutlibelle varchar(250)," & Environment.NewLine &
            "    @bf_montantht decimal(8,2)," & Environment.NewLine &
            "    @bf_montantttc decimal(8,2)," & Environment.NewLine &
            "    @bf_datesaisie varchar(20)," & Environment.NewLine &
            "    @bf_datemaj varchar(20)," & Environment.NewLine &
            "    @bf_montantrecette decimal(8,2)," & Environment.NewLine &
            "    @bf_montantencaissement decimal(8,2)," & Environment.NewLine &
            "    @bf_encours decimal(8,2)," & Environment.NewLine &
            "    @bf_numbaf int," & Environment.NewLine &
            "    @bf_edep varchar(50)," & Environment.NewLine &
            "    @bf_numref varchar(50)," & Environment.NewLine &
            "    @bf_modepmt varchar(16)," & Environment.NewLine &
            "    @modepmtlibelle varchar(250)," & Environment.NewLine &
            "    @bf_codetpent varchar(16)," & Environment.NewLine &
            "    @bf_codetpper varchar(16)," & Environment.NewLine &
            "    @bf_techidqualiac varchar(28)," & Environment.NewLine &
            "    @bf_montantavoir decimal(8,2)" & Environment.NewLine &
            "AS" & Environment.NewLine &
            "BEGIN" & Environment.NewLine & Environment.NewLine &
            "	IF ((SELECT COUNT(*) FROM octave.BAF WHERE BfId=@bf_id) = 0)" & Environment.NewLine &
            "    	INSERT INTO octave.BAF" & Environment.NewLine &
            "    	(BfId," & Environment.NewLine &
            "         BfCreId," & Environment.NewLine &
            "         BfModId," & Environment.NewLine &
            "         BfCrDt," & Environment.NewLine &
            "         BfUpd," & Environment.NewLine &
            "         BfCodeId," & Environment.NewLine &
            "         BfNumCde," & Environment.NewLine &
            "         BfDateCrBl," & Environment.NewLine &
            "         BfStatutId," & Environment.NewLine &
            "         StatutLibelle," & Environment.NewLine &
            "         BfMontantHT," & Environment.NewLine &
            "         BfMontantTTC," & Environment.NewLine &
            "         BfDateSaisie," & Environment.NewLine &
            "         BfDateMaj," & Environment.NewLine &
            "         BfMontantRecette," & Environment.NewLine &
            "         BfMontantEncaissement," & Environment.NewLine &
            "         BfEnCours," & Environment.NewLine &
            "         BfNumBaf," & Environment.NewLine &
            "         BfEdeP," & Environment.NewLine &
            "         BfNumRef," & Environment.NewLine &
            "         BfModePmt," & Environment.NewLine &
            "         ModePmtLibelle," & Environment.NewLine &
            "         BfCodeTpEnt," & Environment.NewLine &
            "         BfCodeTpPer," & Environment.NewLine &
            "         BfTechIdQualiac," & Environment.NewLine &
            "         BfMontantAvoir)" & Environment.NewLine &
            "    	VALUES" & Environment.NewLine &
            "    	(@bf_id," & Environment.NewLine &
            "         @bf_creid," & Environment.NewLine &
            "         @bf_modid," & Environment.NewLine &
            "         CONVERT(datetime, @bf_crdt, 103)," & Environment.NewLine &
            "         CONVERT(datetime, @bf_upd, 103)," & Environment.NewLine &
            "         @bf_codeid," & Environment.NewLine &
            "         @bf_numcde," & Environment.NewLine &
            "         CONVERT(datetime, @bf_datecrbl, 103)," & Environment.NewLine &
            "         @bf_statutid," & Environment.NewLine &
            "         @statutlibelle," & Environment.NewLine &
            "         @bf_montantht," & Environment.NewLine &
            "         @bf_montantttc," & Environment.NewLine &
            "         CONVERT(datetime, @bf_datesaisie, 103)," & Environment.NewLine &
            "         CONVERT(datetime, @bf_datemaj, 103)," & Environment.NewLine &
            "         @bf_montantrecette," & Environment.NewLine &
            "         @bf_montantencaissement," & Environment.NewLine &
            "         @bf_encours," & Environment.NewLine &
            "         @bf_numbaf," & Environment.NewLine &
            "         @bf_edep," & Environment.NewLine &
            "         @bf_numref," & Environment.NewLine &
            "         @bf_modepmt," & Environment.NewLine &
            "         @modepmtlibelle," & Environment.NewLine &
            "         @bf_codetpent," & Environment.NewLine &
            "         @bf_codetpper," & Environment.NewLine &
            "         @bf_techidqualiac," & Environment.NewLine &
            "         @bf_montantavoir)" & Environment.NewLine &
            "    ELSE" & Environment.NewLine &
            "    	UPDATE octave.BAF" & Environment.NewLine &
            "    	SET BfCreId=@bf_creid," & Environment.NewLine &
            "            BfModId=@bf_modid," & Environment.NewLine &
            "            BfCrDt=CONVERT(datetime, @bf_crdt, 103)," & Environment.NewLine &
            "            BfUpd=CONVERT(datetime, @bf_upd, 103)," & Environment.NewLine &
            "            BfCodeId=@bf_codeid," & Environment.NewLine &
            "            BfNumCde=@bf_numcde," & Environment.NewLine &
            "            BfDateCrBl=CONVERT(datetime, @bf_datecrbl, 103)," & Environment.NewLine &
            "            BfStatutId=@bf_statutid," & Environment.NewLine &
            "            StatutLibelle=@statutlibelle," & Environment.NewLine &
            "            BfMontantHT=@bf_montantht," & Environment.NewLine &
            "            BfMontantTTC=@bf_montantttc," & Environment.NewLine &
            "            BfDateSaisie=CONVERT(datetime, @bf_datesaisie, 103)," & Environment.NewLine &
            "            BfDateMaj=CONVERT(datetime, @bf_datemaj, 103)," & Environment.NewLine &
            "            BfMontantRecette=@bf_montantrecette," & Environment.NewLine &
            "            BfMontantEncaissement=@bf_montantencaissement," & Environment.NewLine &
            "            BfEnCours=@bf_encours," & Environment.NewLine &
            "            BfNumBaf=@bf_numbaf," & Environment.NewLine &
            "            BfEdeP=@bf_edep," & Environment.NewLine &
            "            BfNumRef=@bf_numref," & Environment.NewLine &
            "            BfModePmt=@bf_modepmt," & Environment.NewLine &
            "            ModePmtLibelle=@modepmtlibelle," & Environment.NewLine &
            "            BfCodeTpEnt=@bf_codetpent," & Environment.NewLine &
            "            BfCodeTpPer=@bf_codetpper," & Environment.NewLine &
            "            BfTechIdQualiac=@bf_techidqualiac," & Environment.NewLine &
            "            BfMontantAvoir=@bf_montantavoir" & Environment.NewLine &
            "        WHERE BfId=@bf_id;" & Environment.NewLine & Environment.NewLine &
            "END")

        End Sub

    End Class

    ''' <summary>
    ''' Upgrade from 178 to 179: creates the contribution link table and the maintenance table.
    ''' </summary>
    Friend NotInheritable Class Version0178To0179Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' 178 and 179 must match the from and to values of the neighbouring steps so the chain
        ''' stays unbroken.
        ''' </summary>
        Public Sub New()
            ' The from value 178 continues from the credit-column step above. This step only
            ' creates tables in the dbo schema and leaves octave.BAF and its procedures as they
            ' are. Both tables are created with a plain CREATE TABLE and no existence check. If
            ' either table is already present, its statement fails, so this step cannot be
            ' replayed against a database where it has already run.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       178,
                       179)
        End Sub

        ''' <summary>
        ''' The two tables do not reference each other, so their creation order does not matter.
        ''' Only the link table depends on an existing table.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Create the FAC_LIAISON_COTISATION table
            Create_FAC_LIAISON_COTISATION()

            ' Create the FAC_MAINTENANCE table
            Create_FAC_MAINTENANCE()

        End Sub

        ''' <summary>
        ''' Enqueues the CREATE TABLE for the contribution link table.
        ''' </summary>
        Private Sub Create_FAC_LIAISON_COTISATION()

            ' The primary key covers (IdGroupe, CdCotisation), but the UNIQUE constraint on
            ' CdCotisation alone means each contribution can be linked to at most one group. A
            ' second group for the same code is refused, so the pair key mainly sets the
            ' clustering order. The foreign key requires dbo.FAC_COMPL_COTISATION to exist
            ' already. With NO ACTION, deleting or rekeying a referenced IdComplCotisation fails
            ' while a link row points at it. IGNORE_DUP_KEY = OFF makes a duplicate insert raise
            ' an error rather than being dropped quietly.
            EnqueueWithInfo("CREATE TABLE dbo.FAC_LIAISON_COTISATION (" & Environment.NewLine &
            "  IdGroupe int NOT NULL," & Environment.NewLine &
            "  CdCotisation int NOT NULL," & Environment.NewLine &
            "  CONSTRAINT FAC_LIAISON_COTISATION_pk PRIMARY KEY CLUSTERED (IdGroupe, CdCotisation)" & Environment.NewLine &
            "    WITH (" & Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
            "  CONSTRAINT FAC_LIAISON_COTISATION_uq UNIQUE (CdCotisation)" & Environment.NewLine &
            "    WITH (" & Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
            "  CONSTRAINT FAC_LIAISON_COTISATION_fk FOREIGN KEY (CdCotisation)" & Environment.NewLine &
            "  REFERENCES dbo.FAC_COMPL_COTISATION (IdComplCotisation)" & Environment.NewLine &
            "  ON UPDATE NO ACTION" & Environment.NewLine &
            "  ON DELETE NO ACTION" & Environment.NewLine &
            ")" & Environment.NewLine &
            "ON [PRIMARY]")

        End Sub

        ''' <summary>
        ''' Enqueues the CREATE TABLE for the maintenance table, which stores one completion time
        ''' per operation type and entity.
        ''' </summary>
        Private Sub Create_FAC_MAINTENANCE()

            ' The key (TypeOperation, IdEntite) allows one row per operation type and entity, so
            ' recording a later completion for the same pair needs an UPDATE, not a second INSERT.
            ' French_CI_AS compares without regard to case, so values differing only in letter
            ' case collide on the key. TypeOperation holds at most 10 characters.
            EnqueueWithInfo("CREATE TABLE dbo.FAC_MAINTENANCE (" & Environment.NewLine &
            "  TypeOperation varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
            "  IdEntite int NOT NULL," & Environment.NewLine &
            "  DtTermine datetime NOT NULL," & Environment.NewLine &
            "  CONSTRAINT FAC_MAINTENANCE_pk PRIMARY KEY CLUSTERED (TypeOperation, IdEntite)" & Environment.NewLine &
            "    WITH (" & Environment.NewLine &
            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
            ")" & Environment.NewLine &
            "ON [PRIMARY]")

        End Sub

    End Class

End Namespace
