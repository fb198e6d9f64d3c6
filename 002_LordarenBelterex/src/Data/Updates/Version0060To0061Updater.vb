' Queues a fixed sequence of SQL Server statements that removes the Departement column from
' belterex.CL_AGTS and brings the objects built on that table into line with it. The sequence
' drops dbo.V_ADRESSE, drops and rebuilds the CL_AGTS primary key around the column removal, and
' alters three stored procedures that read or write the table. It then recreates V_ADRESSE and
' creates belterex.V_ELEVEURS_CL_ACTIFS. The constructor gives the base class its data worker, its
' checker and the numbers 60 and 61, and everything past filling the queue is left to
' BaseSqlServerUpdater. The queue order matters because each statement relies on the ones before
' it.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Adds only a constructor and the command list; all other behaviour is inherited from
    ''' BaseSqlServerUpdater.
    ''' </summary>
    Friend NotInheritable Class Version0060To0061Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' Each instance gets a worker from BelterexDataWorker.NewInstance and its own new
            ' BelterexDataChecker; 60 and 61 are the version pair also named by the class, and
            ' Version0062To0063Updater follows the same pattern with 62 and 63.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 60, 61)
        End Sub

        ''' <summary>
        ''' Statements are queued in the order they must run: objects that depend on CL_AGTS are
        ''' removed before the table changes and are rebuilt or altered after it, so reordering
        ''' these calls can make a later statement fail.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' The view is dropped before CL_AGTS is touched and recreated near the end of this
            ' method. The recreated view is WITH SCHEMABINDING over CL_AGTS, and SQL Server
            ' refuses to drop or alter columns that such a view references, so the table changes
            ' must sit between the drop and the create. The new view unions agents with
            ' belterex.ADR rows whose Departement is '67'. Agents whose LibRegion starts with '67'
            ' appear with CpCheptel 'FR', a NULL TDFin and Cheptel 'CL' + SectCL, so SectCL 'A12'
            ' gives 'CLA12'. UNION removes rows that are identical across both halves.
            EnqueueDropView("dbo.V_ADRESSE", False)

            ' The key is removed before the column drop and rebuilt afterwards, because SQL Server
            ' will not drop a column that a constraint or its index still uses.
            EnqueueDropPrimaryKey("belterex.CL_AGTS", "CL_AGTS_pk", False)

            ' After this step nothing queued in this method reads CL_AGTS.Departement;
            ' V_ELEVEURS_CL_ACTIFS takes Departement from ADR instead.
            EnqueueDropColumn("belterex", "CL_AGTS", "Departement", False)

            ' The rebuilt key covers SectCL alone, so creating it fails if existing rows share a
            ' SectCL value. From here on each SectCL identifies at most one agent. sp_get_CL_AGTS,
            ' altered below with SELECT * filtered on SectCL, returns zero or one row without
            ' Departement. sp_getcol_CL_AGTS returns every agent in SectCL order. The joins on
            ' SectCL in the new views match at most one agent per row.
            EnqueueCreatePrimaryKey("belterex.CL_AGTS", "CL_AGTS_pk", "SectCL", "BELTEREX")


            ' The insert procedure has nineteen parameters, one per remaining column, in the same
            ' order as the INSERT list, and none for Departement. @Actif arrives as text and is
            ' turned into a bit: 'ACTIF' gives 1, 'NON ACTIF' gives 0, and a value matching
            ' neither, NULL included, leaves @bActif at its declared NULL, which is then inserted.
            ' An @SectCL already in the table now fails on the primary key.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_AGTS" & Environment.NewLine &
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
                            "      @Region varchar(3)," & Environment.NewLine &
                            "      @LibRegion varchar(35)," & Environment.NewLine &
                            "      @TypAgt varchar(1)," & Environment.NewLine &
                            "      @RespSect varchar(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     DECLARE @bActif bit;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@Actif='ACTIF') SET @bActif=1;" & Environment.NewLine &
                            "     IF (@Actif='NON ACTIF') SET @bActif=0;" & Environment.NewLine &
                            Environment.NewLine &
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
                            "            Region," & Environment.NewLine &
                            "            LibRegion," & Environment.NewLine &
                            "            TypAgt," & Environment.NewLine &
                            "            RespSect)" & Environment.NewLine &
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
                            "            @Region," & Environment.NewLine &
                            "            @LibRegion," & Environment.NewLine &
                            "            @TypAgt," & Environment.NewLine &
                            "            @RespSect);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            '--End

            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_CL_AGTS" & Environment.NewLine &
                           "       @SectCL char(3)" & Environment.NewLine &
                           "AS" & Environment.NewLine &
                           "BEGIN" & Environment.NewLine &
                           Environment.NewLine &
                           "     SELECT * FROM belterex.CL_AGTS" & Environment.NewLine &
                           "     WHERE SectCL=@SectCL;" & Environment.NewLine &
                           Environment.NewLine &
                           "END")
            '--End

            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_CL_AGTS" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     SELECT * FROM belterex.CL_AGTS" & Environment.NewLine &
                            "     ORDER BY SectCL ASC;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            '--End

            EnqueueWithInfo("CREATE VIEW dbo.V_ADRESSE" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "SELECT 'FR' AS CpCheptel," & Environment.NewLine &
                            "       'CL' + SectCL AS Cheptel," & Environment.NewLine &
                            "       Civ AS Civil," & Environment.NewLine &
                            "       Nom AS Nom," & Environment.NewLine &
                            "       Tel1 AS Tel1," & Environment.NewLine &
                            "       Tel2 AS Tel2," & Environment.NewLine &
                            "       Fax AS Fax," & Environment.NewLine &
                            "       Adr1 AS Adresse," & Environment.NewLine &
                            "       Adr2 AS Adresse2," & Environment.NewLine &
                            "       Copost AS CPostal," & Environment.NewLine &
                            "       Commune AS Commune," & Environment.NewLine &
                            "       NULL AS TDFin" & Environment.NewLine &
                            "FROM belterex.CL_AGTS WHERE LibRegion like '67%'" & Environment.NewLine &
                            "UNION" & Environment.NewLine &
                            "SELECT CpCheptel," & Environment.NewLine &
                            "       Cheptel," & Environment.NewLine &
                            "       Civil," & Environment.NewLine &
                            "       Nom," & Environment.NewLine &
                            "       Tel1," & Environment.NewLine &
                            "       Tel2," & Environment.NewLine &
                            "       Fax," & Environment.NewLine &
                            "       Adresse," & Environment.NewLine &
                            "       Adresse2," & Environment.NewLine &
                            "       CPostal," & Environment.NewLine &
                            "       Commune," & Environment.NewLine &
                            "       TDFin" & Environment.NewLine &
                            "FROM belterex.ADR WHERE Departement='67'")

            ' Lists the CL_UL units with no TDaCes, each with its ADR address and its agent. The
            ' INNER JOIN on Cheptel drops units that have no ADR row, while the LEFT JOIN on
            ' SectCL keeps units without an agent, giving NULL SectCL and NomControleur.
            ' NomControleur is LTRIM(Civ + ' ' + Nom): Civ 'M' and Nom 'ABC' give 'M ABC', and an
            ' empty Civ gives 'ABC' once the leading space is trimmed. With SQL Server's default
            ' null concatenation, a NULL Civ makes it NULL. Schema binding requires the two-part
            ' names and explicit column list used here.
            EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_CL_ACTIFS" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT ad.Departement," & Environment.NewLine &
                            "  	     ad.CpCheptel," & Environment.NewLine &
                            "         ad.Cheptel," & Environment.NewLine &
                            "         ad.Civil," & Environment.NewLine &
                            "         ad.Nom," & Environment.NewLine &
                            "         ad.Adresse," & Environment.NewLine &
                            "         ad.Adresse2," & Environment.NewLine &
                            "         ad.CPostal," & Environment.NewLine &
                            "         ad.Commune," & Environment.NewLine &
                            "         u.UL," & Environment.NewLine &
                            "         u.TDaCrea," & Environment.NewLine &
                            "         u.NatureContrat," & Environment.NewLine &
                            "         u.CodRespMesur," & Environment.NewLine &
                            "         u.CodNbTraiObSer," & Environment.NewLine &
                            "         u.NbPass," & Environment.NewLine &
                            "         u.CodPreRobTrai," & Environment.NewLine &
                            "         u.TDaValRobot," & Environment.NewLine &
                            "         u.CodCLEF," & Environment.NewLine &
                            "         u.TDaValCLEF," & Environment.NewLine &
                            "         u.CodTypAdh," & Environment.NewLine &
                            "         u.LibTypAdh," & Environment.NewLine &
                            "         u.BorInf," & Environment.NewLine &
                            "         u.BorSup," & Environment.NewLine &
                            "         u.TypInstal," & Environment.NewLine &
                            "         u.LibTypInstal," & Environment.NewLine &
                            "         u.NbPostTrai," & Environment.NewLine &
                            "         u.HeuTraiMat," & Environment.NewLine &
                            "         u.HeuTraiSoi," & Environment.NewLine &
                            "         u.CodLaiterie," & Environment.NewLine &
                            "         u.LibLaite," & Environment.NewLine &
                            "         u.GrouAli," & Environment.NewLine &
                            "         u.LibGrou," & Environment.NewLine &
                            "         u.GrouPro," & Environment.NewLine &
                            "         u.ZoneCL," & Environment.NewLine &
                            "         u.LibZone," & Environment.NewLine &
                            "         u.Region," & Environment.NewLine &
                            "         u.LibRegion," & Environment.NewLine &
                            "         u.LeucoFax1," & Environment.NewLine &
                            "         u.LeucoFax2," & Environment.NewLine &
                            "         u.LeucoMail1," & Environment.NewLine &
                            "         u.LeucoMail2," & Environment.NewLine &
                            "         u.LeucoSMS1," & Environment.NewLine &
                            "         u.LeucoSMS2," & Environment.NewLine &
                            "         u.Balman," & Environment.NewLine &
                            "         u.Dagents," & Environment.NewLine &
                            "         u.DoubleEch," & Environment.NewLine &
                            "         u.EditionFIVL," & Environment.NewLine &
                            "         ag.SectCL," & Environment.NewLine &
                            "         LTRIM(ag.Civ + ' ' + ag.Nom) AS NomControleur" & Environment.NewLine &
                            "  FROM belterex.CL_UL u" & Environment.NewLine &
                            "  INNER JOIN belterex.ADR ad ON u.Cheptel = ad.Cheptel" & Environment.NewLine &
                            "  LEFT JOIN belterex.CL_AGTS ag ON u.SectCL = ag.SectCL" & Environment.NewLine &
                            "  WHERE u.TDaCes IS NULL")

        End Sub
    End Class
End Namespace
