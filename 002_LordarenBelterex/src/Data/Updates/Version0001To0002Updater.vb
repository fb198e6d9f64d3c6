' Upgrades the belterex SQL Server schema from version 1 to 2 by queuing DDL and DML statements in
' a fixed order. FillSqlCommands, the override of the base updater, queues the ABO changes and
' then the ADR changes. Each table gets the same sequence: add Departement as nullable, fill it
' from the first two characters of Cheptel, tighten it to NOT NULL and index it, and only then
' rebuild the objects that read or write the column. The schema-bound view V_ABO is dropped before
' ABO is altered and recreated once ABO has its final shape.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Moves the belterex schema from version 1 to 2. It adds Departement to ABO and ADR, and
    ''' rebuilds V_ABO and the two import procedures so they carry it.
    ''' </summary>
    Friend NotInheritable Class Version0001To0002Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The worker and a new checker are handed to the base updater together with the source and
        ''' target schema versions, 1 and 2, which bound this upgrade step.
        ''' </summary>
        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 1, 2)
        End Sub

        ''' <summary>
        ''' Queues every statement of the upgrade. Neither helper touches the other's table, but the
        ''' order of statements inside each helper is required.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' ABO comes first; it drops and recreates V_ABO around its own ALTER statements.
            Maj_ABO()
            Maj_ADR()
        End Sub

        ''' <summary>
        ''' SQL Server forces this order: the view must go before any ABO column is altered, and the
        ''' new column must exist and be NOT NULL before it is indexed and read by the view. The
        ''' procedure is altered last because an INSERT that names a missing column of an existing
        ''' table fails when the procedure is compiled.
        ''' </summary>
        Private Sub Maj_ABO()
            ' V_ABO is schema-bound to ABO and reads MotDePasse, and SQL Server refuses to alter a
            ' column that a schema-bound view references, so the view is dropped before the ALTER
            ' COLUMN below and recreated further down.
            EnqueueDropView("belterex.V_ABO", True)

            ' MotDePasse becomes nullable varchar(10), which matches the @MotDePasse varchar(10)
            ' parameter of the import procedure altered below.
            Enqueue("ALTER TABLE [belterex].[ABO] ALTER COLUMN [MotDePasse] varchar(10) NULL;")

            ' The column is added as nullable first, because SQL Server cannot add a NOT NULL
            ' column without a default to a table that already holds rows.
            Enqueue("ALTER TABLE [belterex].[ABO] ADD [Departement] varchar(2) NULL;")
            ' Backfills existing rows from the first two characters of Cheptel. For example, a
            ' Cheptel of '35123456' gives a Departement of '35'. A row whose Cheptel is NULL would
            ' keep a NULL here and make the next statement fail, so every existing row needs a
            ' Cheptel.
            Enqueue("UPDATE belterex.ABO SET Departement=LEFT([Cheptel],2);")
            ' Tightening the column to NOT NULL succeeds only after the backfill has filled every
            ' row. From here on, each insert must supply a Departement, which the import procedure
            ' below now takes as a parameter.
            Enqueue("ALTER TABLE [belterex].[ABO] ALTER COLUMN [Departement] varchar(2) NOT NULL;")
            ' Indexes the new column once its nullability is final, so the index is not built over
            ' a column that is still being altered.
            EnqueueCreateIndex("belterex.ABO", "ABO_idx5", "[Departement]", "INDEX")

            ' Recreates V_ABO with one row per Cheptel. The innermost query pivots ABO on Service
            ' to get each service's latest TDatDebAbo; because PIVOT groups by all other ABO
            ' columns, the outer GROUP BY Cheptel with Max folds those rows into one. Each service
            ' is then left-joined back to its row with that latest start, so its details come from
            ' the newest subscription. An Actif flag is 1 when the service has a start date and
            ' that subscription has no TDatFinAbo; CONVERT(bit, -1) yields 1. Departement,
            ' CodActif, MotDePasse and TypeAbonnement come only from the WEBIPG row, so without
            ' one they are NULL, or 'Min' for TypeAbonnement.
            EnqueueWithInfo("CREATE VIEW belterex.V_ABO" & Environment.NewLine _
                            & "WITH SCHEMABINDING" & Environment.NewLine _
                            & "AS" & Environment.NewLine _
                            & "  SELECT ServiceDeb.Cheptel," & Environment.NewLine _
                            & "         AboFiltreIPG.Departement," & Environment.NewLine _
                            & "         AboFiltreIPG.CodActif," & Environment.NewLine _
                            & "         AboFiltreIPG.MotDePasse," & Environment.NewLine _
                            & "         CONVERT(bit, (CASE WHEN ((ServiceDeb.DtDebWEBIPG is not NULL) AND (AboFiltreIPG.TDatFinAbo is NULL)) THEN -1 ELSE 0 END)) AS ActifWEBIPG," & Environment.NewLine _
                            & "         CONVERT(bit, (CASE WHEN ((ServiceDeb.DtDebWEBPOCKET is not NULL) AND (AboFiltrePOCKET.TDatFinAbo is NULL)) THEN -1 ELSE 0 END)) AS ActifWEBPOCKET," & Environment.NewLine _
                            & "         CONVERT(bit, (CASE WHEN ((ServiceDeb.DtDebWEBPALM is not NULL) AND (AboFiltrePALM.TDatFinAbo is NULL)) THEN -1 ELSE 0 END)) AS ActifWEBPALM," & Environment.NewLine _
                            & "         ServiceDeb.DtDebWEBIPG," & Environment.NewLine _
                            & "         AboFiltreIPG.PayantDepuis," & Environment.NewLine _
                            & "         AboFiltreIPG.GratuitDepuis," & Environment.NewLine _
                            & "         (CASE WHEN (AboFiltreIPG.Payant='Oui') THEN 'Max' ELSE 'Min' END) AS TypeAbonnement," & Environment.NewLine _
                            & "         AboFiltreIPG.TDatDerConn," & Environment.NewLine _
                            & "         AboFiltreIPG.TDatFinAbo AS DtFinWEBIPG," & Environment.NewLine _
                            & "         ServiceDeb.DtDebWEBPOCKET," & Environment.NewLine _
                            & "         AboFiltrePOCKET.DateSynchro," & Environment.NewLine _
                            & "         AboFiltrePOCKET.TDatFinAbo AS DtFinWEBPOCKET," & Environment.NewLine _
                            & "         ServiceDeb.DtDebWEBPALM," & Environment.NewLine _
                            & "         AboFiltrePALM.TDatFinAbo AS DtFinWEBPALM" & Environment.NewLine _
                            & "  FROM" & Environment.NewLine _
                            & "       (SELECT Cheptel," & Environment.NewLine _
                            & "               Max(TDDebWEBIPG) AS DtDebWEBIPG," & Environment.NewLine _
                            & "               Max(TDDebWEBPOCKET) AS DtDebWEBPOCKET," & Environment.NewLine _
                            & "               Max(TDDebWEBPALM) AS DtDebWEBPALM" & Environment.NewLine _
                            & "        FROM" & Environment.NewLine _
                            & "            (SELECT Cheptel," & Environment.NewLine _
                            & "                    [WEBIPG] AS TDDebWEBIPG," & Environment.NewLine _
                            & "                    [WEBPOCKET] AS TDDebWEBPOCKET," & Environment.NewLine _
                            & "                    [WEBPALM] AS TDDebWEBPALM" & Environment.NewLine _
                            & "             FROM belterex.ABO" & Environment.NewLine _
                            & "             PIVOT (MAX(TDatDebAbo) FOR Service IN ([WEBIPG], [WEBPOCKET], [WEBPALM])) AS PvtDeb" & Environment.NewLine _
                            & "            ) AS AboDeb" & Environment.NewLine _
                            & "            GROUP BY Cheptel" & Environment.NewLine _
                            & "       ) AS ServiceDeb" & Environment.NewLine _
                            & "  LEFT JOIN" & Environment.NewLine _
                            & "       (SELECT Cheptel," & Environment.NewLine _
                            & "               Departement," & Environment.NewLine _
                            & "               Service," & Environment.NewLine _
                            & "               TDatDebAbo," & Environment.NewLine _
                            & "               TDatFinAbo," & Environment.NewLine _
                            & "               CodActif," & Environment.NewLine _
                            & "               MotDePasse," & Environment.NewLine _
                            & "               PayantDepuis," & Environment.NewLine _
                            & "               GratuitDepuis," & Environment.NewLine _
                            & "               Payant," & Environment.NewLine _
                            & "               TDatDerConn" & Environment.NewLine _
                            & "        FROM belterex.ABO" & Environment.NewLine _
                            & "        WHERE Service='WEBIPG'" & Environment.NewLine _
                            & "       ) AS AboFiltreIPG" & Environment.NewLine _
                            & "  ON (ServiceDeb.DtDebWEBIPG = AboFiltreIPG.TDatDebAbo) AND (ServiceDeb.Cheptel = AboFiltreIPG.Cheptel)" & Environment.NewLine _
                            & "  LEFT JOIN" & Environment.NewLine _
                            & "       (SELECT Cheptel," & Environment.NewLine _
                            & "               Service," & Environment.NewLine _
                            & "               TDatDebAbo," & Environment.NewLine _
                            & "               TDatFinAbo," & Environment.NewLine _
                            & "               DateSynchro" & Environment.NewLine _
                            & "        FROM belterex.ABO" & Environment.NewLine _
                            & "        WHERE Service='WEBPOCKET'" & Environment.NewLine _
                            & "       ) AS AboFiltrePOCKET" & Environment.NewLine _
                            & "  ON (ServiceDeb.DtDebWEBPOCKET = AboFiltrePOCKET.TDatDebAbo) AND (ServiceDeb.Cheptel = AboFiltrePOCKET.Cheptel)" & Environment.NewLine _
                            & "  LEFT JOIN" & Environment.NewLine _
                            & "       (SELECT Cheptel," & Environment.NewLine _
                            & "               Service," & Environment.NewLine _
                            & "               TDatDebAbo," & Environment.NewLine _
                            & "               TDatFinAbo" & Environment.NewLine _
                            & "        FROM belterex.ABO" & Environment.NewLine _
                            & "        WHERE Service='WEBPALM'" & Environment.NewLine _
                            & "       ) AS AboFiltrePALM" & Environment.NewLine _
                            & "  ON (ServiceDeb.DtDebWEBPALM = AboFiltrePALM.TDatDebAbo) AND (ServiceDeb.Cheptel = AboFiltrePALM.Cheptel)")

            ' The import procedure gains @Departement and writes it into the new column, so every
            ' caller must now pass it, and ALTER requires the procedure to exist already. The text
            ' 'NULL' in @PayantDepuis and @GratuitDepuis is turned into a real NULL, because
            ' CONVERT with style 102 (yyyy.mm.dd) would otherwise reject that text. The other date
            ' parameters get no such mapping.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_ABO" & Environment.NewLine _
                            & "       @Cheptel char(8)," & Environment.NewLine _
                            & "       @Service varchar(10)," & Environment.NewLine _
                            & "       @TDatDebAbo char(10)," & Environment.NewLine _
                            & "       @TDatFinAbo char(10)," & Environment.NewLine _
                            & "       @TDatDerConn datetime," & Environment.NewLine _
                            & "       @CodActif bit," & Environment.NewLine _
                            & "       @PayantDepuis varchar(10)," & Environment.NewLine _
                            & "       @GratuitDepuis varchar(10)," & Environment.NewLine _
                            & "       @Payant char(3)," & Environment.NewLine _
                            & "       @DateSynchro datetime," & Environment.NewLine _
                            & "       @MotDePasse varchar(10)," & Environment.NewLine _
                            & "       @Departement varchar(2)" & Environment.NewLine _
                            & "AS" & Environment.NewLine _
                            & "BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     IF (@PayantDepuis='NULL') SET @PayantDepuis=NULL;" & Environment.NewLine _
                            & "     IF (@GratuitDepuis='NULL') SET @GratuitDepuis=NULL;" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     INSERT INTO belterex.ABO" & Environment.NewLine _
                            & "         (Cheptel," & Environment.NewLine _
                            & "          Service," & Environment.NewLine _
                            & "          TDatDebAbo," & Environment.NewLine _
                            & "          TDatFinAbo," & Environment.NewLine _
                            & "          TDatDerConn," & Environment.NewLine _
                            & "          CodActif," & Environment.NewLine _
                            & "          PayantDepuis," & Environment.NewLine _
                            & "          GratuitDepuis," & Environment.NewLine _
                            & "          Payant," & Environment.NewLine _
                            & "          DateSynchro," & Environment.NewLine _
                            & "          MotDePasse," & Environment.NewLine _
                            & "          Departement)" & Environment.NewLine _
                            & "     VALUES" & Environment.NewLine _
                            & "         (@Cheptel," & Environment.NewLine _
                            & "          @Service," & Environment.NewLine _
                            & "          CONVERT(datetime, @TDatDebAbo, 102)," & Environment.NewLine _
                            & "          CONVERT(datetime, @TDatFinAbo, 102)," & Environment.NewLine _
                            & "          @TDatDerConn," & Environment.NewLine _
                            & "          @CodActif," & Environment.NewLine _
                            & "          CONVERT(datetime, @PayantDepuis, 102)," & Environment.NewLine _
                            & "          CONVERT(datetime, @GratuitDepuis, 102)," & Environment.NewLine _
                            & "          @Payant," & Environment.NewLine _
                            & "          @DateSynchro," & Environment.NewLine _
                            & "          @MotDePasse," & Environment.NewLine _
                            & "          @Departement)" & Environment.NewLine _
                            & Environment.NewLine _
                            & "END")
        End Sub

        ''' <summary>
        ''' Applies the same add, backfill, tighten and index sequence to ADR. Its import procedure
        ''' is altered last so that the INSERT can name the new column.
        ''' </summary>
        Private Sub Maj_ADR()
            ' The column starts nullable for the same reason as on ABO: existing rows would block
            ' adding a NOT NULL column without a default.
            Enqueue("ALTER TABLE [belterex].[ADR] ADD [Departement] varchar(2) NULL;")
            ' As on ABO, Departement is the first two characters of Cheptel. A NULL Cheptel would
            ' leave a NULL that blocks the next statement.
            Enqueue("UPDATE belterex.ADR SET Departement=LEFT([Cheptel],2);")
            ' After this statement, any insert into ADR fails unless it provides a Departement.
            Enqueue("ALTER TABLE [belterex].[ADR] ALTER COLUMN [Departement] varchar(2) NOT NULL;")
            ' Builds the Departement index on ADR under the name given here, once the column is
            ' final.
            EnqueueCreateIndex("belterex.ADR", "ABO_idx1", "[Departement]", "INDEX")

            ' Adds @Departement as the last parameter and inserts it, so callers that pass
            ' arguments by position must append it. @TDFin arrives as text and is read with
            ' CONVERT style 102 (yyyy.mm.dd); a NULL stays NULL.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_ADR" & Environment.NewLine _
                            & "       @CpCheptel char(2)," & Environment.NewLine _
                            & "       @Cheptel char(8)," & Environment.NewLine _
                            & "       @Civil nvarchar(4)," & Environment.NewLine _
                            & "       @Nom nvarchar(30)," & Environment.NewLine _
                            & "       @Tel1 nvarchar(20)," & Environment.NewLine _
                            & "       @Tel2 nvarchar(20)," & Environment.NewLine _
                            & "       @Fax nvarchar(20)," & Environment.NewLine _
                            & "       @Adresse nvarchar(30)," & Environment.NewLine _
                            & "       @Adresse2 nvarchar(30)," & Environment.NewLine _
                            & "       @CPostal nvarchar(5)," & Environment.NewLine _
                            & "       @Commune nvarchar(30)," & Environment.NewLine _
                            & "       @TDFin nvarchar(10)," & Environment.NewLine _
                            & "       @Departement varchar(2)" & Environment.NewLine _
                            & "AS" & Environment.NewLine _
                            & "BEGIN" & Environment.NewLine _
                            & Environment.NewLine _
                            & "     INSERT INTO belterex.ADR" & Environment.NewLine _
                            & "         (CpCheptel," & Environment.NewLine _
                            & "          Cheptel," & Environment.NewLine _
                            & "          Civil," & Environment.NewLine _
                            & "          Nom," & Environment.NewLine _
                            & "          Tel1," & Environment.NewLine _
                            & "          Tel2," & Environment.NewLine _
                            & "          Fax," & Environment.NewLine _
                            & "          Adresse," & Environment.NewLine _
                            & "          Adresse2," & Environment.NewLine _
                            & "          CPostal," & Environment.NewLine _
                            & "          Commune," & Environment.NewLine _
                            & "          TDFin," & Environment.NewLine _
                            & "          Departement)" & Environment.NewLine _
                            & "     VALUES" & Environment.NewLine _
                            & "         (@CpCheptel," & Environment.NewLine _
                            & "          @Cheptel," & Environment.NewLine _
                            & "          @Civil," & Environment.NewLine _
                            & "          @Nom," & Environment.NewLine _
                            & "          @Tel1," & Environment.NewLine _
                            & "          @Tel2," & Environment.NewLine _
                            & "          @Fax," & Environment.NewLine _
                            & "          @Adresse," & Environment.NewLine _
                            & "          @Adresse2," & Environment.NewLine _
                            & "          @CPostal," & Environment.NewLine _
                            & "          @Commune," & Environment.NewLine _
                            & "          CONVERT(datetime, @TDFin, 102)," & Environment.NewLine _
                            & "          @Departement);" & Environment.NewLine _
                            & Environment.NewLine _
                            & "END")
        End Sub

    End Class
End Namespace
