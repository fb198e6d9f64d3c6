' Repairs participation criteria and category codes for the MANELV tables, then refreshes the
' objects that read them. The criteria table loses its unique constraint, has NULL Race and
' Categorie replaced by 'XX' and '--' and made NOT NULL, and then regains the constraint. Group,
' section and bovin rows holding 'xx' move to 'XX', '--' and 'IN'. The MAELCA list in
' ref.REF_DIVERS is rebuilt with ten codes, the bovin view is redefined to label categories from
' that list, and a per-section bovin count procedure is recreated. The constructor passes 62 and
' 63 to the base updater, and FillSqlCommands queues the statements in the order the SQL needs
' them.
Namespace Lordaren.Elevage.Data.Updates

  Friend NotInheritable Class Version0062To0063Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    Public Sub New()
      MyBase.New(EdeDataWorker.NewInstance,
                 New EdeDataChecker,
                 62,
                 63)

    End Sub

    Protected Overrides Sub FillSqlCommands()


      '========================================================
      ' CORRECTION DE L'IMPORT DES CRITERES DE PARTICIPATIONS
      '========================================================
      ' Remplacer race et categ null par 'xx'
      ' Enlever contrainte de ce champ pour pouvoir les modifier
      ' Ajouter catégorie 'IN' (inconnue)
      ' Remplacer valeur de race et categ à 'xx' pour remettre la contrainte.

      Enqueue("ALTER TABLE ede.MANELV_CRIT_PARTICIPATION DROP CONSTRAINT MANELV_CRIT_PARTICIPATION_uq")
      ' NULL Race becomes 'XX' before the column turns NOT NULL: the ALTER COLUMN below fails
      ' while any NULL remains, so these two steps must keep this order.
      Enqueue("UPDATE ede.MANELV_CRIT_PARTICIPATION SET Race='XX' WHERE Race IS NULL;")
      Enqueue("ALTER TABLE ede.MANELV_CRIT_PARTICIPATION ALTER COLUMN Race varchar(2) NOT NULL;")
      ' Categorie gets '--', the same code the MAELCA list labels '[Toutes catégories]'. It must
      ' likewise be filled before its NOT NULL change.
      Enqueue("UPDATE ede.MANELV_CRIT_PARTICIPATION SET Categorie='--' WHERE Categorie IS NULL;")
      Enqueue("ALTER TABLE ede.MANELV_CRIT_PARTICIPATION ALTER COLUMN Categorie varchar(2) NOT NULL;")
      ' Re-added only after both columns are NOT NULL, and placed on the EDE filegroup. It fails
      ' if the replacements created duplicates: for one CdEvenement, Categorie and NumLact, a row
      ' whose Race was NULL and one already holding 'XX' now share all four values.
      EnqueueWithInfo("ALTER TABLE ede.MANELV_CRIT_PARTICIPATION" & Environment.NewLine &
        "ADD CONSTRAINT MANELV_CRIT_PARTICIPATION_uq" & Environment.NewLine &
        "UNIQUE NONCLUSTERED (CdEvenement, Race, Categorie, NumLact)" & Environment.NewLine &
        "WITH (" & Environment.NewLine &
        "  PAD_INDEX = OFF," & Environment.NewLine &
        "  IGNORE_DUP_KEY = OFF," & Environment.NewLine &
        "  STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
        "  ALLOW_ROW_LOCKS = ON," & Environment.NewLine &
        "  ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
        "ON EDE")


      ' Brings group races from lowercase 'xx' to the 'XX' used in the criteria table, while
      ' sections get '--' on the next line.
      Enqueue("UPDATE ede.MANELV_GROUPE SET Race='XX' WHERE Race='xx';")
      Enqueue("UPDATE ede.MANELV_SECTION SET Categorie='--' WHERE Categorie='xx';")

      ' Bovins take 'IN' instead, the code the MAELCA list below labels 'Indéterminé'. An unknown
      ' animal category therefore stays distinct from the '--' that means every category.
      Enqueue("UPDATE ede.MANELV_BOVINS SET Categorie='IN' WHERE Categorie='xx';")
      ' Every MAELCA row is removed first, so the ten inserts below leave exactly that list, with
      ' Ordre 0 to 9, whatever codes were present before.
      Enqueue("DELETE FROM ref.REF_DIVERS WHERE CodeRef='MAELCA';")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','--','[Toutes catégories]',0);")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','IN','Indéterminé',1);")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','GL','Génisse laitière',2);")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VL','Vache laitière',3);")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VT','Vache tarie',4);")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','GA','Génisse allaitante',5);")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VA','Vache allaitante',6);")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','BP','Bovin en présentation',7);")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','MA','Mâle',8);")
      Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VX','Veau',9);")

      ' SCHEMABINDING ties the view to the columns it names. Every join is LEFT, so a bovin stays
      ' in the result when its section, group or category label is missing; its LibCategorie is
      ' then NULL. The MAELCA values inserted above are distinct, so the label join matches at
      ' most one row, and a bovin in 'IN' reads 'Indéterminé'.
      EnqueueWithInfo("ALTER VIEW ede.V_MANELEV_BOVIN_DONNEES" & Environment.NewLine &
        "WITH SCHEMABINDING" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "SELECT bo.IDBovin," & Environment.NewLine &
        "    bo.CdEvenement," & Environment.NewLine &
        "    bo.CdSection," & Environment.NewLine &
        "    sct.CdGroupe," & Environment.NewLine &
        "    bo.NumOrdre," & Environment.NewLine &
        "    bo.CpBovin," & Environment.NewLine &
        "    bo.Bovin," & Environment.NewLine &
        "    bo.Categorie," & Environment.NewLine &
        "    RefCategorie.LibRef AS LibCategorie," & Environment.NewLine &
        "    bo.Sexe," & Environment.NewLine &
        "    bo.DtNaiss," & Environment.NewLine &
        "    bo.Nom," & Environment.NewLine &
        "    bo.RaceSujet," & Environment.NewLine &
        "    bo.CpMere," & Environment.NewLine &
        "    bo.NumMere," & Environment.NewLine &
        "    bo.NomMere," & Environment.NewLine &
        "    bo.RaceMere," & Environment.NewLine &
        "    bo.CpPere," & Environment.NewLine &
        "    bo.NumPere," & Environment.NewLine &
        "    bo.NomPere," & Environment.NewLine &
        "    bo.RacePere," & Environment.NewLine &
        "    bo.NomGrandPereMaternel," & Environment.NewLine &
        "    bo.AgeMois," & Environment.NewLine &
        "    bo.CpChepDet," & Environment.NewLine &
        "    bo.NumChepDet," & Environment.NewLine &
        "    bo.NomChepDet," & Environment.NewLine &
        "    bo.Adr1ChepDet," & Environment.NewLine &
        "    bo.Adr2ChepDet," & Environment.NewLine &
        "    bo.CPostChepDet," & Environment.NewLine &
        "    bo.VilleChepDet," & Environment.NewLine &
        "    bo.DtDerniereIA," & Environment.NewLine &
        "    bo.DtDernierVelage," & Environment.NewLine &
        "    bo.NumLactEnCours," & Environment.NewLine &
        "    bo.TypePerfLait," & Environment.NewLine &
        "    bo.PerfLaitNumLact," & Environment.NewLine &
        "    bo.PerfLaitDureeLact," & Environment.NewLine &
        "    bo.PerfLaitProd305j," & Environment.NewLine &
        "    bo.PerfLaitTB305j," & Environment.NewLine &
        "    bo.PerfLaitTA305j," & Environment.NewLine &
        "    bo.PerfLaitDtControle," & Environment.NewLine &
        "    bo.PerfLaitProdMeilleurCtle," & Environment.NewLine &
        "    bo.DCRE," & Environment.NewLine &
        "    bo.UCRE," & Environment.NewLine &
        "    bo.DMAJ," & Environment.NewLine &
        "    bo.UMAJ," & Environment.NewLine &
        "    sct.NumOrdre AS SectionNumOrdre," & Environment.NewLine &
        "    sct.Description AS SectionDescription," & Environment.NewLine &
        "    grp.Ordre AS GroupeNumOrdre," & Environment.NewLine &
        "    grp.Race AS GroupeRace," & Environment.NewLine &
        "    grp.TitreGroupe AS GroupeTitre," & Environment.NewLine &
        "    grp.DtEnvoiCatalogue" & Environment.NewLine &
        "FROM ede.MANELV_BOVINS bo" & Environment.NewLine &
        "    LEFT OUTER JOIN ede.MANELV_SECTION sct" & Environment.NewLine &
        "    ON bo.CdSection = sct.IDSection" & Environment.NewLine &
        "    LEFT OUTER JOIN ede.MANELV_GROUPE grp" & Environment.NewLine &
        "    ON sct.CdGroupe = grp.IdGroupe" & Environment.NewLine &
        "    LEFT OUTER JOIN (SELECT ValRef, LibRef" & Environment.NewLine &
        "                     FROM ref.REF_DIVERS" & Environment.NewLine &
        "                     WHERE (CodeRef = 'MAELCA')) AS RefCategorie" & Environment.NewLine &
        "    ON bo.Categorie = RefCategorie.ValRef;")

      ' CREATE PROCEDURE fails when the name already exists, so the drop for the same name is
      ' queued first. The whole body is then created anew rather than altered.
      EnqueueDropProcedure("ede.sp_getCount_MANELV_BOVINS_Section", True)
      ' Returns a single row whose Nb counts the bovins of @CdSection. A section with no bovins,
      ' or a NULL @CdSection, gives 0.
      EnqueueWithInfo("CREATE PROCEDURE ede.sp_getCount_MANELV_BOVINS_Section" & Environment.NewLine &
        "       @CdSection int" & Environment.NewLine &
        "AS" & Environment.NewLine &
        "BEGIN" & Environment.NewLine &
        Environment.NewLine &
        "     SELECT COUNT(*) As Nb" & Environment.NewLine &
        "     FROM ede.MANELV_BOVINS bo" & Environment.NewLine &
        "     WHERE bo.CdSection=@CdSection;" & Environment.NewLine &
        Environment.NewLine &
        "END")


    End Sub


  End Class

End Namespace
