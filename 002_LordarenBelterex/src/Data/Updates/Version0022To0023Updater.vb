Namespace Lordaren.Belterex.Data.Updates
  ''' <summary>
  ''' Moves the schema from version 22 to 23. It adds ABO_INTERNET with its indexes and procedures,
  ''' then redefines V_ABO to read from the new table.
  ''' </summary>
  Friend NotInheritable Class Version0022To0023Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' The base constructor receives three things: the worker from BelterexDataWorker.NewInstance,
    ''' a new BelterexDataChecker, and the version pair. The class has no fields of its own, so the
    ''' only thing specific to this updater is the command queue that FillSqlCommands builds.
    ''' </summary>
    Public Sub New()
      ' The 22 and 23 passed here must match the class name, since each updater moves the database
      ' up exactly one version.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 22, 23)
    End Sub

#Region "Private methods"

    ''' <summary>
    ''' The commands run in the order they are queued. The table must exist before its indexes and
    ''' procedures. V_ABO must come last, because the schema-bound view fails to compile until
    ''' ABO_INTERNET exists.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' There is no primary key, so duplicate rows for the same Cheptel and Service are accepted.
      ' Departement has no COLLATE clause, so it takes the database default collation.
      EnqueueWithInfo("CREATE TABLE [belterex].[ABO_INTERNET] (" & Environment.NewLine &
                      "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Civil] varchar(35) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Adresse] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  [CPostal] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Commune] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Service] varchar(21) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [TDatDebAbo] datetime NOT NULL," & Environment.NewLine &
                      "  [TDatFinAbo] datetime NULL," & Environment.NewLine &
                      "  [Departement] char(2) NOT NULL" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "ON [BELTEREX]")

      ' This clustered index is created before the nonclustered ones so they do not have to be
      ' rebuilt when the heap becomes clustered. It is not unique, so one farm can hold a row per
      ' service.
      EnqueueWithInfo("CREATE CLUSTERED INDEX [ABO_INTERNET_idx] ON [belterex].[ABO_INTERNET]" & Environment.NewLine &
                      "  ([Cheptel])" & Environment.NewLine &
                      "WITH (" & Environment.NewLine &
                      "  PAD_INDEX = OFF," & Environment.NewLine &
                      "  DROP_EXISTING = OFF," & Environment.NewLine &
                      "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                      "  SORT_IN_TEMPDB = OFF," & Environment.NewLine &
                      "  ONLINE = OFF," & Environment.NewLine &
                      "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
                      "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                      "ON [BELTEREX]")

      ' These three single-column indexes back the Service lookup, the TDatDebAbo join in V_ABO
      ' and filtering by Departement.
      EnqueueCreateIndex("belterex.ABO_INTERNET", "ABO_INTERNET_idx2", "Service", "INDEX")
      ' In V_ABO, the only ABO_INTERNET join that matches on TDatDebAbo is the Pocket Bovins one.
      ' A row joins there only when its TDatDebAbo exactly equals, to the stored datetime
      ' precision, the latest WEBPOCKET start that the PIVOT takes from ABO for the same Cheptel.
      ' A Pocket Bovins row that starts even one second earlier than that ABO value does not join,
      ' and DtFinWEBPOCKET comes out NULL. Because the table is clustered on Cheptel, this
      ' nonclustered index also carries Cheptel, so both columns of that join condition are in the
      ' index.
      EnqueueCreateIndex("belterex.ABO_INTERNET", "ABO_INTERNET_idx3", "TDatDebAbo", "INDEX")
      ' V_ABO does not read this column: it takes Departement from the WEBIPG row of ABO, not from
      ' ABO_INTERNET. The column is char(2), so a one-character value such as '5' passed to
      ' sp_SPTBCH_V_ABO_INTERNET is stored padded as '5 '. An equality filter on '5' still finds
      ' it, because trailing spaces are ignored in such comparisons. Its collation is the database
      ' default rather than French_CI_AS. If the two differ, comparing it with a French_CI_AS
      ' column needs an explicit COLLATE.
      EnqueueCreateIndex("belterex.ABO_INTERNET", "ABO_INTERNET_idx4", "Departement", "INDEX")

      ' There is no uniqueness on Cheptel plus Service, so this can return several rows.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_ABO_INTERNET" & Environment.NewLine &
                      "       @Cheptel char(8)," & Environment.NewLine &
                      "       @Service varchar(21)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM belterex.ABO_INTERNET" & Environment.NewLine &
                      "  WHERE ((Service=@Service) AND (Cheptel=@Cheptel))" & Environment.NewLine &
                      "END")

      ' There is no ORDER BY here, so row order is not guaranteed.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_ABO_INTERNET_Cheptel" & Environment.NewLine &
                      "       @Cheptel char(8)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM belterex.ABO_INTERNET" & Environment.NewLine &
                      "  WHERE Cheptel=@Cheptel" & Environment.NewLine &
                      "END")

      ' Service compares under French_CI_AS, which is case-insensitive and accent-sensitive. So
      ' @Service = 'pocket bovins' returns rows stored as 'Pocket Bovins', and trailing spaces in
      ' the argument are ignored. Unlike the Cheptel lookup, this procedure sorts by Cheptel.
      ' ABO_INTERNET_idx2 is non-unique on a table clustered on Cheptel, so its entries for one
      ' Service are already in Cheptel order, and the sort can be served from that index. Several
      ' rows with the same Cheptel and Service have no defined order among themselves.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_ABO_INTERNET_Service" & Environment.NewLine &
                      "       @Service varchar(21)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      "  SELECT *" & Environment.NewLine &
                      "  FROM belterex.ABO_INTERNET" & Environment.NewLine &
                      "  WHERE Service=@Service" & Environment.NewLine &
                      "  ORDER BY Cheptel ASC" & Environment.NewLine &
                      "END")

      ' @Cheptel accepts 15 characters, but the column holds 8. A longer value fails the insert
      ' with a truncation error instead of being cut short.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_ABO_INTERNET" & Environment.NewLine &
                      "       @Cheptel varchar(15)," & Environment.NewLine &
                      "       @Civil varchar(35)," & Environment.NewLine &
                      "       @Adresse varchar(30)," & Environment.NewLine &
                      "       @Adresse2 varchar(30)," & Environment.NewLine &
                      "       @CPostal varchar(5)," & Environment.NewLine &
                      "       @Commune varchar(30)," & Environment.NewLine &
                      "       @Service varchar(21)," & Environment.NewLine &
                      "       @TDatDebAbo varchar(10)," & Environment.NewLine &
                      "       @TDatFinAbo varchar(10)," & Environment.NewLine &
                      "       @Departement varchar(2)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "     INSERT INTO belterex.ABO_INTERNET" & Environment.NewLine &
                      "         (Cheptel," & Environment.NewLine &
                      "          Civil," & Environment.NewLine &
                      "          Adresse," & Environment.NewLine &
                      "          Adresse2," & Environment.NewLine &
                      "          CPostal," & Environment.NewLine &
                      "          Commune," & Environment.NewLine &
                      "          Service," & Environment.NewLine &
                      "          TDatDebAbo," & Environment.NewLine &
                      "          TDatFinAbo," & Environment.NewLine &
                      "          Departement)" & Environment.NewLine &
                      "     VALUES" & Environment.NewLine &
                      "         (@Cheptel," & Environment.NewLine &
                      "          @Civil," & Environment.NewLine &
                      "          @Adresse," & Environment.NewLine &
                      "          @Adresse2," & Environment.NewLine &
                      "          @CPostal," & Environment.NewLine &
                      "          @Commune," & Environment.NewLine &
                      "          @Service," & Environment.NewLine &
                      "          CONVERT(datetime, @TDatDebAbo, 102)," & Environment.NewLine &
                      "          CONVERT(datetime, @TDatFinAbo, 102)," & Environment.NewLine &
                      "          @Departement)" & Environment.NewLine &
                      Environment.NewLine &
                      "END")

      ' ALTER VIEW requires V_ABO to exist already. SCHEMABINDING means every reference must stay
      ' schema-qualified and SELECT * is not allowed. The bound columns of ABO and ABO_INTERNET
      ' cannot be dropped or altered while this view exists.
      EnqueueWithInfo("ALTER VIEW belterex.V_ABO" & Environment.NewLine &
                      "WITH SCHEMABINDING" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "  SELECT ServiceDeb.Cheptel," & Environment.NewLine &
                      "         AboFiltreIPG.Departement," & Environment.NewLine &
                      "         AboFiltreIPG.CodActif," & Environment.NewLine &
                      "         WebBovin.DtDebWebBovin," & Environment.NewLine &
                      "         WebBovin.DtFinWebBovin," & Environment.NewLine &
                      "         AboFiltreIPG.MotDePasse," & Environment.NewLine &
                      "         CONVERT(bit, (CASE WHEN ((ServiceDeb.DtDebWEBIPG is not NULL) AND (AboFiltreIPG.TDatFinAbo is NULL)) THEN -1 ELSE 0 END)) AS ActifWEBIPG," & Environment.NewLine &
                      "         CONVERT(bit, (CASE WHEN ((ServiceDeb.DtDebWEBPOCKET is not NULL) AND (AboFiltrePOCKET.TDatFinAbo is NULL)) THEN -1 ELSE 0 END)) AS ActifWEBPOCKET," & Environment.NewLine &
                      "         CONVERT(bit, (CASE WHEN ((ServiceDeb.DtDebWEBPALM is not NULL) AND (AboFiltrePALM.TDatFinAbo is NULL)) THEN -1 ELSE 0 END)) AS ActifWEBPALM," & Environment.NewLine &
                      "         ServiceDeb.DtDebWEBIPG," & Environment.NewLine &
                      "         AboFiltreIPG.PayantDepuis," & Environment.NewLine &
                      "         AboFiltreIPG.GratuitDepuis," & Environment.NewLine &
                      "         (CASE WHEN (AboFiltreIPG.Payant='Oui') THEN 'Max' ELSE 'Min' END) AS TypeAbonnement," & Environment.NewLine &
                      "         AboFiltreIPG.TDatDerConn," & Environment.NewLine &
                      "         AboFiltreIPG.TDatFinAbo AS DtFinWEBIPG," & Environment.NewLine &
                      "         ServiceDeb.DtDebWEBPOCKET," & Environment.NewLine &
                      "         AboFiltrePOCKET.TDatFinAbo AS DtFinWEBPOCKET," & Environment.NewLine &
                      "         ServiceDeb.DtDebWEBPALM," & Environment.NewLine &
                      "         AboFiltrePALM.TDatFinAbo AS DtFinWEBPALM" & Environment.NewLine &
                      "  FROM" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               Max(TDDebWEBIPG) AS DtDebWEBIPG," & Environment.NewLine &
                      "               Max(TDDebWEBPOCKET) AS DtDebWEBPOCKET," & Environment.NewLine &
                      "               Max(TDDebWEBPALM) AS DtDebWEBPALM" & Environment.NewLine &
                      "        FROM" & Environment.NewLine &
                      "            (SELECT Cheptel," & Environment.NewLine &
                      "                    [WEBIPG] AS TDDebWEBIPG," & Environment.NewLine &
                      "                    [WEBPOCKET] AS TDDebWEBPOCKET," & Environment.NewLine &
                      "                    [WEBPALM] AS TDDebWEBPALM" & Environment.NewLine &
                      "             FROM belterex.ABO" & Environment.NewLine &
                      "             PIVOT (MAX(TDatDebAbo) FOR Service IN ([WEBIPG], [WEBPOCKET], [WEBPALM])) AS PvtDeb" & Environment.NewLine &
                      "            ) AS AboDeb" & Environment.NewLine &
                      "            GROUP BY Cheptel" & Environment.NewLine &
                      "       ) AS ServiceDeb" & Environment.NewLine &
                      "  INNER JOIN" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               TDatDebAbo AS DtDebWebBovin," & Environment.NewLine &
                      "               TDatFinAbo AS DtFinWebBovin" & Environment.NewLine &
                      "        FROM [belterex].[ABO_INTERNET]" & Environment.NewLine &
                      "        WHERE Service='EstElevage Bovins'" & Environment.NewLine &
                      "       ) AS WebBovin" & Environment.NewLine &
                      " ON (ServiceDeb.Cheptel = WebBovin.Cheptel)" & Environment.NewLine &
                      " LEFT JOIN" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               Departement," & Environment.NewLine &
                      "               Service," & Environment.NewLine &
                      "               TDatDebAbo," & Environment.NewLine &
                      "               TDatFinAbo," & Environment.NewLine &
                      "               CodActif," & Environment.NewLine &
                      "               MotDePasse," & Environment.NewLine &
                      "               PayantDepuis," & Environment.NewLine &
                      "               GratuitDepuis," & Environment.NewLine &
                      "               Payant," & Environment.NewLine &
                      "               TDatDerConn" & Environment.NewLine &
                      "        FROM belterex.ABO" & Environment.NewLine &
                      "        WHERE Service='WEBIPG'" & Environment.NewLine &
                      "       ) AS AboFiltreIPG" & Environment.NewLine &
                      "  ON (ServiceDeb.DtDebWEBIPG = AboFiltreIPG.TDatDebAbo) AND (ServiceDeb.Cheptel = AboFiltreIPG.Cheptel)" & Environment.NewLine &
                      "  LEFT JOIN" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               Service," & Environment.NewLine &
                      "               TDatDebAbo," & Environment.NewLine &
                      "               TDatFinAbo" & Environment.NewLine &
                      "        FROM belterex.ABO_INTERNET" & Environment.NewLine &
                      "        WHERE Service='Pocket Bovins'" & Environment.NewLine &
                      "       ) AS AboFiltrePOCKET" & Environment.NewLine &
                      "  ON (ServiceDeb.DtDebWEBPOCKET = AboFiltrePOCKET.TDatDebAbo) AND (ServiceDeb.Cheptel = AboFiltrePOCKET.Cheptel)" & Environment.NewLine &
                      "  LEFT JOIN" & Environment.NewLine &
                      "       (SELECT Cheptel," & Environment.NewLine &
                      "               Service," & Environment.NewLine &
                      "               TDatDebAbo," & Environment.NewLine &
                      "               TDatFinAbo" & Environment.NewLine &
                      "        FROM belterex.ABO" & Environment.NewLine &
                      "        WHERE Service='WEBPALM'" & Environment.NewLine &
                      "       ) AS AboFiltrePALM" & Environment.NewLine &
                      "  ON (ServiceDeb.DtDebWEBPALM = AboFiltrePALM.TDatDebAbo) AND (ServiceDeb.Cheptel = AboFiltrePALM.Cheptel)")
    End Sub

#End Region

  End Class
End Namespace
