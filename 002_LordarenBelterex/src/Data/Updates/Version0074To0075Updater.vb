' Upgrades the Belterex database schema from version 74 to 75 by queuing SQL through the base
' updater's Enqueue helpers, all filled in by FillSqlCommands. It redefines the V_NUMRAT view and
' recreates the ENGDEM and ENGDEM_HISTO tables, each with its indexes and insert procedure. It
' also adds two columns to REF_CC_BOVINS and seeds the reference values that one of them uses.
' Commands are queued in call order, so within each step a procedure is created only after the
' table it writes to.
Imports GallaTor.Core
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
  ''' <summary>
  ''' Schema upgrade from version 74 to 75 of the Belterex database.
  ''' </summary>
  Friend NotInheritable Class Version0074To0075Updater
    Inherits BaseSqlServerUpdater

#Region "Constructeur"

    Public Sub New()
      ' The last two arguments are the version this updater starts from and the version it
      ' produces.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 74, 75)
    End Sub

#End Region

#Region "Méthodes"

    ''' <summary>
    ''' V_NUMRAT is altered first and REF_CC_BOVINS last. The two ENGDEM steps are independent of
    ''' each other.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Connexion à INTER_SERVICES --

      Maj_DIVERS()
      Create_ENGDEM()
      Create_ENGDEM_HISTO()

      Maj_REF_CC_BOVINS()
    End Sub

    Private Sub Maj_DIVERS()
      ' A holder is kept only if a row in INTER_SERVICES.dbo.TIERS matches its number, so that
      ' database must be reachable from this server. Each identifier (SIREN, SIRET, AGRIN, AGRIT)
      ' is joined only while its DateFin is NULL, and is NULL in the view when no current number
      ' exists. DISTINCT removes only rows that are identical in every column. Two current numbers
      ' of the same type therefore still give two rows for the same herd.
      EnqueueWithInfo("ALTER VIEW belterex.V_NUMRAT
AS
  SELECT DISTINCT
         ch.Departement,
         ch.CpCheptel,
  		 ch.Cheptel,
         d.Pays AS CpDetenteur,
         d.Detenteur AS NumDetenteur,
         d.Civil,
         d.Nom,
         d.Adresse,
         d.Adresse2,
         d.CPostal,
         d.Commune,
         ti.CodeOctave,
         ti.ExternalTableId,
         siren.Numero AS NumSiren,
         siret.Numero AS NumSiret,
         agrin.Numero AS NumAgrin,
         agrit.Numero AS NumAgrit,
         ch.TDFin
  FROM belterex.ADR ch
  INNER JOIN belterex.DET d ON ch.Cheptel=d.Cheptel
  INNER JOIN INTER_SERVICES.dbo.TIERS ti ON d.Detenteur=ti.NumDetenteur
  LEFT JOIN (SELECT Detenteur, Numero
             FROM belterex.NUMDET
             WHERE ((DateFin IS NULL) AND (TypeNum='SIREN'))
            ) AS siren
  ON d.Detenteur=siren.Detenteur
  LEFT JOIN (SELECT Cheptel, Numero
             FROM belterex.NUMEXP
             WHERE ((DateFin IS NULL) AND (TypeNum='SIRET'))
            ) AS siret
  ON ch.Cheptel=siret.Cheptel
  LEFT JOIN (SELECT Detenteur, Numero
             FROM belterex.NUMDET
             WHERE ((DateFin IS NULL) AND (TypeNum='AGRIN'))
            ) AS agrin
  ON d.Detenteur=agrin.Detenteur
  LEFT JOIN (SELECT Cheptel, Numero
             FROM belterex.NUMEXP
             WHERE ((DateFin IS NULL) AND (TypeNum='AGRIT'))
            ) AS agrit
  ON ch.Cheptel=agrit.Cheptel;")

    End Sub

    ''' <summary>
    ''' The procedure and table are dropped before being recreated. The new table therefore starts
    ''' empty, and the procedure is built against the new column list.
    ''' </summary>
    Private Sub Create_ENGDEM()
      EnqueueDropProcedure("belterex.sp_SPTBCH_V_ENGDEM", True)
      EnqueueDropTable("belterex.ENGDEM", True)
      ' The primary key covers six columns. With IGNORE_DUP_KEY OFF, a second row that matches on
      ' Mal, CpCheptel, Cheptel, Dem, TDDate and TDDebut is rejected even if its Statut or Etat
      ' differs.
      EnqueueWithInfo("CREATE TABLE belterex.ENGDEM (
  Mal varchar(25) COLLATE French_CI_AS NOT NULL,
  CpCheptel char(2) COLLATE French_CI_AS NOT NULL,
  Cheptel char(8) COLLATE French_CI_AS NOT NULL,
  Technicien varchar(25) COLLATE French_CI_AS NULL,
  Dem varchar(25) COLLATE French_CI_AS NOT NULL,
  Engage bit NOT NULL,
  TDDate datetime NOT NULL,
  TDDebut datetime NOT NULL,
  TDFin datetime NULL,
  Statut varchar(25) COLLATE French_CI_AS NOT NULL,
  Etat varchar(25) COLLATE French_CI_AS NOT NULL,
  CauseSusp varchar(25) COLLATE French_CI_AS NULL,
  Typologie varchar(25) COLLATE French_CI_AS NULL,
  Departement char(2) COLLATE French_CI_AS NOT NULL,
  CONSTRAINT ENGDEM_pk PRIMARY KEY CLUSTERED (Mal, CpCheptel, Cheptel, Dem, TDDate, TDDebut)
    WITH (
      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF,
      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)
)
ON [PRIMARY]")
      ' The secondary indexes cover TDFin and Departement, the columns most likely to be filtered
      ' on outside the key.
      EnqueueCreateIndex("belterex.ENGDEM", "ENGDEM_idx", "TDFin", "INDEX")
      EnqueueCreateIndex("belterex.ENGDEM", "ENGDEM_idx2", "Departement", "INDEX")

      ' The procedure inserts one row with no existence check. A duplicate key raises an error to
      ' the caller instead of updating the existing row.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_ENGDEM
       @Mal varchar(25),
       @CpCheptel char(2),
       @Cheptel char(8),
       @Technicien varchar(25),
       @Dem varchar(25),
       @Engage bit,
       @TDDate datetime,
       @TDDebut datetime,
       @TDFin datetime,
       @Statut varchar(25),
       @Etat varchar(25),
       @CauseSusp varchar(25),
       @Typologie varchar(25),
       @Departement char(2)
AS
BEGIN

       INSERT INTO belterex.ENGDEM
              (Mal,
               CpCheptel,
               Cheptel,
               Technicien,
               Dem,
               Engage,
               TDDate,
               TDDebut,
               TDFin,
               Statut,
               Etat,
               CauseSusp,
               Typologie,
               Departement)
            VALUES
              (@Mal,
               @CpCheptel,
               @Cheptel,
               @Technicien,
               @Dem,
               @Engage,
               @TDDate,
               @TDDebut,
               @TDFin,
               @Statut,
               @Etat,
               @CauseSusp,
               @Typologie,
               @Departement);

END")
    End Sub

    ''' <summary>
    ''' Same structure as ENGDEM, under its own constraint and index names. The two tables can
    ''' therefore exist side by side.
    ''' </summary>
    Private Sub Create_ENGDEM_HISTO()
      EnqueueDropProcedure("belterex.sp_SPTBCH_V_ENGDEM_HISTO", True)
      EnqueueDropTable("belterex.ENGDEM_HISTO", True)
      EnqueueWithInfo("CREATE TABLE belterex.ENGDEM_HISTO (
  Mal varchar(25) COLLATE French_CI_AS NOT NULL,
  CpCheptel char(2) COLLATE French_CI_AS NOT NULL,
  Cheptel char(8) COLLATE French_CI_AS NOT NULL,
  Technicien varchar(25) COLLATE French_CI_AS NULL,
  Dem varchar(25) COLLATE French_CI_AS NOT NULL,
  Engage bit NOT NULL,
  TDDate datetime NOT NULL,
  TDDebut datetime NOT NULL,
  TDFin datetime NULL,
  Statut varchar(25) COLLATE French_CI_AS NOT NULL,
  Etat varchar(25) COLLATE French_CI_AS NOT NULL,
  CauseSusp varchar(25) COLLATE French_CI_AS NULL,
  Typologie varchar(25) COLLATE French_CI_AS NULL,
  Departement char(2) COLLATE French_CI_AS NOT NULL,
  CONSTRAINT ENGDEM_HISTO_pk PRIMARY KEY CLUSTERED (Mal, CpCheptel, Cheptel, Dem, TDDate, TDDebut)
    WITH (
      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF,
      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)
)
ON [PRIMARY]")
      EnqueueCreateIndex("belterex.ENGDEM_HISTO", "ENGDEM_HISTO_idx", "TDFin", "INDEX")
      EnqueueCreateIndex("belterex.ENGDEM_HISTO", "ENGDEM_HISTO_idx2", "Departement", "INDEX")

      ' Apart from the target table, this procedure matches sp_SPTBCH_V_ENGDEM, so both must be
      ' changed together.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_ENGDEM_HISTO
       @Mal varchar(25),
       @CpCheptel char(2),
       @Cheptel char(8),
       @Technicien varchar(25),
       @Dem varchar(25),
       @Engage bit,
       @TDDate datetime,
       @TDDebut datetime,
       @TDFin datetime,
       @Statut varchar(25),
       @Etat varchar(25),
       @CauseSusp varchar(25),
       @Typologie varchar(25),
       @Departement char(2)
AS
BEGIN

       INSERT INTO belterex.ENGDEM_HISTO
              (Mal,
               CpCheptel,
               Cheptel,
               Technicien,
               Dem,
               Engage,
               TDDate,
               TDDebut,
               TDFin,
               Statut,
               Etat,
               CauseSusp,
               Typologie,
               Departement)
            VALUES
              (@Mal,
               @CpCheptel,
               @Cheptel,
               @Technicien,
               @Dem,
               @Engage,
               @TDDate,
               @TDDebut,
               @TDFin,
               @Statut,
               @Etat,
               @CauseSusp,
               @Typologie,
               @Departement);

END")
    End Sub

    ''' <summary>
    ''' Both columns must exist before the UPDATE below, which writes to TypeBoucleBVD.
    ''' </summary>
    Private Sub Maj_REF_CC_BOVINS()
      ' Le but est de se calquer sur la prise en compte réalisée en intégration N+1 --
      EnqueueCreateColumn("belterex", "REF_CC_BOVINS", "TypeElectronique", "varchar(3)", False)
      EnqueueCreateColumn("belterex", "REF_CC_BOVINS", "TypeBoucleBVD", "varchar(4)", False)

      ' These two rows form the BOUBVD list. Ordre places BSEP first and BINT second.
      Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('BOUBVD','BSEP','Boucle biopsie blanche ronde séparée',1);")
      Enqueue("INSERT INTO belterex.REF_BELTEREX_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('BOUBVD','BINT','Boucle officielle avec biopsie intégrée',2);")

      ' The pattern has wildcards on both sides. Any NuCahCharg containing ETA anywhere, for
      ' example XETA01, is marked BSEP, and other rows keep their value.
      Enqueue("UPDATE belterex.REF_CC_BOVINS SET TypeBoucleBVD='BSEP' WHERE NuCahCharg like '%ETA%';")
    End Sub

#End Region

  End Class
End Namespace
