Namespace Lordaren.Belterex.Data.Updates
''' <summary>
''' Moves the schema from version 3 to 4 by queuing the creation of the CL_AGTS and CL_UL tables,
''' their indexes and their insert procedures.
''' </summary>
Friend NotInheritable Class Version0003To0004Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' The constructor takes no arguments, so the whole configuration of this step is fixed here:
    ''' the base class receives a worker obtained from BelterexDataWorker.NewInstance, a freshly
    ''' created BelterexDataChecker and the version pair, and this class sets nothing further on it
    ''' afterwards.
    ''' </summary>
    Public Sub New()
        ' 3 and 4 are the schema versions this step goes from and to.
        MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 3, 4)
    End Sub

    ''' <summary>
    ''' Each table is fully set up (table, then indexes, then procedure) before the next one. The
    ''' two tables hold no reference to each other, so their order does not matter.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        ' Both helpers only enqueue statements and execute nothing themselves. What reaches the
        ' database, and in what sequence, is decided by the order in which the statements are
        ' enqueued. Swapping these two calls would change only which table appears first in the
        ' queue.
        Maj_CL_AGTS()
        ' CL_UL carries SectCL and Departement columns of the same types and collation as the
        ' CL_AGTS key. No foreign key is declared between them, though, so a CL_UL row may name a
        ' sector and department pair that has no CL_AGTS row, and inserting into either table
        ' never checks the other.
        Maj_CL_UL()
    End Sub

    ''' <summary>
    ''' Four statements are queued here, and each is a separate entry rather than one concatenated
    ''' script. In SQL Server, CREATE PROCEDURE must be the only statement in its batch. The table
    ''' comes first because CREATE INDEX needs the table to exist already. The statements have no IF
    ''' NOT EXISTS guard, so against a database that already holds CL_AGTS or the procedure, the
    ''' CREATE fails. The belterex schema and the BELTEREX filegroup must exist before this runs, or
    ''' the CREATE TABLE fails.
    ''' </summary>
    Private Sub Maj_CL_AGTS()
        ' Rows are keyed by sector and department together, so the same SectCL may recur across
        ' departments but each pair may appear only once. Under French_CI_AS, key values differing
        ' only in letter case count as duplicates, while accented and unaccented letters stay
        ' distinct. The table is placed on the BELTEREX filegroup.
        EnqueueWithInfo("CREATE TABLE [belterex].[CL_AGTS] (" & Environment.NewLine &
                        "  [Actif] bit NOT NULL," & Environment.NewLine &
                        "  [Adr1] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Adr2] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Autres] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Civ] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Commune] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Copost] varchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Email] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Fax] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Lacto] int NULL," & Environment.NewLine &
                        "  [Libsec] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Nom] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [SectCL] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Tel1] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Tel2] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Departement] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  CONSTRAINT [CL_AGTS_pk] PRIMARY KEY CLUSTERED ([SectCL], [Departement])" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [BELTEREX]")

        ' Secondary indexes for lookups by active flag and sector label; the clustered key already
        ' covers SectCL and Departement.
        EnqueueCreateIndex("belterex.CL_AGTS", "CL_AGTS_idx", "[Actif]", "INDEX")
        ' Libsec is nullable, so rows without a sector label are still held in this index under
        ' NULL. Because the column uses French_CI_AS, equality and range searches through the
        ' index ignore letter case: a search for 'Nord' finds rows stored as 'NORD' or 'nord',
        ' while 'Orléans' and 'Orleans' stay distinct. The index on Actif just above covers a bit
        ' column with at most two non-null values, so it separates active from inactive rows and
        ' nothing finer.
        EnqueueCreateIndex("belterex.CL_AGTS", "CL_AGTS_idx2", "[Libsec]", "INDEX")

        ' The insert procedure takes the active flag as text: 'ACTIF' stores 1 and 'NON ACTIF'
        ' stores 0, and varchar(9) is exactly the length of 'NON ACTIF'. Any other value,
        ' including NULL, leaves @bActif NULL, and the insert then fails because Actif is NOT
        ' NULL. Nom, SectCL and Departement must also be non-null.
        EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_AGTS" & Environment.NewLine &
                        "      @Actif varchar(9)," & Environment.NewLine &
                        "      @Adr1 varchar(30)," & Environment.NewLine &
                        "      @Adr2 varchar(30)," & Environment.NewLine &
                        "      @Autres varchar(20)," & Environment.NewLine &
                        "      @Civ varchar(4)," & Environment.NewLine &
                        "      @Commune varchar(30)," & Environment.NewLine &
                        "      @Copost varchar(5)," & Environment.NewLine &
                        "      @Email varchar(50)," & Environment.NewLine &
                        "      @Fax varchar(20)," & Environment.NewLine &
                        "      @Lacto int," & Environment.NewLine &
                        "      @Libsec varchar(30)," & Environment.NewLine &
                        "      @Nom varchar(30)," & Environment.NewLine &
                        "      @SectCL varchar(3)," & Environment.NewLine &
                        "      @Tel1 varchar(20)," & Environment.NewLine &
                        "      @Tel2 varchar(20)," & Environment.NewLine &
                        "      @Departement varchar(2)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine & Environment.NewLine &
                        "     DECLARE @bActif bit;" & Environment.NewLine & Environment.NewLine &
                        "     IF (@Actif='ACTIF') SET @bActif=1;" & Environment.NewLine &
                        "     IF (@Actif='NON ACTIF') SET @bActif=0;" & Environment.NewLine & Environment.NewLine &
                        "     INSERT INTO belterex.CL_AGTS" & Environment.NewLine &
                        "           (Actif," & Environment.NewLine &
                        "            Adr1," & Environment.NewLine &
                        "            Adr2," & Environment.NewLine &
                        "            Autres," & Environment.NewLine &
                        "            Civ," & Environment.NewLine &
                        "            Commune," & Environment.NewLine &
                        "            Copost," & Environment.NewLine &
                        "            Email," & Environment.NewLine &
                        "            Fax," & Environment.NewLine &
                        "            Lacto," & Environment.NewLine &
                        "            Libsec," & Environment.NewLine &
                        "            Nom," & Environment.NewLine &
                        "            SectCL," & Environment.NewLine &
                        "            Tel1," & Environment.NewLine &
                        "            Tel2," & Environment.NewLine &
                        "            Departement)" & Environment.NewLine &
                        "     VALUES" & Environment.NewLine &
                        "           (@bActif," & Environment.NewLine &
                        "            @Adr1," & Environment.NewLine &
                        "            @Adr2," & Environment.NewLine &
                        "            @Autres," & Environment.NewLine &
                        "            @Civ," & Environment.NewLine &
                        "            @Commune," & Environment.NewLine &
                        "            @Copost," & Environment.NewLine &
                        "            @Email," & Environment.NewLine &
                        "            @Fax," & Environment.NewLine &
                        "            @Lacto," & Environment.NewLine &
                        "            @Libsec," & Environment.NewLine &
                        "            @Nom," & Environment.NewLine &
                        "            @SectCL," & Environment.NewLine &
                        "            @Tel1," & Environment.NewLine &
                        "            @Tel2," & Environment.NewLine &
                        "            @Departement);" & Environment.NewLine & Environment.NewLine &
                        "END")
    End Sub

    ''' <summary>
    ''' Builds the farm-unit table, keyed by unit and creation date, with four lookup indexes and an
    ''' insert procedure.
    ''' </summary>
    Private Sub Maj_CL_UL()
        ' The key (UL, TDaCrea) lets one unit have several rows as long as their creation dates
        ' differ. Cheptel is filled by the procedure from UL rather than by callers; being
        ' char(8), it is padded with spaces when UL is shorter than 8 characters.
        EnqueueWithInfo("CREATE TABLE [belterex].[CL_UL] (" & Environment.NewLine &
                        "  [AdhCIA] bit NULL," & Environment.NewLine &
                        "  [AdhCL] bit NOT NULL," & Environment.NewLine &
                        "  [AdhFil] bit NOT NULL," & Environment.NewLine &
                        "  [AdhGDS] bit NOT NULL," & Environment.NewLine &
                        "  [AdhUPRA1] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [AdhUPRA2] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [BorInf] int NULL," & Environment.NewLine &
                        "  [BorSup] int NULL," & Environment.NewLine &
                        "  [CodCLEF] bit NULL," & Environment.NewLine &
                        "  [CodLaiterie] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [CodNbTraiObSer] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [CodPreRobTrai] bit NOT NULL," & Environment.NewLine &
                        "  [CodRespMesur] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [CodTypAdh] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Fax1] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Fax2] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [GrouAli] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [GrouPro] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [HeuTraiMat] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [HeuTraiSoi] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [LibGrou] varchar(35) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [LibLaite] varchar(35) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [LibTypAdh] varchar(35) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [LibTypInstal] varchar(35) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [LibZone] varchar(35) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [NatureContrat] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [NbPass] tinyint NOT NULL," & Environment.NewLine &
                        "  [NbPostTrai] tinyint NULL," & Environment.NewLine &
                        "  [SectCL] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [TDaCes] datetime NULL," & Environment.NewLine &
                        "  [TDaCrea] datetime NOT NULL," & Environment.NewLine &
                        "  [TDaValCLEF] datetime NULL," & Environment.NewLine &
                        "  [TypInstal] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [UL] varchar(13) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [ZoneCL] varchar(2) COLLATE French_CI_AS NULL," & Environment.NewLine &
                        "  [Departement] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                        "  CONSTRAINT [CL_UL_pk] PRIMARY KEY CLUSTERED ([UL], [TDaCrea])" & Environment.NewLine &
                        ")" & Environment.NewLine &
                        "ON [BELTEREX]")

        ' These support filtering by membership type, herd, department and sector, none of which
        ' lead the clustered key.
        EnqueueCreateIndex("belterex.CL_UL", "CL_UL_idx", "[CodTypAdh]", "INDEX")
        ' Cheptel is always derived as the first eight characters of UL, so every unit whose
        ' identifier shares those characters falls under the same index key. For example, UL
        ' values '1234567800001' and '1234567899999' both store Cheptel '12345678', and one lookup
        ' by herd returns rows for both units. A short UL such as '1234' is stored as '1234'
        ' followed by four spaces. SQL Server ignores trailing spaces in string equality, so a
        ' search for '1234' still matches it.
        EnqueueCreateIndex("belterex.CL_UL", "CL_UL_idx2", "[Cheptel]", "INDEX")
        ' Departement is varchar(2) and NOT NULL, so every CL_UL row has an entry in this index.
        ' The clustered key leads with UL, and without this index a filter on department alone
        ' would scan the whole table. Case is ignored here too under French_CI_AS, so lettered
        ' department codes match whatever their case.
        EnqueueCreateIndex("belterex.CL_UL", "CL_UL_idx3", "[Departement]", "INDEX")
        ' SectCL and Departement are indexed separately, not as one composite key. A query
        ' filtering on both may use either index or combine them, but neither index alone orders
        ' rows by the pair the way the CL_AGTS primary key does.
        EnqueueCreateIndex("belterex.CL_UL", "CL_UL_idx4", "[SectCL]", "INDEX")

        ' Flags arrive as one-character strings and are converted implicitly to bit, so '1' and
        ' '0' work and a non-numeric character fails the call. AdhCL, AdhFil, AdhGDS,
        ' CodPreRobTrai, CodNbTraiObSer, CodRespMesur and NatureContrat are NOT NULL, so NULL
        ' values for them fail the insert. NbPass and NbPostTrai arrive as int but are stored as
        ' tinyint, so values outside 0 to 255 raise an overflow error. The three date parameters
        ' are yyyy.mm.dd text (style 102, 10 characters) converted to datetime. NULL stays NULL,
        ' except for TDaCrea, which is NOT NULL and part of the key. Cheptel is not a parameter
        ' but LEFT(@UL, 8): a 13-character UL keeps its first 8 characters, and a NULL UL fails
        ' the insert.
        EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_UL" & Environment.NewLine &
                        "      @AdhCIA varchar(1)," & Environment.NewLine &
                        "      @AdhCL varchar(1)," & Environment.NewLine &
                        "      @AdhFil varchar(1)," & Environment.NewLine &
                        "      @AdhGDS varchar(1)," & Environment.NewLine &
                        "      @AdhUPRA1 varchar(2)," & Environment.NewLine &
                        "      @AdhUPRA2 varchar(2)," & Environment.NewLine &
                        "      @BorInf int," & Environment.NewLine &
                        "      @BorSup int," & Environment.NewLine &
                        "      @CodCLEF varchar(1)," & Environment.NewLine &
                        "      @CodLaiterie varchar(2)," & Environment.NewLine &
                        "      @CodNbTraiObSer char(1)," & Environment.NewLine &
                        "      @CodPreRobTrai char(1)," & Environment.NewLine &
                        "      @CodRespMesur char(1)," & Environment.NewLine &
                        "      @CodTypAdh varchar(1)," & Environment.NewLine &
                        "      @Fax1 varchar(20)," & Environment.NewLine &
                        "      @Fax2 varchar(20)," & Environment.NewLine &
                        "      @GrouAli varchar(2)," & Environment.NewLine &
                        "      @GrouPro varchar(2)," & Environment.NewLine &
                        "      @HeuTraiMat varchar(4)," & Environment.NewLine &
                        "      @HeuTraiSoi varchar(4)," & Environment.NewLine &
                        "      @LibGrou varchar(35)," & Environment.NewLine &
                        "      @LibLaite varchar(35)," & Environment.NewLine &
                        "      @LibTypAdh varchar(35)," & Environment.NewLine &
                        "      @LibTypInstal varchar(35)," & Environment.NewLine &
                        "      @LibZone varchar(35)," & Environment.NewLine &
                        "      @NatureContrat varchar(1)," & Environment.NewLine &
                        "      @NbPass int," & Environment.NewLine &
                        "      @NbPostTrai int," & Environment.NewLine &
                        "      @SectCL varchar(3)," & Environment.NewLine &
                        "      @TDaCes varchar(10)," & Environment.NewLine &
                        "      @TDaCrea varchar(10)," & Environment.NewLine &
                        "      @TDaValCLEF varchar(10)," & Environment.NewLine &
                        "      @TypInstal varchar(2)," & Environment.NewLine &
                        "      @UL varchar(13)," & Environment.NewLine &
                        "      @ZoneCL varchar(2)," & Environment.NewLine &
                        "      @Departement varchar(2)" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine & Environment.NewLine &
                        "     INSERT INTO belterex.CL_UL" & Environment.NewLine &
                        "           (AdhCIA," & Environment.NewLine &
                        "            AdhCL," & Environment.NewLine &
                        "            AdhFil," & Environment.NewLine &
                        "            AdhGDS," & Environment.NewLine &
                        "            AdhUPRA1," & Environment.NewLine &
                        "            AdhUPRA2," & Environment.NewLine &
                        "            BorInf," & Environment.NewLine &
                        "            BorSup," & Environment.NewLine &
                        "            CodCLEF," & Environment.NewLine &
                        "            CodLaiterie," & Environment.NewLine &
                        "            CodNbTraiObSer," & Environment.NewLine &
                        "            CodPreRobTrai," & Environment.NewLine &
                        "            CodRespMesur," & Environment.NewLine &
                        "            CodTypAdh," & Environment.NewLine &
                        "            Fax1," & Environment.NewLine &
                        "            Fax2," & Environment.NewLine &
                        "            GrouAli," & Environment.NewLine &
                        "            GrouPro," & Environment.NewLine &
                        "            HeuTraiMat," & Environment.NewLine &
                        "            HeuTraiSoi," & Environment.NewLine &
                        "            LibGrou," & Environment.NewLine &
                        "            LibLaite," & Environment.NewLine &
                        "            LibTypAdh," & Environment.NewLine &
                        "            LibTypInstal," & Environment.NewLine &
                        "            LibZone," & Environment.NewLine &
                        "            NatureContrat," & Environment.NewLine &
                        "            NbPass," & Environment.NewLine &
                        "            NbPostTrai," & Environment.NewLine &
                        "            SectCL ," & Environment.NewLine &
                        "            TDaCes," & Environment.NewLine &
                        "            TDaCrea," & Environment.NewLine &
                        "            TDaValCLEF," & Environment.NewLine &
                        "            TypInstal," & Environment.NewLine &
                        "            UL," & Environment.NewLine &
                        "            ZoneCL," & Environment.NewLine &
                        "            Departement," & Environment.NewLine &
                        "            Cheptel)" & Environment.NewLine &
                        "     VALUES" & Environment.NewLine &
                        "           (@AdhCIA," & Environment.NewLine &
                        "            @AdhCL," & Environment.NewLine &
                        "            @AdhFil," & Environment.NewLine &
                        "            @AdhGDS," & Environment.NewLine &
                        "            @AdhUPRA1," & Environment.NewLine &
                        "            @AdhUPRA2," & Environment.NewLine &
                        "            @BorInf," & Environment.NewLine &
                        "            @BorSup," & Environment.NewLine &
                        "            @CodCLEF," & Environment.NewLine &
                        "            @CodLaiterie," & Environment.NewLine &
                        "            @CodNbTraiObSer," & Environment.NewLine &
                        "            @CodPreRobTrai," & Environment.NewLine &
                        "            @CodRespMesur," & Environment.NewLine &
                        "            @CodTypAdh," & Environment.NewLine &
                        "            @Fax1," & Environment.NewLine &
                        "            @Fax2," & Environment.NewLine &
                        "            @GrouAli," & Environment.NewLine &
                        "            @GrouPro," & Environment.NewLine &
                        "            @HeuTraiMat," & Environment.NewLine &
                        "            @HeuTraiSoi," & Environment.NewLine &
                        "            @LibGrou," & Environment.NewLine &
                        "            @LibLaite," & Environment.NewLine &
                        "            @LibTypAdh," & Environment.NewLine &
                        "            @LibTypInstal," & Environment.NewLine &
                        "            @LibZone," & Environment.NewLine &
                        "            @NatureContrat," & Environment.NewLine &
                        "            @NbPass," & Environment.NewLine &
                        "            @NbPostTrai," & Environment.NewLine &
                        "            @SectCL ," & Environment.NewLine &
                        "            CONVERT(datetime, @TDaCes, 102)," & Environment.NewLine &
                        "            CONVERT(datetime, @TDaCrea, 102)," & Environment.NewLine &
                        "            CONVERT(datetime, @TDaValCLEF, 102)," & Environment.NewLine &
                        "            @TypInstal," & Environment.NewLine &
                        "            @UL," & Environment.NewLine &
                        "            @ZoneCL," & Environment.NewLine &
                        "            @Departement," & Environment.NewLine &
                        "            LEFT(@UL, 8));" & Environment.NewLine & Environment.NewLine &
                        "END")
    End Sub

End Class
End Namespace
