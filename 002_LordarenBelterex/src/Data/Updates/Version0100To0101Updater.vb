' Queues schema changes for a SQL Server database through the base updater. Three icmirroir tables
' get their primary keys rebuilt with new clustered column lists. The CL_MOUV insert procedure is
' redefined, and a date-formatting function is recreated. The constructor supplies a data worker,
' a checker and the numbers 100 and 101. FillSqlCommands only enqueues statements; they run later
' in the order queued, which the key rebuild and the function drop-then-create depend on.
Namespace Lordaren.Belterex.Data.Updates

    Friend NotInheritable Class Version0100To0101Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            ' Passes a fresh worker from BelterexDataWorker.NewInstance, a new BelterexDataChecker
            ' and the pair 100 and 101 to the base constructor.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 100, 101)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' Each key is dropped before the ALTER TABLE statements below add a constraint with
            ' the same name, because SQL Server rejects ADD CONSTRAINT when that name already
            ' exists. The new keys end with a start-date column, so rows sharing every other key
            ' column may repeat if their start dates differ.
            MyBase.EnqueueDropPrimaryKey("icmirroir.VS_NUMDET", "VS_NUMDET_pk", True)
            MyBase.EnqueueDropPrimaryKey("icmirroir.VS_NUMEXP", "VS_NUMEXP_pk", True)
            MyBase.EnqueueDropPrimaryKey("icmirroir.VS_PRD", "VS_PRD_pk", True)

            'VS_NUMDET
            MyBase.EnqueueWithInfo("ALTER TABLE icmirroir.VS_NUMDET
ADD CONSTRAINT VS_NUMDET_pk
PRIMARY KEY CLUSTERED (Pays, Detenteur, TypeNum, Numero, TdDebut)
WITH (
  PAD_INDEX = OFF,
  IGNORE_DUP_KEY = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)")

            'VS_NUMEXP
            MyBase.EnqueueWithInfo("ALTER TABLE icmirroir.VS_NUMEXP
ADD CONSTRAINT VS_NUMEXP_pk
PRIMARY KEY CLUSTERED (Pays, Cheptel, TypeNum, Numero, TdDebut)
WITH (
  PAD_INDEX = OFF,
  IGNORE_DUP_KEY = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)")

            'VS_PRD
            MyBase.EnqueueWithInfo("ALTER TABLE icmirroir.VS_PRD
ADD CONSTRAINT VS_PRD_pk
PRIMARY KEY CLUSTERED (CpCheptel, Cheptel, Espece, TDDebPr)
WITH (
  PAD_INDEX = OFF,
  IGNORE_DUP_KEY = OFF,
  STATISTICS_NORECOMPUTE = OFF,
  ALLOW_ROW_LOCKS = ON,
  ALLOW_PAGE_LOCKS = ON)")

            ' A blank @CauSort is stored as NULL. Both dates are parsed with CONVERT style 102,
            ' which expects yyyy.mm.dd text. Cheptel and Departement are cut from @UL, so a
            ' 13-character UL yields its first 8 and first 2 characters. ALTER PROCEDURE requires
            ' the procedure to exist already.
            MyBase.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_MOUV
       @Bovin varchar(12),
       @Cosu char(1),
       @DaEntr varchar(10),
       @DaSort varchar(10),
       @Mouvement char(1),
       @UL varchar(13),
       @CauSort varchar(1)
AS
BEGIN

	   IF (@CauSort='') SET @CauSort=NULL;

       INSERT INTO belterex.CL_MOUV
              (Bovin,
               DaEntr,
               DaSort,
               Mouvement,
               UL,
               Cheptel,
               Departement,
               CauSort)
            VALUES
              (@Bovin,
               CONVERT(datetime, @DaEntr, 102),
               CONVERT(datetime, @DaSort, 102),
               @Mouvement,
               @UL,
               LEFT(@UL, 8),
               LEFT(@UL, 2),
               @CauSort);

END")

            ' CREATE FUNCTION fails when dbo.fnFormatDate already exists, so it is dropped first.
            MyBase.EnqueueDropFunction("dbo", "fnFormatDate", True)
            ' Tokens are replaced longest first, so YYYY is consumed before YY, and MM before M.
            ' Month-name tokens become CHAR(1) to CHAR(3) placeholders and are expanded only at
            ' the end, so the M or D inside an inserted month name is not rewritten by the later M
            ' and D passes. For example, mask 'D Month YYYY' with 5 March 2021 gives '5 March
            ' 2021', and 'DD/MM/YYYY' gives '05/03/2021'. The month text from DATENAME follows the
            ' session language.
            MyBase.EnqueueWithInfo("--Source : https://blog.example/2009/06/11/how-to-format-datetime-date-in-sql-server-2005/
CREATE FUNCTION dbo.fnFormatDate (@Datetime DATETIME, @FormatMask VARCHAR(32))
RETURNS VARCHAR(32)
AS
BEGIN
    DECLARE @StringDate VARCHAR(32);

    SET @StringDate = @FormatMask;

    IF (CHARINDEX ('YYYY',@StringDate) > 0)
       SET @StringDate = REPLACE(@StringDate, 'YYYY',
                         DATENAME(YY, @Datetime));

    IF (CHARINDEX ('YY',@StringDate) > 0)
       SET @StringDate = REPLACE(@StringDate, 'YY',
                         RIGHT(DATENAME(YY, @Datetime),2));

    IF (CHARINDEX ('Month',@StringDate) > 0)
       SET @StringDate = REPLACE(@StringDate, 'Month',
                         CHAR(1));

    IF (CHARINDEX ('MON',@StringDate COLLATE SQL_Latin1_General_CP1_CS_AS)>0)
       SET @StringDate = REPLACE(@StringDate, 'MON',
                         CHAR(2));

    IF (CHARINDEX ('Mon',@StringDate) > 0)
       SET @StringDate = REPLACE(@StringDate, 'Mon',
                                     CHAR(3));

    IF (CHARINDEX ('MM',@StringDate) > 0)
       SET @StringDate = REPLACE(@StringDate, 'MM',
                  RIGHT('0'+CONVERT(VARCHAR,DATEPART(MM, @Datetime)),2));

    IF (CHARINDEX ('M',@StringDate) > 0)
       SET @StringDate = REPLACE(@StringDate, 'M',
                         CONVERT(VARCHAR,DATEPART(MM, @Datetime)));

    IF (CHARINDEX ('DD',@StringDate) > 0)
       SET @StringDate = REPLACE(@StringDate, 'DD',
                         RIGHT('0'+DATENAME(DD, @Datetime),2));

    IF (CHARINDEX ('D',@StringDate) > 0)
       SET @StringDate = REPLACE(@StringDate, 'D',
                                     DATENAME(DD, @Datetime));

    SET @StringDate = REPLACE(REPLACE(REPLACE(@StringDate COLLATE Latin1_General_BIN,
                      CHAR(1), DATENAME(MM, @Datetime)),
                      CHAR(2), LEFT(UPPER(DATENAME(MM, @Datetime)),3)),
                      CHAR(3), LEFT(DATENAME(MM, @Datetime),3));
	RETURN @StringDate;
END")

        End Sub

    End Class

End Namespace
