' Moves a SQL Server schema forward one version by queueing an ordered list of statements, which
' FillSqlCommands fills in for the base updater. The queued statements do four things to the
' tables. They rename the REF_ABO_INTERNET key column and add a four-character Categorie so that
' services and packs share that table. They rebuild its primary key on both columns and add
' CodePack to ABO_INTERNET. Two stored procedures are then rewritten. Later statements rely on
' earlier ones: the new key and the import procedure both read the renamed Code and the new
' Categorie columns.
Imports GallaTor.Data

Namespace Lordaren.Belterex.Data.Updates

  ''' <summary>
  ''' Sealed and visible only inside its assembly; apart from construction, everything it
  ''' contributes is the statement list in FillSqlCommands. Any statement added there must run
  ''' against a database already shaped by the steps queued before it.
  ''' </summary>
  Friend NotInheritable Class Version0042To0043Updater
    Inherits SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Takes no arguments, so callers create it directly; the data worker and checker it needs are
    ''' built here rather than supplied from outside.
    ''' </summary>
    Public Sub New()
      ' Passes a fresh BelterexDataWorker from its factory method, a new BelterexDataChecker, and
      ' the numbers 42 and 43, which match the version pair in the class name. The class declares
      ' no fields, so these objects are held and used only by the base updater.
      MyBase.New(BelterexDataWorker.NewInstance(),
                 New BelterexDataChecker(),
                 42, 43)
    End Sub

    ''' <summary>
    ''' Queues seven steps in an order that matters. The rename and the new Categorie column come
    ''' before the key at step 4 and the procedure at step 6, which both use them. ABO_INTERNET_fk
    ''' is dropped first, as SQL Server refuses to drop a primary key that a foreign key still
    ''' references. The stats procedure empties TAUREAUX_POTENTIELS and reloads males (Sexe '1')
    ''' with no TDsortie, grouped to one row per distinct value set. It then sets genealogy fields
    ''' from GEN, and offspring counts from GEN by father and from BOVIDE; rows without a match are
    ''' left unchanged.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      '  1. On modifie le nom d'un champ du REF_ABO_INTERNET
      Enqueue("EXEC sp_rename N'[belterex].[REF_ABO_INTERNET].[IdService]', N'Code', 'COLUMN'")

      '  2. On ajoute un nouveau champ 'Categorie' au REF_ABO_INTERNET
      '     avec comme contrainte Not Null et Défaut à 'SERV'
      EnqueueCreateColumn("belterex", "REF_ABO_INTERNET", "Categorie", "char(4)", True, False, "'SERV'")

      '  3. On supprime la FK du protoype ABO_INTERNET
      EnqueueDropForeignKey("belterex.ABO_INTERNET", "ABO_INTERNET_fk")

      '  4. On change la PK du REF_ABO_INTERNET
      EnqueueDropPrimaryKey("belterex.REF_ABO_INTERNET", "REF_ABO_INTERNET_pk", True)
      ' Keyed on Categorie then Code, a Code may recur across categories but not within one; under
      ' step 2's default, rows already present carry 'SERV'. Step 6 trims @Service and @Pack and
      ' matches each to NomBelterex1 or NomBelterex2 within 'SERV' or 'PACK'; no match leaves that
      ' code NULL. Service code FTP or EDEL_TOUT forces an equal pack code. A NULL end date, or
      ' one before the start (style 102, yyyy.mm.dd), ends up NULL with EstActif 1; otherwise
      ' EstActif is 0. It inserts only when no row shares Cheptel, start date, CodeService and
      ' EstActif; a NULL CodeService never matches, so that case always inserts.
      EnqueueCreatePrimaryKey("belterex.REF_ABO_INTERNET", "REF_ABO_INTERNET_pk", "Categorie, Code", "BELTEREX")

      '  5. On ajoute un nouveau champ 'CodePack' à la table ABO_INTERNET
      '     avec comme contrainte Not Null et Défaut à 'XXX'
      EnqueueCreateColumn("belterex", "ABO_INTERNET", "CodePack", "varchar(10)", True, False, "'XXX'")

      '  6. On modifie les SP_SPTBCH_V_ABO_INTERNET
      '     -> Les tests ci-dessous choisissent la catégorie 'SERV'
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_ABO_INTERNET" & Environment.NewLine &
                    "       @Cheptel varchar(15)," & Environment.NewLine &
                    "       @Civil varchar(35)," & Environment.NewLine &
                    "       @Adresse varchar(30)," & Environment.NewLine &
                    "       @Adresse2 varchar(30)," & Environment.NewLine &
                    "       @CPostal varchar(5)," & Environment.NewLine &
                    "       @Commune varchar(30)," & Environment.NewLine &
                    "       @Service varchar(255)," & Environment.NewLine &
                    "       @Pack varchar(50)," & Environment.NewLine &
                    "       @TDatDebAbo varchar(10)," & Environment.NewLine &
                    "       @TDatFinAbo varchar(10)," & Environment.NewLine &
                    "       @Departement varchar(2)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine & Environment.NewLine &
                    "       -- On détermine le CodeService" & Environment.NewLine &
                    "       DECLARE @CodeService varchar(10);" & Environment.NewLine &
                    "       SET @Service = RTRIM(LTRIM(@Service));" & Environment.NewLine &
                    "       SET @CodeService=(SELECT Code FROM belterex.REF_ABO_INTERNET" & Environment.NewLine &
                    "                         WHERE (((NomBelterex1 IS NOT NULL) AND (NomBelterex1=@Service) AND (Categorie='SERV'))" & Environment.NewLine &
                    "                             OR ((NomBelterex2 IS NOT NULL) AND (NomBelterex2=@Service) AND (Categorie='SERV'))))" & Environment.NewLine & Environment.NewLine &
                    "       -- On détermine le CodePack" & Environment.NewLine &
                    "       DECLARE @CodePack varchar(10);" & Environment.NewLine &
                    "       SET @Pack = RTRIM(LTRIM(@Pack));" & Environment.NewLine &
                    "       SET @CodePack=(SELECT Code FROM belterex.REF_ABO_INTERNET" & Environment.NewLine &
                    "                         WHERE (((NomBelterex1 IS NOT NULL) AND (NomBelterex1=@Pack) AND (Categorie='PACK'))" & Environment.NewLine &
                    "                             OR ((NomBelterex2 IS NOT NULL) AND (NomBelterex2=@Pack) AND (Categorie='PACK'))))" & Environment.NewLine & Environment.NewLine &
                    "       -- On crée un CodePack spécial pour le FTP" & Environment.NewLine &
                    "       IF (@CodeService='FTP') SET @CodePack='FTP';" & Environment.NewLine & Environment.NewLine &
                    "       -- On crée un CodePack spécial pour le EDEL_TOUT" & Environment.NewLine &
                    "       IF (@CodeService='EDEL_TOUT') SET @CodePack='EDEL_TOUT';" & Environment.NewLine & Environment.NewLine &
                    "       -- On fait un test si la date de fin est avant la date de début" & Environment.NewLine &
                    "       -- On met la date de fin à NULL si c'est le cas" & Environment.NewLine &
                    "       IF (CONVERT(datetime, @TDatDebAbo, 102)>CONVERT(datetime, @TDatFinAbo, 102)) SET @TDatFinAbo=NULL;" & Environment.NewLine & Environment.NewLine &
                    "       -- On cherche si l'enregistrement existe déjà (sur les champs clé)" & Environment.NewLine &
                    "       DECLARE @EstActif int;" & Environment.NewLine &
                    "       IF (@TDatFinAbo IS NULL)" & Environment.NewLine &
                    "         BEGIN" & Environment.NewLine &
                    "              SET @EstActif = 1;" & Environment.NewLine &
                    "         END" & Environment.NewLine &
                    "       ELSE" & Environment.NewLine &
                    "         BEGIN" & Environment.NewLine &
                    "              SET @EstActif = 0;" & Environment.NewLine &
                    "         END" & Environment.NewLine &
                    "       DECLARE @NbEnr int;" & Environment.NewLine &
                    "       SET @NbEnr = (SELECT COUNT(*) FROM belterex.ABO_INTERNET" & Environment.NewLine &
                    "                     WHERE ((Cheptel=@Cheptel) AND" & Environment.NewLine &
                    "                            (TDatDebAbo=CONVERT(datetime, @TDatDebAbo, 102)) AND" & Environment.NewLine &
                    "                            (CodeService=@CodeService) AND" & Environment.NewLine &
                    "                            (EstActif=@EstActif)))" & Environment.NewLine & Environment.NewLine &
                    "       -- On ajoute l'enregistrement s'il n'exite pas encore" & Environment.NewLine &
                    "       IF (@NbEnr=0)" & Environment.NewLine &
                    "       BEGIN" & Environment.NewLine &
                    "         INSERT INTO belterex.ABO_INTERNET" & Environment.NewLine &
                    "                (Cheptel," & Environment.NewLine &
                    "                 Civil," & Environment.NewLine &
                    "                 Adresse," & Environment.NewLine &
                    "                 Adresse2," & Environment.NewLine &
                    "                 CPostal," & Environment.NewLine &
                    "                 Commune," & Environment.NewLine &
                    "                 Service," & Environment.NewLine &
                    "                 Pack," & Environment.NewLine &
                    "                 TDatDebAbo," & Environment.NewLine &
                    "                 TDatFinAbo," & Environment.NewLine &
                    "                 Departement," & Environment.NewLine &
                    "                 CodeService," & Environment.NewLine &
                    "                 CodePack)" & Environment.NewLine &
                    "         VALUES" & Environment.NewLine &
                    "                (@Cheptel," & Environment.NewLine &
                    "                 @Civil," & Environment.NewLine &
                    "                 @Adresse," & Environment.NewLine &
                    "                 @Adresse2," & Environment.NewLine &
                    "                 @CPostal," & Environment.NewLine &
                    "                 @Commune," & Environment.NewLine &
                    "                 @Service," & Environment.NewLine &
                    "                 @Pack," & Environment.NewLine &
                    "                 CONVERT(datetime, @TDatDebAbo, 102)," & Environment.NewLine &
                    "                 CONVERT(datetime, @TDatFinAbo, 102)," & Environment.NewLine &
                    "                 @Departement," & Environment.NewLine &
                    "                 @CodeService," & Environment.NewLine &
                    "                 @CodePack)" & Environment.NewLine &
                    "       END" & Environment.NewLine & Environment.NewLine &
                    "END")

      '  7. On modifie le SP stats.sp_Reload_TAUREAUX_POTENTIELS
      EnqueueWithInfo("ALTER PROCEDURE stats.sp_Reload_TAUREAUX_POTENTIELS" & Environment.NewLine &
                 "AS" & Environment.NewLine &
                 "BEGIN" & Environment.NewLine & Environment.NewLine &
                 "  /* Effacement de la table */" & Environment.NewLine &
                 "  TRUNCATE TABLE stats.TAUREAUX_POTENTIELS;" & Environment.NewLine & Environment.NewLine &
                 "  /* Chargement des mâles : - Présent dans un cheptel */" & Environment.NewLine &
                 "  INSERT INTO stats.TAUREAUX_POTENTIELS" & Environment.NewLine &
                 "        (CpBovin," & Environment.NewLine &
                 "         NumBovin," & Environment.NewLine &
                 "         CpCheptelPresence," & Environment.NewLine &
                 "         NumCheptelPresence," & Environment.NewLine &
                 "         TyRaPere," & Environment.NewLine &
                 "         TyRaMere," & Environment.NewLine &
                 "         TyRaSujet," & Environment.NewLine &
                 "         DtNaissance," & Environment.NewLine &
                 "         Nom," & Environment.NewLine &
                 "         DernRefGen," & Environment.NewLine &
                 "         DernDateRefGen)" & Environment.NewLine &
                 "  SELECT mou.CpBovin," & Environment.NewLine &
                 "         mou.Bovin," & Environment.NewLine &
                 "         mou.CpCheptel," & Environment.NewLine &
                 "         mou.Cheptel," & Environment.NewLine &
                 "         bo.TypeRacialPere," & Environment.NewLine &
                 "         bo.TypeRacialMere," & Environment.NewLine &
                 "         bo.TypeRacial," & Environment.NewLine &
                 "         bo.DtNaissance," & Environment.NewLine &
                 "         bo.Nom," & Environment.NewLine &
                 "         bo.DernRefGen," & Environment.NewLine &
                 "         bo.DernDateRefGen" & Environment.NewLine &
                 "  FROM belterex.MVT mou" & Environment.NewLine &
                 "  INNER JOIN belterex.BOV bo ON (mou.CpBovin = bo.CpBovin) AND (mou.Bovin = bo.NumBovin)" & Environment.NewLine &
                 "  WHERE ((mou.TDsortie Is Null) AND (mou.Sexe='1'))" & Environment.NewLine &
                 "  GROUP BY mou.CpBovin," & Environment.NewLine &
                 "           mou.Bovin," & Environment.NewLine &
                 "           mou.CpCheptel," & Environment.NewLine &
                 "           mou.Cheptel," & Environment.NewLine &
                 "           bo.TypeRacialPere," & Environment.NewLine &
                 "           bo.TypeRacialMere," & Environment.NewLine &
                 "           bo.TypeRacial," & Environment.NewLine &
                 "           bo.DtNaissance," & Environment.NewLine &
                 "           bo.Nom," & Environment.NewLine &
                 "           bo.DernRefGen," & Environment.NewLine &
                 "           bo.DernDateRefGen;" & Environment.NewLine & Environment.NewLine &
                 "  /* Mise à jour des champs : - TypeGenealogie" & Environment.NewLine &
                 "                              - IndicateurGenCertifie  */" & Environment.NewLine &
                 "  UPDATE tx" & Environment.NewLine &
                 "  SET tx.TypeGenealogie = g.IndicateurTypeFiliation," & Environment.NewLine &
                 "      tx.IndicateurGenCertifie = g.IndEcbCert" & Environment.NewLine &
                 "  FROM stats.TAUREAUX_POTENTIELS tx" & Environment.NewLine &
                 "  INNER JOIN belterex.GEN g ON (tx.NumBovin = g.Bovin) AND (tx.CpBovin = g.CPBovin);" & Environment.NewLine & Environment.NewLine &
                 "  /* Mise à jour des champs : - NbDescendantsCPB  */" & Environment.NewLine &
                 "  UPDATE tx" & Environment.NewLine &
                 "  SET tx.NbDescendantsCPB=vx.NbVeaux" & Environment.NewLine &
                 "  FROM stats.TAUREAUX_POTENTIELS tx" & Environment.NewLine &
                 "  INNER JOIN" & Environment.NewLine &
                 "    (SELECT t.CpBovin," & Environment.NewLine &
                 "            t.NumBovin," & Environment.NewLine &
                 "            COUNT(g.Bovin) AS NbVeaux" & Environment.NewLine &
                 "     FROM (SELECT DISTINCT CpBovin, NumBovin FROM stats.TAUREAUX_POTENTIELS) t" & Environment.NewLine &
                 "     INNER JOIN belterex.GEN g ON (t.NumBovin = g.NumPere) AND (t.CpBovin = g.CPNumPere)" & Environment.NewLine &
                 "     GROUP BY t.CpBovin, t.NumBovin) vx" & Environment.NewLine &
                 "  ON (tx.CpBovin=vx.CpBovin) AND (tx.NumBovin=vx.NumBovin);" & Environment.NewLine & Environment.NewLine &
                 "  /* Mise à jour des champs : - NbDescendantsIPG  */" & Environment.NewLine &
                 "  /*  !!! UTILISATION DE BOVIDE EN ATTENDANT LA MAJ DE VS_BOV avec info père !!! */" & Environment.NewLine &
                 "  UPDATE tx" & Environment.NewLine &
                 "  SET tx.NbDescendantsIPG=vx.NbVeaux" & Environment.NewLine &
                 "  FROM stats.TAUREAUX_POTENTIELS tx" & Environment.NewLine &
                 "  INNER JOIN" & Environment.NewLine &
                 "    (SELECT t.CpBovin," & Environment.NewLine &
                 "            t.NumBovin," & Environment.NewLine &
                 "            COUNT(b.NUNATI) AS NbVeaux" & Environment.NewLine &
                 "     FROM (SELECT DISTINCT CpBovin, NumBovin FROM stats.TAUREAUX_POTENTIELS) t" & Environment.NewLine &
                 "     INNER JOIN belterex.BOVIDE b ON (t.CpBovin = b.COPAPI) AND (t.NumBovin = b.NUPEIP)" & Environment.NewLine &
                 "     GROUP BY t.CpBovin, t.NumBovin) vx" & Environment.NewLine &
                 "  ON (tx.CpBovin=vx.CpBovin) AND (tx.NumBovin=vx.NumBovin);" & Environment.NewLine & Environment.NewLine &
                 "END")


    End Sub

  End Class

End Namespace
