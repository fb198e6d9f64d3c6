' Adds a new muse.MS_TRG table and two stored procedures over it: one inserts a full row and the
' other reads a row by its key. FillSqlCommands queues three CREATE statements through the base
' updater's EnqueueWithInfo, in this order: the table, the insert procedure, then the lookup
' procedure. No statement is executed in this class, so running them is left to
' BaseSqlServerUpdater. The constructor gives the base class a data worker, a checker and the pair
' 93, 94. Both procedures depend on the table's column types and on its composite key.
Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' The class is Friend and NotInheritable, so it can only be created inside this assembly and
''' cannot be specialised. Everything beyond its constructor arguments and its queued SQL is
''' inherited from BaseSqlServerUpdater.
''' </summary>
Friend NotInheritable Class Version0093To0094Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater


    Public Sub New()
        ' Each updater instance gets a fresh worker from InterServicesDataWorker.NewInstance and a
        ' new checker. Its first number, 93, equals the second number that
        ' Version0092To0093Updater passes, so the two updaters form a chain.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 93, 94)
    End Sub


    ''' <summary>
    ''' This method only queues SQL text. Environment.NewLine joins the lines of each statement, and
    ''' vbTab is plain indentation inside the procedure body, so neither changes what SQL Server
    ''' executes.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

        ' The clustered primary key is the pair (CdComptabilite, IDTIGR), so one IDTIGR may appear
        ' under several accounting codes but each pair only once. French_CI_AS makes comparisons
        ' case-insensitive and accent-sensitive: under code '001', 'ab1' and 'AB1' count as the
        ' same key, while 'é' and 'e' differ. CdComptabilite must already exist as IdComptabilite
        ' in dbo.REF_COMPTABILITE. Because of NO ACTION, a referenced row cannot be deleted or
        ' have its key changed while MS_TRG rows point at it. DADESA is the only int column.
        MyBase.EnqueueWithInfo("CREATE TABLE muse.MS_TRG (" & Environment.NewLine &
                               "  [CdComptabilite] varchar(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [IDTIGR] varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [RASOCI] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [ADRES1] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [ADRES2] varchar(35) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [ADRES3] varchar(35) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [ADRES4] varchar(35) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [ADRES5] varchar(35) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [COPOST] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [VITIER] varchar(25) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [PATIER] varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                               "  [TELEPH] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [TELECO] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [NUSIRE] varchar(9) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [NUMNIC] varchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [NUMNAF] varchar(5) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [NTVINT] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [DADESA] int NOT NULL," & Environment.NewLine &
                               "  [NUDETE] varchar(14) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  [TIMAIL] varchar(100) COLLATE French_CI_AS NULL," & Environment.NewLine &
                               "  CONSTRAINT [MS_TRG_pk] PRIMARY KEY CLUSTERED ([CdComptabilite], [IDTIGR])" & Environment.NewLine &
                               "    WITH (" & Environment.NewLine &
                               "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                               "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)," & Environment.NewLine &
                               "  CONSTRAINT [MS_TRG_fk] FOREIGN KEY ([CdComptabilite])" & Environment.NewLine &
                               "  REFERENCES [dbo].[REF_COMPTABILITE] ([IdComptabilite])" & Environment.NewLine &
                               "  ON UPDATE NO ACTION" & Environment.NewLine &
                               "  ON DELETE NO ACTION" & Environment.NewLine &
                               ")" & Environment.NewLine &
                               "ON [PRIMARY]")

        ' The body is a single INSERT, so a second call with the same CdComptabilite and IDTIGR
        ' fails with a primary-key violation instead of updating the row, because IGNORE_DUP_KEY
        ' is OFF. An unknown CdComptabilite fails the foreign key. No parameter has a default, so
        ' callers must pass all twenty. NULL is accepted only for nullable columns; passing NULL
        ' for RASOCI, ADRES1, COPOST, VITIER, PATIER, DADESA or either key column makes the insert
        ' fail. Each parameter's type and length mirror its column.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE muse.sp_Sync_MS_TRG" & Environment.NewLine &
                               "    @CdComptabilite varchar(3)," & Environment.NewLine &
                               "    @IDTIGR varchar(15)," & Environment.NewLine &
                               "    @RASOCI varchar(30)," & Environment.NewLine &
                               "    @ADRES1 varchar(35)," & Environment.NewLine &
                               "    @ADRES2 varchar(35)," & Environment.NewLine &
                               "    @ADRES3 varchar(35)," & Environment.NewLine &
                               "    @ADRES4 varchar(35)," & Environment.NewLine &
                               "    @ADRES5 varchar(35)," & Environment.NewLine &
                               "    @COPOST varchar(5)," & Environment.NewLine &
                               "    @VITIER varchar(25)," & Environment.NewLine &
                               "    @PATIER varchar(20)," & Environment.NewLine &
                               "    @TELEPH varchar(20)," & Environment.NewLine &
                               "    @TELECO varchar(20)," & Environment.NewLine &
                               "    @NUSIRE varchar(9)," & Environment.NewLine &
                               "    @NUMNIC varchar(5)," & Environment.NewLine &
                               "    @NUMNAF varchar(5)," & Environment.NewLine &
                               "    @NTVINT varchar(20)," & Environment.NewLine &
                               "    @DADESA int," & Environment.NewLine &
                               "    @NUDETE varchar(14)," & Environment.NewLine &
                               "    @TIMAIL varchar(100)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               Environment.NewLine &
                               vbTab & "INSERT INTO muse.MS_TRG" & Environment.NewLine &
                               "    " & vbTab & "(CdComptabilite," & Environment.NewLine &
                               "         IDTIGR," & Environment.NewLine &
                               "         RASOCI," & Environment.NewLine &
                               "         ADRES1," & Environment.NewLine &
                               "         ADRES2," & Environment.NewLine &
                               "         ADRES3," & Environment.NewLine &
                               "         ADRES4," & Environment.NewLine &
                               "         ADRES5," & Environment.NewLine &
                               "         COPOST," & Environment.NewLine &
                               "         VITIER," & Environment.NewLine &
                               "         PATIER," & Environment.NewLine &
                               "         TELEPH," & Environment.NewLine &
                               "         TELECO," & Environment.NewLine &
                               "         NUSIRE," & Environment.NewLine &
                               "         NUMNIC," & Environment.NewLine &
                               "         NUMNAF," & Environment.NewLine &
                               "         NTVINT," & Environment.NewLine &
                               "         DADESA," & Environment.NewLine &
                               "         NUDETE," & Environment.NewLine &
                               "         TIMAIL)" & Environment.NewLine &
                               "   " & vbTab & "VALUES" & Environment.NewLine &
                               "    " & vbTab & "(@CdComptabilite," & Environment.NewLine &
                               "         @IDTIGR," & Environment.NewLine &
                               "         @RASOCI," & Environment.NewLine &
                               "         @ADRES1," & Environment.NewLine &
                               "         @ADRES2," & Environment.NewLine &
                               "         @ADRES3," & Environment.NewLine &
                               "         @ADRES4," & Environment.NewLine &
                               "         @ADRES5," & Environment.NewLine &
                               "         @COPOST," & Environment.NewLine &
                               "         @VITIER," & Environment.NewLine &
                               "         @PATIER," & Environment.NewLine &
                               "         @TELEPH," & Environment.NewLine &
                               "         @TELECO," & Environment.NewLine &
                               "         @NUSIRE," & Environment.NewLine &
                               "         @NUMNIC," & Environment.NewLine &
                               "         @NUMNAF," & Environment.NewLine &
                               "         @NTVINT," & Environment.NewLine &
                               "         @DADESA," & Environment.NewLine &
                               "         @NUDETE," & Environment.NewLine &
                               "         @TIMAIL);" & Environment.NewLine &
                               Environment.NewLine &
                               "END")

        ' Both key columns are matched, so the result holds at most one row, or an empty result
        ' set when the pair is absent. The comparison uses the column collation, so 'AB1' finds a
        ' row stored as 'ab1'. SELECT * returns columns in table declaration order, so any reader
        ' that indexes by position depends on the CREATE TABLE column order.
        MyBase.EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_TRG_Pk" & Environment.NewLine &
                               "       @CdComptabilite varchar(3)," & Environment.NewLine &
                               "       @IDTIGR varchar(15)" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT * FROM muse.MS_TRG" & Environment.NewLine &
                               "     WHERE ((CdComptabilite=@CdComptabilite) and (IDTIGR=@IDTIGR));" & Environment.NewLine &
                               "END")

    End Sub

End Class
End Namespace
