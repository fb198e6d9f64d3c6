Option Explicit On
Option Infer Off
Option Strict On

Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Data

Namespace Lordaren.Belterex.Data.Updates
  ''' <summary>
  ''' Upgrades the schema from version 16 to 17 by queuing SQL statements in FillSqlCommands.
  ''' </summary>
  Friend NotInheritable Class Version0016To0017Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' The base SQL Server updater receives a fresh worker from BelterexDataWorker.NewInstance(), a
    ''' new BelterexDataChecker, and the two schema version numbers. Nothing in this class calls
    ''' FillSqlCommands itself; the statements for this step come only from that override, and they
    ''' are queued in the order written. That order matters: V_Detenteur_Dernier_SIREN is altered
    ''' before FillDetenteurSiren joins against it, and FillDetenteurSiren is created before
    ''' sp_SPTBAF_VS_NUMDET and sp_SPTBAF_VS_PCO, which both EXEC it.
    ''' </summary>
    Public Sub New()
      ' 16 and 17 are the schema versions before and after this update, matching the class name.
      MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 16, 17)
    End Sub

#Region "Ajout des commandes de mise à jour"
    ''' <summary>
    ''' CA2100 flags SQL text built by concatenation. Every command below is built only from string
    ''' literals and Environment.NewLine, with no runtime value in it.
    ''' </summary>
    <SuppressMessage("Microsoft.Security", "CA2100")>
    Protected Overrides Sub FillSqlCommands()
      '################################################################################
      '################################################################################
      '################################################################################
      '########## FUSION DES TABLES DES FICHIERS PCO && SPTBAF
      '################################################################################
      '################################################################################
      '################################################################################

      '################################################################################
      '########## MODIFICATION VUE "belterex.V_Detenteur_Dernier_SIREN"
      '################################################################################
      Me.EnqueueWithInfo("ALTER VIEW belterex.V_Detenteur_Dernier_SIREN" & Environment.NewLine _
                         & "WITH SCHEMABINDING" & Environment.NewLine _
                         & "AS" & Environment.NewLine _
                         & "  SELECT DISTINCT n.Pays," & Environment.NewLine _
                         & "                  n.Detenteur," & Environment.NewLine _
                         & "                  n.TypeNum," & Environment.NewLine _
                         & "                  n.Numero," & Environment.NewLine _
                         & "                  n.DateDebut," & Environment.NewLine _
                         & "                  n.DateFin" & Environment.NewLine _
                         & "  FROM belterex.NUMDET n" & Environment.NewLine _
                         & "  INNER JOIN (SELECT Siren.Pays," & Environment.NewLine _
                         & "                     Siren.Detenteur," & Environment.NewLine _
                         & "                     Siren.TypeNum," & Environment.NewLine _
                         & "                     Max(Siren.DateDebut) AS MaxDeDateDebut" & Environment.NewLine _
                         & "              FROM (SELECT DISTINCT a.Pays," & Environment.NewLine _
                         & "                                    a.Detenteur," & Environment.NewLine _
                         & "                                    a.TypeNum," & Environment.NewLine _
                         & "                                    a.Numero," & Environment.NewLine _
                         & "                                    a.DateDebut," & Environment.NewLine _
                         & "                                    a.DateFin" & Environment.NewLine _
                         & "                    FROM belterex.NUMDET a" & Environment.NewLine _
                         & "                    WHERE a.TypeNum='SIREN') AS Siren" & Environment.NewLine _
                         & "              GROUP BY Siren.Pays, Siren.Detenteur, Siren.TypeNum) AS MaxSiren" _
                         & Environment.NewLine _
                         & "  ON (n.DateDebut = MaxSiren.MaxDeDateDebut)" & Environment.NewLine _
                         & "      AND (n.TypeNum = MaxSiren.TypeNum)" & Environment.NewLine _
                         & "      AND (n.Detenteur = MaxSiren.Detenteur)" & Environment.NewLine _
                         & "      AND (n.Pays = MaxSiren.Pays);")

      '################################################################################
      '########## MODIFICATION PROCEDURE "belterex.sp_getcol_SKB_Naiss"
      '################################################################################
      Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_SKB_Naiss" & Environment.NewLine _
                         & "       @Cheptel char(8)," & Environment.NewLine _
                         & "       @Disponible bit," & Environment.NewLine _
                         & "       @Utilise bit" & Environment.NewLine _
                         & "AS" & Environment.NewLine _
                         & "BEGIN" & Environment.NewLine _
                         & "  SELECT * FROM belterex.SKB" & Environment.NewLine _
                         & "  WHERE (((TDLivr Is Not Null) AND (TypeBou=4) AND (Cheptel=@Cheptel) AND (TDaUtil is Not Null) AND (CodUtil<>5) AND (@Utilise=1))" & Environment.NewLine _
                         & "      OR ((TDLivr Is Not Null) AND (TypeBou=4) AND (Cheptel=@Cheptel) AND ((TDaUtil is Null) OR ((TDaUtil is not Null) AND (CodUtil=5))) AND (@Disponible=1))" & Environment.NewLine _
                         & "        )" & Environment.NewLine _
                         & "  ORDER BY TDAttribution ASC, Bovin ASC" & Environment.NewLine _
                         & "END")

      '################################################################################
      '########## CREATION DE LA TABLE "belterex.PCO"
      '################################################################################
      Me.EnqueueWithInfo("CREATE TABLE [belterex].[PCO] (" & Environment.NewLine _
                         & "  [Pays] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [Cheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [Civil] varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Nom] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [Tel1] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Tel2] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Fax] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Adresse] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [CPostal] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [Commune] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [Courriel] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Detenteur] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [TDDebut] datetime NOT NULL," & Environment.NewLine _
                         & "  [TDFin] datetime NULL," & Environment.NewLine _
                         & "  [Departement] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  CONSTRAINT [PCO_pk] PRIMARY KEY CLUSTERED ([Pays], [Cheptel], [Detenteur], [TDDebut])" _
                         & Environment.NewLine _
                         & ")" & Environment.NewLine _
                         & "ON [BELTEREX]")

      ' The PCO key (Pays, Cheptel, Detenteur, TDDebut) lets the same holder appear for the same
      ' herd more than once, with one row per start date.
      Me.EnqueueCreateIndex("belterex.PCO", "PCO_idx", "Departement", "INDEX")

      '################################################################################
      '########## CREATION DE LA PROCEDURE "belterex.sp_SPTBCH_VS_PCO"
      '################################################################################
      Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_PCO" & Environment.NewLine _
                         & "       @Pays char(2)," & Environment.NewLine _
                         & "       @Cheptel char(8)," & Environment.NewLine _
                         & "       @Civil varchar(4)," & Environment.NewLine _
                         & "       @Nom varchar(30)," & Environment.NewLine _
                         & "       @Tel1 varchar(30)," & Environment.NewLine _
                         & "       @Tel2 varchar(20)," & Environment.NewLine _
                         & "       @Fax varchar(20)," & Environment.NewLine _
                         & "       @Adresse varchar(30)," & Environment.NewLine _
                         & "       @Adresse2 varchar(30)," & Environment.NewLine _
                         & "       @CPostal varchar(5)," & Environment.NewLine _
                         & "       @Commune varchar(30)," & Environment.NewLine _
                         & "       @Courriel varchar(50)," & Environment.NewLine _
                         & "       @Detenteur varchar(12)," & Environment.NewLine _
                         & "       @TDDebut varchar(30)," & Environment.NewLine _
                         & "       @TDFin varchar(30)," & Environment.NewLine _
                         & "       @Departement varchar(2)" & Environment.NewLine _
                         & "AS" & Environment.NewLine _
                         & "BEGIN" & Environment.NewLine _
                         & System.Environment.NewLine _
                         & "     INSERT INTO belterex.PCO" & Environment.NewLine _
                         & "         (Pays," & Environment.NewLine _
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
                         & "          Courriel," & Environment.NewLine _
                         & "          Detenteur," & Environment.NewLine _
                         & "          TDDebut," & Environment.NewLine _
                         & "          TDFin," & Environment.NewLine _
                         & "          Departement)" & Environment.NewLine _
                         & "     VALUES" & Environment.NewLine _
                         & "         (@Pays," & Environment.NewLine _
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
                         & "          @Courriel," & Environment.NewLine _
                         & "          @Detenteur," & Environment.NewLine _
                         & "          CONVERT(datetime, @TDDebut, 102)," & Environment.NewLine _
                         & "          CONVERT(datetime, @TDFin, 102)," & Environment.NewLine _
                         & "          @Departement);" & Environment.NewLine _
                         & System.Environment.NewLine _
                         & "END")

      '################################################################################
      '########## CREATION DE LA TABLE "belterex.DETENTEUR"
      '################################################################################
      Me.EnqueueWithInfo("CREATE TABLE [belterex].[DETENTEUR] (" & Environment.NewLine _
                         & "  [PaysDetenteur] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [NumDetenteur] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [Civil] char(4) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Nom] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [Adresse] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Adresse2] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [CPostal] char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [Commune] varchar(30) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [Tel1] varchar(30) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Tel2] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Fax] varchar(20) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Courriel] varchar(50) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  [Siren] varchar(9) COLLATE French_CI_AS NULL," & Environment.NewLine _
                         & "  CONSTRAINT [DETENTEUR_pk] PRIMARY KEY CLUSTERED ([PaysDetenteur], [NumDetenteur])" _
                         & Environment.NewLine _
                         & ")" & Environment.NewLine _
                         & "ON [BELTEREX]")
      ' sp_SPTBAF_VS_PCO fills DETENTEUR with one row per distinct combination of Pays, Detenteur,
      ' Civil, Nom, Adresse, Adresse2, CPostal, Commune and Tel1 found in PCO. If one holder
      ' appears in PCO with two different values in any of those columns, the grouping yields two
      ' rows with the same key. DETENTEUR_pk is then violated and the insert fails.
      Me.EnqueueCreateIndex("belterex.DETENTEUR", "DETENTEUR_idx", "Siren", "INDEX")

      '################################################################################
      '########## CREATION DE LA TABLE "belterex.CONDUITE_CHEPTEL"
      '################################################################################
      Me.EnqueueWithInfo("CREATE TABLE [belterex].[CONDUITE_CHEPTEL] (" & Environment.NewLine _
                         & "  [PaysCheptel] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [NumCheptel] char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [PaysDetenteur] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [NumDetenteur] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  [DtDebut] datetime NOT NULL," & Environment.NewLine _
                         & "  [DtFin] datetime NULL," & Environment.NewLine _
                         & "  [Departement] varchar(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine _
                         & "  CONSTRAINT [CONDUITE_CHEPTEL_pk] PRIMARY KEY CLUSTERED ([PaysCheptel], [NumCheptel], [PaysDetenteur], [NumDetenteur], [DtDebut])" _
                         & Environment.NewLine _
                         & ")" & Environment.NewLine _
                         & "ON [BELTEREX]")
      ' sp_SPTBAF_VS_PCO copies every PCO row here and uses PCO.Pays as both PaysCheptel and
      ' PaysDetenteur. This key is PCO's key with that country repeated, so each PCO row gives a
      ' distinct row and the copy cannot collide. A NULL TDFin in PCO becomes a NULL DtFin here.
      Me.EnqueueCreateIndex("belterex.CONDUITE_CHEPTEL", "CONDUITE_CHEPTEL_idx", "DtFin", "INDEX")
      ' This is a second single-column index on the same table. It needs a name distinct from
      ' CONDUITE_CHEPTEL_idx because SQL Server requires index names to be unique within a table.
      ' Departement is NOT NULL both here and in PCO, which has its own Departement index,
      ' PCO_idx. sp_SPTBAF_VS_PCO copies PCO.Departement into this column unchanged. Keeping DtFin
      ' and Departement as separate indexes, rather than one composite, lets a filter on either
      ' column alone use its own index.
      Me.EnqueueCreateIndex("belterex.CONDUITE_CHEPTEL", "CONDUITE_CHEPTEL_idx2", "Departement", "INDEX")

      '################################################################################
      '########## CREATION DE LA PROCEDURE "belterex.sp_get_DETENTEUR"
      '################################################################################
      Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_DETENTEUR" & Environment.NewLine _
                         & "       @PaysDetenteur char(2)," & Environment.NewLine _
                         & "       @NumDetenteur varchar(12)" & Environment.NewLine _
                         & "AS" & Environment.NewLine _
                         & "BEGIN" & Environment.NewLine _
                         & System.Environment.NewLine _
                         & "  SELECT * FROM belterex.DETENTEUR" & Environment.NewLine _
                         & "  WHERE ((PaysDetenteur=@PaysDetenteur) AND (NumDetenteur=@NumDetenteur));" & Environment.NewLine _
                         & System.Environment.NewLine _
                         & "END")

      '################################################################################
      '########## CREATION DE LA PROCEDURE "belterex.sp_getcol_CONDUITE_CHEPTEL_Detenteur"
      '################################################################################
      Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CONDUITE_CHEPTEL_Detenteur" & Environment.NewLine _
                         & "       @PaysDetenteur char(2)," & Environment.NewLine _
                         & "       @NumDetenteur varchar(12)" & Environment.NewLine _
                         & "AS" & Environment.NewLine _
                         & "BEGIN" & Environment.NewLine _
                         & System.Environment.NewLine _
                         & "  SELECT * FROM belterex.CONDUITE_CHEPTEL" & Environment.NewLine _
                         & "  WHERE ((PaysDetenteur=@PaysDetenteur) AND (NumDetenteur=@NumDetenteur))" & Environment.NewLine _
                         & "  ORDER BY DtDebut ASC;" & Environment.NewLine _
                         & System.Environment.NewLine _
                         & "END")

      '################################################################################
      '########## CREATION DE LA PROCEDURE "belterex.sp_getcol_CONDUITE_CHEPTEL_Cheptel"
      '################################################################################
      Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_CONDUITE_CHEPTEL_Cheptel" & Environment.NewLine _
                         & "       @PaysCheptel char(2)," & Environment.NewLine _
                         & "       @NumCheptel char(8)" & Environment.NewLine _
                         & "AS" & Environment.NewLine _
                         & "BEGIN" & Environment.NewLine _
                         & System.Environment.NewLine _
                         & "  SELECT * FROM belterex.CONDUITE_CHEPTEL" & Environment.NewLine _
                         & "  WHERE ((PaysCheptel=@PaysCheptel) AND (NumCheptel=@NumCheptel))" & Environment.NewLine _
                         & "  ORDER BY DtDebut ASC;" & Environment.NewLine _
                         & System.Environment.NewLine _
                         & "END")

      '################################################################################
      '########## SUPPRESSION DE LA PROCEDURE "belterex.sp_get_DET"
      '################################################################################
      Me.EnqueueDropProcedure("belterex.sp_get_DET", True)

      '################################################################################
      '########## CREATION DE LA PROCEDURE "belterex.FillDetenteurSiren"
      '################################################################################
      Me.EnqueueWithInfo("CREATE PROCEDURE belterex.FillDetenteurSiren" & Environment.NewLine _
                         & "AS" & Environment.NewLine _
                         & "BEGIN" & Environment.NewLine _
                         & Environment.NewLine _
                         & "     /* Mise à Null des Siren de la table belterex.DETENTEUR */" & Environment.NewLine _
                         & "     UPDATE belterex.DETENTEUR" & Environment.NewLine _
                         & "     SET Siren=NULL;" & Environment.NewLine _
                         & Environment.NewLine _
                         & "     /* Remplissage du Siren de la table belterex.DETENTEUR */" & Environment.NewLine _
                         & "     UPDATE belterex.DETENTEUR" & Environment.NewLine _
                         & "     SET Siren=s.Numero" & Environment.NewLine _
                         & "     FROM BELTEREX.DETENTEUR d" & Environment.NewLine _
                         & "     INNER JOIN belterex.V_Detenteur_Dernier_SIREN s" & Environment.NewLine _
                         & "     ON ((d.PaysDetenteur=s.Pays) AND (d.NumDetenteur=s.Detenteur))" & Environment.NewLine _
                         & Environment.NewLine _
                         & "END")

      '################################################################################
      '########## RECREATION DE LA PROCEDURE "belterex.sp_SPTBAF_VS_NUMDET"
      '################################################################################
      Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_VS_NUMDET" & Environment.NewLine _
                         & "AS" & Environment.NewLine _
                         & "BEGIN" & Environment.NewLine _
                         & Environment.NewLine _
                         & "     /* Remplissage du Siren de la table belterex.DETENTEUR */" _
                         & Environment.NewLine _
                         & "     EXEC belterex.FillDetenteurSiren;" _
                         & Environment.NewLine _
                         & Environment.NewLine _
                         & "END")

      '################################################################################
      '########## CREATION DE LA PROCEDURE "belterex.sp_SPTBAF_VS_PCO"
      '################################################################################
      Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBAF_VS_PCO" & Environment.NewLine _
                         & "AS" & Environment.NewLine _
                         & "BEGIN" & Environment.NewLine _
                         & Environment.NewLine _
                         & "     /* Vidage des tables */" & Environment.NewLine _
                         & "     TRUNCATE TABLE belterex.CONDUITE_CHEPTEL;" _
                         & Environment.NewLine _
                         & "     TRUNCATE TABLE belterex.DETENTEUR;" & Environment.NewLine _
                         & Environment.NewLine _
                         & "     /* Remplissage belterex.CONDUITE_CHEPTEL */" & Environment.NewLine _
                         & "     INSERT belterex.CONDUITE_CHEPTEL" & Environment.NewLine _
                         & "           (PaysCheptel, NumCheptel," & Environment.NewLine _
                         & "            PaysDetenteur, NumDetenteur," & Environment.NewLine _
                         & "            DtDebut, DtFin," & Environment.NewLine _
                         & "            Departement)" & Environment.NewLine _
                         & "     SELECT Pays, Cheptel," & Environment.NewLine _
                         & "            Pays, Detenteur," & Environment.NewLine _
                         & "            TDDebut, TDFin," & Environment.NewLine _
                         & "            Departement" & Environment.NewLine _
                         & "     FROM belterex.PCO;" & Environment.NewLine _
                         & Environment.NewLine _
                         & "     /* Remplissage belterex.DETENTEUR */" & Environment.NewLine _
                         & "     INSERT belterex.DETENTEUR" & Environment.NewLine _
                         & "           (PaysDetenteur, NumDetenteur," & Environment.NewLine _
                         & "            Civil, Nom," & Environment.NewLine _
                         & "            Adresse, Adresse2," & Environment.NewLine _
                         & "            CPostal, Commune," & Environment.NewLine _
                         & "            Tel1)" & Environment.NewLine _
                         & "     SELECT Pays, Detenteur," & Environment.NewLine _
                         & "            Civil, Nom," & Environment.NewLine _
                         & "            Adresse, Adresse2," & Environment.NewLine _
                         & "            CPostal, Commune," & Environment.NewLine _
                         & "            Tel1" & Environment.NewLine _
                         & "     FROM belterex.PCO" & Environment.NewLine _
                         & "     GROUP BY Pays, Detenteur," & Environment.NewLine _
                         & "              Civil, Nom," & Environment.NewLine _
                         & "              Adresse, Adresse2," & Environment.NewLine _
                         & "              CPostal, Commune," & Environment.NewLine _
                         & "              Tel1;" & Environment.NewLine _
                         & Environment.NewLine _
                         & "     UPDATE belterex.DETENTEUR" & Environment.NewLine _
                         & "     SET Tel2=p.Tel2" & Environment.NewLine _
                         & "     FROM belterex.DETENTEUR d INNER JOIN" & Environment.NewLine _
                         & "     (SELECT Pays, Detenteur, Tel2" & Environment.NewLine _
                         & "      FROM belterex.PCO" & Environment.NewLine _
                         & "      WHERE Tel2 IS NOT NULL) as p" & Environment.NewLine _
                         & "     ON ((d.PaysDetenteur=p.Pays) AND (d.NumDetenteur=p.Detenteur));" _
                         & Environment.NewLine _
                         & Environment.NewLine _
                         & "     UPDATE belterex.DETENTEUR" & Environment.NewLine _
                         & "     SET Fax=p.Fax" & Environment.NewLine _
                         & "     FROM belterex.DETENTEUR d INNER JOIN" & Environment.NewLine _
                         & "     (SELECT Pays, Detenteur, Fax" & Environment.NewLine _
                         & "      FROM belterex.PCO" & Environment.NewLine _
                         & "      WHERE Fax IS NOT NULL) as p" & Environment.NewLine _
                         & "     ON ((d.PaysDetenteur=p.Pays) AND (d.NumDetenteur=p.Detenteur));" _
                         & Environment.NewLine _
                         & Environment.NewLine _
                         & "     UPDATE belterex.DETENTEUR" & Environment.NewLine _
                         & "     SET Courriel=p.Courriel" & Environment.NewLine _
                         & "     FROM belterex.DETENTEUR d INNER JOIN" & Environment.NewLine _
                         & "     (SELECT Pays, Detenteur, Courriel" & Environment.NewLine _
                         & "      FROM belterex.PCO" & Environment.NewLine _
                         & "      WHERE Courriel IS NOT NULL) as p" & Environment.NewLine _
                         & "     ON ((d.PaysDetenteur=p.Pays) AND (d.NumDetenteur=p.Detenteur));" _
                         & Environment.NewLine _
                         & Environment.NewLine _
                         & "     /* Remplissage du Siren de la table belterex.DETENTEUR */" _
                         & Environment.NewLine _
                         & "     EXEC belterex.FillDetenteurSiren;" _
                         & Environment.NewLine _
                         & Environment.NewLine _
                         & "END")

    End Sub
#End Region
  End Class
End Namespace
