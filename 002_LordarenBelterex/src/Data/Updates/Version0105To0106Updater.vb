' Moves the schema from version 105 to 106 by adding an IDAPAN column to CL_ACETO and rebuilding
' that table's insert procedure to fill it. The column is queued first, because creating a
' procedure whose INSERT names a missing column of an existing table fails. The old procedure is
' dropped before the new one is created, since CREATE PROCEDURE fails when the name is already
' taken.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0105To0106Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' The 105, 106 pair continues the chain after the 104-to-105 updater.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 105, 106)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' IDAPAN is added as varchar(7), the same type as the @IDAPAN parameter below, so
            ' values passed to the procedure are stored without conversion.
            EnqueueCreateColumn("belterex", "CL_ACETO", "IDAPAN", "varchar(7)", False)

            ' Dropping the procedure discards any permissions granted on it, unlike the ALTER used
            ' in the 103-to-104 step. Those permissions are not restored here.
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_CL_ACETO", True)
            ' The new procedure declares 28 parameters with no defaults, and @IDAPAN is added
            ' last. Every existing caller must now pass @IDAPAN, or the call fails for a missing
            ' parameter. The decimal(9, 5) parameters allow four digits before the point and five
            ' after: 12.345678 is rounded to 12.34568, and a value of 10000 or more overflows when
            ' it is passed. @DateAnalyse arrives as text and is converted with style 102, which
            ' reads yyyy.mm.dd. That layout is exactly ten characters, so it fits varchar(10).
            ' Text in another layout can fail the conversion and the insert with it, and a NULL
            ' converts to NULL.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_CL_ACETO" & Environment.NewLine &
                            "       @NUCHEP char(8)," & Environment.NewLine &
                            "       @COPACH char(2)," & Environment.NewLine &
                            "       @NUNATI varchar(12)," & Environment.NewLine &
                            "       @COPAIP char(2)," & Environment.NewLine &
                            "       @DAPAUL datetime," & Environment.NewLine &
                            "       @IDRFEC varchar(12)," & Environment.NewLine &
                            "       @ACELAC decimal(9, 5)," & Environment.NewLine &
                            "       @BHBLAC decimal(9, 5)," & Environment.NewLine &
                            "       @TBLACO decimal(9, 5)," & Environment.NewLine &
                            "       @TPLACO decimal(9, 5)," & Environment.NewLine &
                            "       @TXLACT decimal(9, 5)," & Environment.NewLine &
                            "       @DURLAC int," & Environment.NewLine &
                            "       @CORABR varchar(2)," & Environment.NewLine &
                            "       @MOTRAI varchar(1)," & Environment.NewLine &
                            "       @INDCET int," & Environment.NewLine &
                            "       @STACET varchar(1)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @SECHCL varchar(3)," & Environment.NewLine &
                            "       @NULACT smallint," & Environment.NewLine &
                            "       @COLELC smallint," & Environment.NewLine &
                            "       @ANUREE smallint," & Environment.NewLine &
                            "       @LAI24H smallint," & Environment.NewLine &
                            "       @GroupAlim varchar(2)," & Environment.NewLine &
                            "       @DateVelage datetime," & Environment.NewLine &
                            "       @DateAnalyse varchar(10)," & Environment.NewLine &
                            "       @NbVachTraites int," & Environment.NewLine &
                            "       @IDAPAN varchar(7)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.CL_ACETO" & Environment.NewLine &
                            "           (NUCHEP," & Environment.NewLine &
                            "            COPACH," & Environment.NewLine &
                            "            NUNATI," & Environment.NewLine &
                            "            COPAIP," & Environment.NewLine &
                            "            DAPAUL," & Environment.NewLine &
                            "            IDRFEC," & Environment.NewLine &
                            "            ACELAC," & Environment.NewLine &
                            "            BHBLAC," & Environment.NewLine &
                            "            TBLACO," & Environment.NewLine &
                            "            TPLACO," & Environment.NewLine &
                            "            TXLACT," & Environment.NewLine &
                            "            DURLAC," & Environment.NewLine &
                            "            CORABR," & Environment.NewLine &
                            "            MOTRAI," & Environment.NewLine &
                            "            INDCET," & Environment.NewLine &
                            "            STACET," & Environment.NewLine &
                            "            DCRE," & Environment.NewLine &
                            "            DMAJ," & Environment.NewLine &
                            "            SECHCL," & Environment.NewLine &
                            "            NULACT," & Environment.NewLine &
                            "            COLELC," & Environment.NewLine &
                            "            ANUREE," & Environment.NewLine &
                            "            LAI24H," & Environment.NewLine &
                            "            GroupAlim," & Environment.NewLine &
                            "            DateVelage," & Environment.NewLine &
                            "            DateAnalyse," & Environment.NewLine &
                            "            NbVachTraites," & Environment.NewLine &
                            "            IDAPAN)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@NUCHEP," & Environment.NewLine &
                            "            @COPACH," & Environment.NewLine &
                            "            @NUNATI," & Environment.NewLine &
                            "            @COPAIP," & Environment.NewLine &
                            "            @DAPAUL," & Environment.NewLine &
                            "            @IDRFEC," & Environment.NewLine &
                            "            @ACELAC," & Environment.NewLine &
                            "            @BHBLAC," & Environment.NewLine &
                            "            @TBLACO," & Environment.NewLine &
                            "            @TPLACO," & Environment.NewLine &
                            "            @TXLACT," & Environment.NewLine &
                            "            @DURLAC," & Environment.NewLine &
                            "            @CORABR," & Environment.NewLine &
                            "            @MOTRAI," & Environment.NewLine &
                            "            @INDCET," & Environment.NewLine &
                            "            @STACET," & Environment.NewLine &
                            "            @DCRE," & Environment.NewLine &
                            "            @DMAJ," & Environment.NewLine &
                            "            @SECHCL," & Environment.NewLine &
                            "            @NULACT," & Environment.NewLine &
                            "            @COLELC," & Environment.NewLine &
                            "            @ANUREE," & Environment.NewLine &
                            "            @LAI24H," & Environment.NewLine &
                            "            @GroupAlim," & Environment.NewLine &
                            "            @DateVelage," & Environment.NewLine &
                            "            CONVERT(datetime, @DateAnalyse, 102)," & Environment.NewLine &
                            "            @NbVachTraites," & Environment.NewLine &
                            "            @IDAPAN);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub
    End Class
End Namespace
