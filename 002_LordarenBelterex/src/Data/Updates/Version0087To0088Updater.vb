Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Upgrade step 87 to 88: changes the type of RFVADU.DADEVA and adds the CIRA table with its
    ''' insert procedure.
    ''' </summary>
    Friend NotInheritable Class Version0087To0088Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Each new step creates its own BelterexDataChecker and takes its worker from
        ''' BelterexDataWorker.NewInstance, and it queues nothing itself because FillSqlCommands
        ''' queues the commands. In the CIRA procedure queued there, Mort and Derogataire arrive as
        ''' char(1) and become 1 only for 'O'. 'N', any other letter or NULL gives 0, because a NULL
        ''' comparison is not true and falls to ELSE. NuAnim loses trailing spaces before the
        ''' insert, so 'AB12  ' is stored as 'AB12'. A second call with the same five key values
        ''' fails on CIRA_pk because IGNORE_DUP_KEY is OFF, and French_CI_AS makes 'ab12' equal to
        ''' 'AB12'.
        ''' </summary>
        Public Sub New()
            ' 87 and 88 must match the class name and the starting version of the following step.
            MyBase.New(BelterexDataWorker.NewInstance, _
                        New BelterexDataChecker, 87, 88)
        End Sub

        ''' <summary>
        ''' Changing DADEVA to datetime converts the values already stored. A single value SQL
        ''' Server cannot read as a date makes the statement fail and stops this step.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            '--- Les problemes d'import des vaches allaitantes sont lies au format d'import Belterex
            '--- atypique (Date en 999) dans le fichier RFVADU.
            Enqueue("ALTER TABLE belterex.RFVADU ALTER COLUMN DADEVA datetime;")

            '-- CIRA
            EnqueueWithInfo("CREATE TABLE belterex.CIRA (" & Environment.NewLine & _
                            "  Identifiant varchar(20) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                            "  CpAnim char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                            "  NuAnim varchar(14) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                            "  TypNum char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                            "  Espece char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine & _
                            "  Cause char(1) COLLATE French_CI_AS NULL," & Environment.NewLine & _
                            "  Mort bit NOT NULL," & Environment.NewLine & _
                            "  Derogataire bit NOT NULL," & Environment.NewLine & _
                            "  CONSTRAINT CIRA_pk PRIMARY KEY CLUSTERED (Identifiant, CpAnim, NuAnim, TypNum, Espece)" & Environment.NewLine & _
                            "    WITH (" & Environment.NewLine & _
                            "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine & _
                            "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine & _
                            ")" & Environment.NewLine & _
                            "ON BELTEREX")

            '-- Stored procedure sp_SPTBCH_VS_CIRA
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_CIRA" & Environment.NewLine & _
                            "      @Identifiant varchar(20)," & Environment.NewLine & _
                            "      @CpAnim char(2)," & Environment.NewLine & _
                            "      @NuAnim varchar(14)," & Environment.NewLine & _
                            "      @TypNum char(1)," & Environment.NewLine & _
                            "      @Espece char(1)," & Environment.NewLine & _
                            "      @Cause char(1)," & Environment.NewLine & _
                            "      @Mort char(1)," & Environment.NewLine & _
                            "      @Derogataire char(1)" & Environment.NewLine & _
                            "AS" & Environment.NewLine & _
                            "BEGIN" & Environment.NewLine & Environment.NewLine & _
                            "    DECLARE @bMort bit;" & Environment.NewLine & _
                            "    IF (@Mort='O')" & Environment.NewLine & _
                            "       SET @bMort=1;" & Environment.NewLine & _
                            "    ELSE" & Environment.NewLine & _
                            "       SET @bMort=0;" & Environment.NewLine & Environment.NewLine & _
                            "    DECLARE @bDerogataire bit;" & Environment.NewLine & _
                            "    IF (@Derogataire='O')" & Environment.NewLine & _
                            "       SET @bDerogataire=1;" & Environment.NewLine & _
                            "    ELSE" & Environment.NewLine & _
                            "       SET @bDerogataire=0;" & Environment.NewLine & Environment.NewLine & _
                            "    INSERT INTO belterex.CIRA" & Environment.NewLine & _
                            "        (Identifiant," & Environment.NewLine & _
                            "         CpAnim," & Environment.NewLine & _
                            "         NuAnim," & Environment.NewLine & _
                            "         TypNum," & Environment.NewLine & _
                            "         Espece," & Environment.NewLine & _
                            "         Cause," & Environment.NewLine & _
                            "         Mort," & Environment.NewLine & _
                            "         Derogataire)" & Environment.NewLine & _
                            "    VALUES" & Environment.NewLine & _
                            "        (@Identifiant," & Environment.NewLine & _
                            "         @CpAnim," & Environment.NewLine & _
                            "         RTRIM(@NuAnim)," & Environment.NewLine & _
                            "         @TypNum," & Environment.NewLine & _
                            "         @Espece," & Environment.NewLine & _
                            "         @Cause," & Environment.NewLine & _
                            "         @bMort," & Environment.NewLine & _
                            "         @bDerogataire);" & Environment.NewLine & Environment.NewLine & _
                            "END")

        End Sub

    End Class
End Namespace
