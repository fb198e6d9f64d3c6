' Upgrades the schema from version 75 to 76 by rebuilding the internet subscription tables around
' packs. Both tables are emptied, REF_ABO_INTERNET gains a parent-service column, and ABO_INTERNET
' loses EstActif and is re-keyed on herd, start date and pack. The insert procedure is rewritten
' to derive the pack and service codes from the reference table. New query procedures list
' subscriptions by service or by pack, optionally only those active at a given date.
Imports GallaTor.Core
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
  Friend NotInheritable Class Version0075To0076Updater
    Inherits BaseSqlServerUpdater

#Region "Constructeur"

    Public Sub New()
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 75, 76)
    End Sub

#End Region

#Region "Méthodes"

    Protected Overrides Sub FillSqlCommands()
      Maj_REF_ABO_INTERNET()
      Maj_ABO_INTERNET()

    End Sub

    Private Sub Maj_REF_ABO_INTERNET()
      ' Until the reference table is filled again, every pack lookup in sp_SPTBCH_V_ABO_INTERNET
      ' returns NULL.
      Enqueue("TRUNCATE TABLE belterex.REF_ABO_INTERNET;")
      EnqueueCreateColumn("belterex", "REF_ABO_INTERNET", "CodeServiceParent", "varchar(10)", True)

    End Sub

    Private Sub Maj_ABO_INTERNET()
      ' The table is emptied first, so rebuilding the key cannot fail on existing rows that lack
      ' or duplicate the new key values.
      Enqueue("TRUNCATE TABLE belterex.ABO_INTERNET;")

      ' The old key is dropped before EstActif is removed and recreated only afterwards, on
      ' Cheptel, TDatDebAbo and CodePack.
      EnqueueDropPrimaryKey("belterex.ABO_INTERNET", "ABO_INTERNET_pk", False)
      EnqueueDropColumn("belterex", "ABO_INTERNET", "EstActif", False)
      EnqueueCreatePrimaryKey("belterex.ABO_INTERNET", "ABO_INTERNET_pk", "Cheptel, TDatDebAbo, CodePack", "BELTEREX")

      ' Dates arrive as style 102 text (yyyy.mm.dd). With start 2016.03.01 and end 2016.02.01, the
      ' end is cleared and the subscription becomes open-ended. Departement is the first two
      ' characters of Cheptel, so 35123456 gives 35. An unknown service leaves CodePack NULL, the
      ' equality test finds nothing, and the insert then meets a key column that cannot hold NULL.
      ' A service that matches several packs makes the scalar subquery raise an error.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_ABO_INTERNET
       @Cheptel varchar(15),
       @Civil varchar(35),
       @Adresse varchar(30),
       @Adresse2 varchar(30),
       @CPostal varchar(5),
       @Commune varchar(30),
       @Service varchar(50),
       @TDatDebAbo varchar(10),
       @TDatFinAbo varchar(10)
AS
BEGIN

       -- On nettoie la valeur @Service des espaces à droite et à gauche
       SET @Service = RTRIM(LTRIM(@Service));

       -- On détermine le CodePack (à partir de Service depuis refonte abonnements fin 2015)
       DECLARE @CodePack varchar(10);
       SET @CodePack=(SELECT Code FROM belterex.REF_ABO_INTERNET
                         WHERE (((NomBelterex1 IS NOT NULL) AND (NomBelterex1=@Service) AND (Categorie='PACK'))
                             OR ((NomBelterex2 IS NOT NULL) AND (NomBelterex2=@Service) AND (Categorie='PACK'))))

       -- On détermine le CodeService (qui découle du CodePack)
       DECLARE @CodeService varchar(10);
       SET @CodeService=(SELECT CodeServiceParent FROM belterex.REF_ABO_INTERNET
                         WHERE (Code=@CodePack) AND (Categorie='PACK'))

	   -- A activer si blocage nouveau pack hors table de référence --
	   /*IF (@CodePack IS NULL) SET @CodePack='## NULL ##';
	   IF (@CodeService IS NULL) SET @CodeService='## NULL ##'; */

       -- On fait un test si la date de fin est avant la date de début
       -- On met la date de fin à NULL si c'est le cas
       IF (CONVERT(datetime, @TDatDebAbo, 102)>CONVERT(datetime, @TDatFinAbo, 102)) SET @TDatFinAbo=NULL;

       -- On cherche si l'enregistrement existe déjà (sur les champs clé)
       DECLARE @NbEnr int;
       SET @NbEnr = (SELECT COUNT(*) FROM belterex.ABO_INTERNET
                     WHERE ((Cheptel=@Cheptel) AND
                            (TDatDebAbo=CONVERT(datetime, @TDatDebAbo, 102)) AND
                            (CodePack=@CodePack)))

       -- On ajoute l'enregistrement s'il n'exite pas encore
       IF (@NbEnr=0)
       BEGIN
         INSERT INTO belterex.ABO_INTERNET
                (Cheptel,
                 Civil,
                 Adresse,
                 Adresse2,
                 CPostal,
                 Commune,
                 Service,
                 Pack,
                 TDatDebAbo,
                 TDatFinAbo,
                 Departement,
                 CodeService,
                 CodePack)
         VALUES
                (@Cheptel,
                 @Civil,
                 @Adresse,
                 @Adresse2,
                 @CPostal,
                 @Commune,
                 @Service,
                 @Service, -- Pack identique au service depuis refonte abonnement fin 2015
                 CONVERT(datetime, @TDatDebAbo, 102),
                 CONVERT(datetime, @TDatFinAbo, 102),
                 LEFT(@Cheptel, 2),
                 @CodeService,
                 @CodePack)
       END

END")

      ' Only delegates to the main procedure, so both entry points share the same rules.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_ABO_INTERNET_AUTRES
       @Cheptel varchar(15),
       @Civil varchar(35),
       @Adresse varchar(30),
       @Adresse2 varchar(30),
       @CPostal varchar(5),
       @Commune varchar(30),
       @Service varchar(50),
       @TDatDebAbo varchar(10),
       @TDatFinAbo varchar(10)
AS
BEGIN

       EXEC belterex.SP_SPTBCH_V_ABO_INTERNET @Cheptel, @Civil, @Adresse, @Adresse2, @CPostal, @Commune,
                                           @Service, @TDatDebAbo, @TDatFinAbo

END")

      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_ABO_INTERNET_Service
       @CodeService varchar(10)
AS
BEGIN
  SELECT *
  FROM belterex.ABO_INTERNET
  WHERE CodeService=@CodeService
  ORDER BY Cheptel ASC
END")

      ' The end date is exclusive. A subscription ending 2016.06.30 is not returned for @DtActif
      ' 2016.06.30, but a start on that same day is returned.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_ABO_INTERNET_ServiceActif
       @CodeService varchar(10),
       @DtActif datetime
AS
BEGIN
  SELECT *
  FROM belterex.ABO_INTERNET
  WHERE ((CodeService=@CodeService) AND
         (TDatDebAbo<=@DtActif) AND ((TDatFinAbo IS NULL) OR (TDatFinAbo>@DtActif)))
  ORDER BY Cheptel ASC
END")

      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_ABO_INTERNET_Pack
       @CodePack varchar(10)
AS
BEGIN
  SELECT *
  FROM belterex.ABO_INTERNET
  WHERE CodePack=@CodePack
  ORDER BY Cheptel ASC
END")

      ' This uses the same active-date rule as ServiceActif, filtered on CodePack instead of
      ' CodeService.
      EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_ABO_INTERNET_PackActif
       @CodePack varchar(10),
       @DtActif datetime
AS
BEGIN
  SELECT *
  FROM belterex.ABO_INTERNET
  WHERE ((CodePack=@CodePack) AND
         (TDatDebAbo<=@DtActif) AND ((TDatFinAbo IS NULL) OR (TDatFinAbo>@DtActif)))
  ORDER BY Cheptel ASC
END")

    End Sub

#End Region

  End Class
End Namespace
