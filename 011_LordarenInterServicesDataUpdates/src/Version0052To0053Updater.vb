Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.Data.SqlServer


Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Upgrade step that queues the schema and data changes for this version. Each statement depends on
''' the ones queued before it.
''' </summary>
Friend NotInheritable Class Version0052To0053Updater
   Inherits BaseSqlServerUpdater

   ' OBJET : Constructeur
   Public Sub New()
      ' Each new updater asks InterServicesDataWorker.NewInstance for a worker, builds a fresh
      ' InterServicesDataChecker, and passes both to the base class with 52 and 53, the same pair
      ' of numbers that appears in the class name. The constructor sets nothing else. Every
      ' statement comes from FillSqlCommands, which queues them in the order they must run.
      MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 52, 53)
   End Sub

   ' OBJET : Alimente la collection de traitement
   Protected Overrides Sub FillSqlCommands()
      ' The column is added as nullable, filled, then made NOT NULL, because adding a NOT NULL
      ' column without a default to a table that already has rows fails. Keep the three as
      ' separate commands. In a single batch, SQL Server compiles the UPDATE before the column
      ' exists and rejects it.
      Me.Enqueue("ALTER TABLE dbo.FAC_REFERENCE_ARTICLES ADD EstArticleCotisation bit NULL;")
      ' Every existing reference starts at 0. The backfill at the end of this method then raises
      ' to 1 the references already billed on contribution invoices, so this line must stay before
      ' it.
      Me.Enqueue("UPDATE dbo.FAC_REFERENCE_ARTICLES SET EstArticleCotisation=0;")
      ' This ALTER succeeds only because the UPDATE queued just before it left no NULL in the
      ' column. ALTER COLUMN has to restate the type, so bit appears again here and must match the
      ' ADD if either one changes. No default constraint is created, so from here on every insert
      ' must supply the flag. A NULL @EstArticleCotisation passed to mode 'I' of
      ' Action_FAC_REFERENCE_ARTICLES is rejected.
      Me.Enqueue("ALTER TABLE dbo.FAC_REFERENCE_ARTICLES ALTER COLUMN EstArticleCotisation bit NOT NULL;")

      ' The new @EstArticleCotisation parameter has no default, so any caller still using the old
      ' parameter list fails after this step. Mode 'U' filters on the same three key columns it
      ' sets, so it can change the other fields but never the key. A mode other than 'I', 'U' or
      ' 'D' does nothing. Deleting a reference still used by REF_CATEGORIE_ATM_VOLAILLE fails once
      ' that table's foreign key is in place.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdReference varchar(10)," & Environment.NewLine &
                         "       @CdCategorie varchar(5)," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @LibReference varchar(50)," & Environment.NewLine &
                         "       @RefFournisseur varchar(20)," & Environment.NewLine &
                         "       @TypeSpecial varchar(4)," & Environment.NewLine &
                         "       @EstArticleCotisation bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                         "                   (IdReference," & Environment.NewLine &
                         "                    CdCategorie," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    LibReference," & Environment.NewLine &
                         "                    RefFournisseur," & Environment.NewLine &
                         "                    TypeSpecial," & Environment.NewLine &
                         "                    EstArticleCotisation)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@IdReference," & Environment.NewLine &
                         "                    @CdCategorie," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @LibReference," & Environment.NewLine &
                         "                    @RefFournisseur," & Environment.NewLine &
                         "                    @TypeSpecial," & Environment.NewLine &
                         "                    @EstArticleCotisation);" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                         "            SET IdReference=@IdReference," & Environment.NewLine &
                         "                CdCategorie=@CdCategorie," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                LibReference=@LibReference," & Environment.NewLine &
                         "                RefFournisseur=@RefFournisseur," & Environment.NewLine &
                         "                TypeSpecial=@TypeSpecial," & Environment.NewLine &
                         "                EstArticleCotisation=@EstArticleCotisation" & Environment.NewLine &
                         "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                         "            WHERE (IdReference=@IdReference) AND (CdCategorie=@CdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

      ' The two new parameters have no default, so callers using the old parameter list fail after
      ' this step. With @TestEstArticleCotisation = 0 the flag filter is off and
      ' @EstArticleCotisation is ignored. With 1, only references whose flag equals
      ' @EstArticleCotisation are kept. With NULL, neither branch is true and no row comes back.
      ' Both validity bounds are inclusive and are compared as full datetimes, so a tariff whose
      ' DtFinValidite is at midnight is dropped when @Dt carries a later time on that same day.
      ' The inner join drops tariffs that have no matching reference row.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_TARIF_ARTICLE_ActifOrganisme" & Environment.NewLine &
                         "       @Dt datetime," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @TestEstArticleCotisation bit," & Environment.NewLine &
                         "       @EstArticleCotisation bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT ta.*" & Environment.NewLine &
                         "     FROM dbo.FAC_TARIF_ARTICLE ta" & Environment.NewLine &
                         "     INNER JOIN dbo.FAC_REFERENCE_ARTICLES re" & Environment.NewLine &
                         "     ON ((ta.CdOrganisme = re.CdOrganisme) AND (ta.CdCategorie=re.CdCategorie) AND (ta.CdReference=re.IdReference))" & Environment.NewLine &
                         "     WHERE ((((ta.DtDebValidite<=@Dt) AND (ta.DtFinValidite IS NULL)) OR ((ta.DtDebValidite<=@Dt) AND (ta.DtFinValidite>=@Dt)))" & Environment.NewLine &
                         "            AND ta.CdOrganisme=@CdOrganisme" & Environment.NewLine &
                         "            AND (((@TestEstArticleCotisation=1) AND (re.EstArticleCotisation=@EstArticleCotisation))" & Environment.NewLine &
                         "                   OR" & Environment.NewLine &
                         "                 (@TestEstArticleCotisation=0)" & Environment.NewLine &
                         "                )" & Environment.NewLine &
                         "           )" & Environment.NewLine &
                         "END")

      ' Each row ties a TypeVolaille and a validity period to one article reference. The foreign
      ' key added below requires CdReference, CdCategorie and CdOrganisme to have the same types
      ' and collation as the referenced columns, so change both sides together. Nothing in the
      ' table itself prevents overlapping periods. The only overlap check is
      ' sp_getchevauchement_REF_CATEGORIE_ATM_VOLAILLE.
      Me.EnqueueWithInfo("CREATE TABLE [dbo].[REF_CATEGORIE_ATM_VOLAILLE] (" & Environment.NewLine &
                         "  [IDCategorieAtmVolaille] int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                         "  [TypeVolaille] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                         "  [DtDebValidite] datetime NOT NULL," & Environment.NewLine &
                         "  [DtFinValidite] datetime NULL," & Environment.NewLine &
                         "  [CdOrganisme] char(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                         "  [CdCategorie] varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                         "  [CdReference] varchar(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                         "  CONSTRAINT [REF_CATEGORIE_ATM_VOLAILLE_pk] PRIMARY KEY CLUSTERED ([IDCategorieAtmVolaille])" & Environment.NewLine &
                         ")" & Environment.NewLine &
                         "ON [PRIMARY]")

      ' Indexes the foreign key columns, so checking for referencing rows when an article
      ' reference is deleted does not scan this table.
      Me.EnqueueCreateIndex("dbo.REF_CATEGORIE_ATM_VOLAILLE", "REF_CATEGORIE_ATM_VOLAILLE_idx", "CdOrganisme, CdCategorie, CdReference", "PRIMARY")

      ' Columns pair up by position: CdReference with IdReference, then CdCategorie, then
      ' CdOrganisme. With NO ACTION, deleting a reference still used here fails, including through
      ' mode 'D' of Action_FAC_REFERENCE_ARTICLES.
      Me.EnqueueWithInfo("ALTER TABLE [dbo].[REF_CATEGORIE_ATM_VOLAILLE]" & Environment.NewLine &
                         "ADD CONSTRAINT [REF_CATEGORIE_ATM_VOLAILLE_fk] FOREIGN KEY ([CdReference], [CdCategorie], [CdOrganisme])" & Environment.NewLine &
                         "  REFERENCES [dbo].[FAC_REFERENCE_ARTICLES] ([IdReference], [CdCategorie], [CdOrganisme])" & Environment.NewLine &
                         "  ON UPDATE NO ACTION" & Environment.NewLine &
                         "  ON DELETE NO ACTION")

      ' Only mode 'I' sets @IDCategorieAtmVolaille. SCOPE_IDENTITY ignores identities generated in
      ' other scopes such as triggers. Modes 'U' and 'D' need the caller to pass the id. No
      ' overlap check is done here. Deleting a category still used by
      ' FAC_COMPL_COTISATION_VOLAILLES fails on the foreign key added further down.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IDCategorieAtmVolaille int OUTPUT," & Environment.NewLine &
                         "       @TypeVolaille varchar(4)," & Environment.NewLine &
                         "       @DtDebValidite datetime," & Environment.NewLine &
                         "       @DtFinValidite datetime," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @CdCategorie varchar(5)," & Environment.NewLine &
                         "       @CdReference varchar(10)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "                   (TypeVolaille," & Environment.NewLine &
                         "                    DtDebValidite," & Environment.NewLine &
                         "                    DtFinValidite," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    CdCategorie," & Environment.NewLine &
                         "                    CdReference)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@TypeVolaille," & Environment.NewLine &
                         "                    @DtDebValidite," & Environment.NewLine &
                         "                    @DtFinValidite," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @CdCategorie," & Environment.NewLine &
                         "                    @CdReference);" & Environment.NewLine &
                         "            SET @IDCategorieAtmVolaille = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "            SET TypeVolaille=@TypeVolaille," & Environment.NewLine &
                         "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
                         "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                CdCategorie=@CdCategorie," & Environment.NewLine &
                         "                CdReference=@CdReference" & Environment.NewLine &
                         "            WHERE IDCategorieAtmVolaille=@IDCategorieAtmVolaille;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "            WHERE IDCategorieAtmVolaille = @IDCategorieAtmVolaille;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

      ' Returns an empty set when the id does not exist.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_REF_CATEGORIE_ATM_VOLAILLE_Id" & Environment.NewLine &
                         "       @IDCategorieAtmVolaille int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "     WHERE IDCategorieAtmVolaille=@IDCategorieAtmVolaille" & Environment.NewLine &
                         "END")

      ' Returns the rows whose validity overlaps the window from @DtMin to @DtMax, both ends
      ' included, with an open end treated as unbounded. A row valid from day 10 to day 20 matches
      ' a window from day 20 to day 30 because they share day 20. With @DtMax NULL nothing
      ' matches. With @DtMin NULL, only open-ended rows starting by @DtMax match.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_CATEGORIE_ATM_VOLAILLE_PeriodeTypeVolaille" & Environment.NewLine &
                         "       @DtMin datetime," & Environment.NewLine &
                         "       @DtMax datetime," & Environment.NewLine &
                         "       @TypeVolaille varchar(4)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "     WHERE ((TypeVolaille=@TypeVolaille) AND (DtDebValidite<=@DtMax) AND ((DtFinValidite IS NULL) OR (DtFinValidite>=@DtMin)))" & Environment.NewLine &
                         "     ORDER BY DtDebValidite ASC" & Environment.NewLine &
                         "END")

      ' Rows of every type are sorted by type and then by start date, so the periods of one type
      ' come out together and in sequence.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_CATEGORIE_ATM_VOLAILLE_All" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "     ORDER BY TypeVolaille ASC, DtDebValidite ASC" & Environment.NewLine &
                         "END")

      ' Unlike the period query, this one ignores dates and returns every row of the type.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_REF_CATEGORIE_ATM_VOLAILLE_TypeVolaille" & Environment.NewLine &
                         "       @TypeVolaille varchar(4)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "     WHERE TypeVolaille=@TypeVolaille" & Environment.NewLine &
                         "     ORDER BY DtDebValidite ASC" & Environment.NewLine &
                         "END")

      ' Returns a count, and 0 means the period does not collide with another row of the same
      ' TypeVolaille. A NULL id becomes -1, which no identity starting at 1 can equal, so a new
      ' row is compared with every row. For an update, pass the row's own id so it is not counted
      ' against itself. The scope is TypeVolaille alone: rows for different articles or
      ' organisations with the same TypeVolaille still collide. With an open new end, a row counts
      ' if it starts on or after the new start, ends on or after it, or is itself open. With a
      ' bounded new end, a row counts when it starts on or before the new end and either ends on
      ' or after the new start or is open. Bounds are inclusive. An existing day 1 to day 10
      ' against a new day 10 to day 20 gives 1. A new day 1 to day 9 against an existing open row
      ' from day 10 gives 0. A NULL @TypeVolaille matches nothing and gives 0.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getchevauchement_REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "       @IDCategorieAtmVolaille int," & Environment.NewLine &
                         "       @DtDebValidite datetime," & Environment.NewLine &
                         "       @DtFinValidite datetime," & Environment.NewLine &
                         "       @TypeVolaille varchar(4)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@IDCategorieAtmVolaille Is Null) SET @IDCategorieAtmVolaille=-1;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@DtFinValidite is Null)" & Environment.NewLine &
                         "          BEGIN" & Environment.NewLine &
                         "               SELECT count(*)" & Environment.NewLine &
                         "               FROM dbo.REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "               WHERE ((IDCategorieAtmVolaille<>@IDCategorieAtmVolaille) AND (TypeVolaille=@TypeVolaille) AND (DtDebValidite>=@DtDebValidite))" & Environment.NewLine &
                         "                  OR ((IDCategorieAtmVolaille<>@IDCategorieAtmVolaille) AND (TypeVolaille=@TypeVolaille) AND (DtFinValidite>=@DtDebValidite))" & Environment.NewLine &
                         "                  OR ((IDCategorieAtmVolaille<>@IDCategorieAtmVolaille) AND (TypeVolaille=@TypeVolaille) AND (DtFinValidite Is Null))" & Environment.NewLine &
                         "          END" & Environment.NewLine &
                         "     ELSE" & Environment.NewLine &
                         "          BEGIN" & Environment.NewLine &
                         "               SELECT count(*)" & Environment.NewLine &
                         "               FROM dbo.REF_CATEGORIE_ATM_VOLAILLE" & Environment.NewLine &
                         "               WHERE ((IDCategorieAtmVolaille<>@IDCategorieAtmVolaille) AND (TypeVolaille=@TypeVolaille) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite>=@DtDebValidite) )" & Environment.NewLine &
                         "                  OR ((IDCategorieAtmVolaille<>@IDCategorieAtmVolaille) AND (TypeVolaille=@TypeVolaille) AND (DtDebValidite<=@DtFinValidite) AND (DtFinValidite Is Null))" & Environment.NewLine &
                         "          END" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

      ' One row per poultry category on a contribution. Unlike the category table, DtFinPeriode is
      ' NOT NULL here. Quantite holds whole numbers of at most 10 digits, and a larger value
      ' raises an overflow error.
      Me.EnqueueWithInfo("CREATE TABLE [dbo].[FAC_COMPL_COTISATION_VOLAILLES] (" & Environment.NewLine &
                         "  [IDComplCotisVolaille] int IDENTITY(1, 1) NOT NULL," & Environment.NewLine &
                         "  [CdComplCotisation] int NOT NULL," & Environment.NewLine &
                         "  [TypeVolaille] varchar(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                         "  [DtDebPeriode] datetime NOT NULL," & Environment.NewLine &
                         "  [DtFinPeriode] datetime NOT NULL," & Environment.NewLine &
                         "  [Quantite] decimal(10, 0) NOT NULL," & Environment.NewLine &
                         "  [CdCategorieAtmVolaille] int NOT NULL," & Environment.NewLine &
                         "  CONSTRAINT [FAC_COMPL_COTISATION_VOLAILLES_pk] PRIMARY KEY CLUSTERED ([IDComplCotisVolaille])" & Environment.NewLine &
                         ")" & Environment.NewLine &
                         "ON [PRIMARY]")

      ' Serves the lookups by contribution in sp_getcol_FAC_COMPL_COTISATION_VOLAILLES and the
      ' per-contribution count in V_FAC_FACTURE_COTISATION.
      Me.EnqueueCreateIndex("dbo.FAC_COMPL_COTISATION_VOLAILLES", "FAC_COMPL_COTISATION_VOLAILLES_idx", "CdComplCotisation", "PRIMARY")
      ' A contribution can hold each category only once. A second row with the same
      ' CdComplCotisation and CdCategorieAtmVolaille fails on this index, even when its period
      ' does not overlap the first.
      Me.EnqueueCreateUniqueIndex("dbo.FAC_COMPL_COTISATION_VOLAILLES", "FAC_COMPL_COTISATION_VOLAILLES_uq", "CdComplCotisation, CdCategorieAtmVolaille", "PRIMARY")

      ' With NO ACTION, deleting a contribution that still has poultry rows fails, including
      ' through mode 'D' of Action_FAC_COMPL_COTISATION. Delete the poultry rows first.
      Me.EnqueueWithInfo("ALTER TABLE [dbo].[FAC_COMPL_COTISATION_VOLAILLES]" & Environment.NewLine &
                         "ADD CONSTRAINT [FAC_COMPL_COTISATION_VOLAILLES_fk] FOREIGN KEY ([CdComplCotisation])" & Environment.NewLine &
                         "  REFERENCES [dbo].[FAC_COMPL_COTISATION] ([IdComplCotisation])" & Environment.NewLine &
                         "  ON UPDATE NO ACTION" & Environment.NewLine &
                         "  ON DELETE NO ACTION")

      ' Must come after REF_CATEGORIE_ATM_VOLAILLE is created. Once a category is used by any
      ' contribution row, it can no longer be deleted.
      Me.EnqueueWithInfo("ALTER TABLE [dbo].[FAC_COMPL_COTISATION_VOLAILLES]" & Environment.NewLine &
                         "ADD CONSTRAINT [FAC_COMPL_COTISATION_VOLAILLES_fk2] FOREIGN KEY ([CdCategorieAtmVolaille])" & Environment.NewLine &
                         "  REFERENCES [dbo].[REF_CATEGORIE_ATM_VOLAILLE] ([IDCategorieAtmVolaille])" & Environment.NewLine &
                         "  ON UPDATE NO ACTION" & Environment.NewLine &
                         "  ON DELETE NO ACTION")

      ' Only mode 'I' returns the new id. An insert fails on the unique index when the
      ' contribution already holds that category, and on the foreign keys when the contribution or
      ' the category does not exist. Overlap is checked separately by
      ' sp_getchevauchement_FAC_COMPL_COTISATION_VOLAILLES.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.Action_FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IDComplCotisVolaille int OUTPUT," & Environment.NewLine &
                         "       @CdComplCotisation int," & Environment.NewLine &
                         "       @TypeVolaille varchar(4)," & Environment.NewLine &
                         "       @DtDebPeriode datetime," & Environment.NewLine &
                         "       @DtFinPeriode datetime," & Environment.NewLine &
                         "       @Quantite decimal(10, 0)," & Environment.NewLine &
                         "       @CdCategorieAtmVolaille int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "                   (CdComplCotisation," & Environment.NewLine &
                         "                    TypeVolaille," & Environment.NewLine &
                         "                    DtDebPeriode," & Environment.NewLine &
                         "                    DtFinPeriode," & Environment.NewLine &
                         "                    Quantite," & Environment.NewLine &
                         "                    CdCategorieAtmVolaille)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@CdComplCotisation," & Environment.NewLine &
                         "                    @TypeVolaille," & Environment.NewLine &
                         "                    @DtDebPeriode," & Environment.NewLine &
                         "                    @DtFinPeriode," & Environment.NewLine &
                         "                    @Quantite," & Environment.NewLine &
                         "                    @CdCategorieAtmVolaille);" & Environment.NewLine &
                         "            SET @IDComplCotisVolaille = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "            SET CdComplCotisation=@CdComplCotisation," & Environment.NewLine &
                         "                TypeVolaille=@TypeVolaille," & Environment.NewLine &
                         "                DtDebPeriode=@DtDebPeriode," & Environment.NewLine &
                         "                DtFinPeriode=@DtFinPeriode," & Environment.NewLine &
                         "                Quantite=@Quantite," & Environment.NewLine &
                         "                CdCategorieAtmVolaille=@CdCategorieAtmVolaille" & Environment.NewLine &
                         "            WHERE IDComplCotisVolaille=@IDComplCotisVolaille;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "            WHERE IDComplCotisVolaille = @IDComplCotisVolaille;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

      ' IDComplCotisVolaille is the clustered primary key, so this returns at most one row. It
      ' returns an empty set when the id does not exist. A NULL @IDComplCotisVolaille compares as
      ' unknown against every row and also returns nothing.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_get_FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "       @IDComplCotisVolaille int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "     WHERE IDComplCotisVolaille=@IDComplCotisVolaille" & Environment.NewLine &
                         "END")

      ' Returns an empty set when the contribution has no poultry rows.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "       @CdComplCotisation int" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     SELECT *" & Environment.NewLine &
                         "     FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "     WHERE CdComplCotisation=@CdComplCotisation" & Environment.NewLine &
                         "     ORDER BY TypeVolaille ASC, DtDebPeriode ASC" & Environment.NewLine &
                         "END")

      ' Same inclusive overlap rule as the category check, but scoped to one contribution and one
      ' TypeVolaille. A NULL id becomes -1, so a new row is compared with every row of that
      ' contribution and type. Pass the row's own id on update so it does not count itself.
      Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getchevauchement_FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "       @IDComplCotisVolaille int," & Environment.NewLine &
                         "       @DtDebPeriode datetime," & Environment.NewLine &
                         "       @DtFinPeriode datetime," & Environment.NewLine &
                         "       @CdComplCotisation int," & Environment.NewLine &
                         "       @TypeVolaille varchar(4)" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@IDComplCotisVolaille Is Null) SET @IDComplCotisVolaille=-1;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@DtFinPeriode is Null)" & Environment.NewLine &
                         "          BEGIN" & Environment.NewLine &
                         "               SELECT count(*)" & Environment.NewLine &
                         "               FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "               WHERE ((IDComplCotisVolaille<>@IDComplCotisVolaille) AND (CdComplCotisation=@CdComplCotisation) AND (TypeVolaille=@TypeVolaille) AND (DtDebPeriode>=@DtDebPeriode))" & Environment.NewLine &
                         "                  OR ((IDComplCotisVolaille<>@IDComplCotisVolaille) AND (CdComplCotisation=@CdComplCotisation) AND (TypeVolaille=@TypeVolaille) AND (DtFinPeriode>=@DtDebPeriode))" & Environment.NewLine &
                         "                  OR ((IDComplCotisVolaille<>@IDComplCotisVolaille) AND (CdComplCotisation=@CdComplCotisation) AND (TypeVolaille=@TypeVolaille) AND (DtFinPeriode Is Null))" & Environment.NewLine &
                         "          END" & Environment.NewLine &
                         "     ELSE" & Environment.NewLine &
                         "          BEGIN" & Environment.NewLine &
                         "               SELECT count(*)" & Environment.NewLine &
                         "               FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "               WHERE ((IDComplCotisVolaille<>@IDComplCotisVolaille) AND (CdComplCotisation=@CdComplCotisation) AND (TypeVolaille=@TypeVolaille) AND (DtDebPeriode<=@DtFinPeriode) AND (DtFinPeriode>=@DtDebPeriode) )" & Environment.NewLine &
                         "                  OR ((IDComplCotisVolaille<>@IDComplCotisVolaille) AND (CdComplCotisation=@CdComplCotisation) AND (TypeVolaille=@TypeVolaille) AND (DtDebPeriode<=@DtFinPeriode) AND (DtFinPeriode Is Null))" & Environment.NewLine &
                         "          END" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

      ' The view is created again further down with CREATE VIEW, which fails if it still exists,
      ' and it has to be rebuilt anyway to expose the new columns and the poultry count.
      Me.EnqueueDropView("dbo.V_FAC_FACTURE_COTISATION", False)

      ' Same add, fill, then NOT NULL sequence as for the article flag. One UPDATE fills all three
      ' columns, so every existing contribution starts with the three packages off.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecForfaitElevageBovin bit NULL;")
      ' Each ADD is its own queued command, so the single UPDATE below is compiled only after all
      ' three columns exist. Moving that UPDATE ahead of any of these ADD statements makes it fail
      ' on an unknown column name.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecForfaitElevageBovinGDS bit NULL;")
      ' A column with this name is also added to FAC_TYPE_COTISATION further down. The two columns
      ' are independent, and nothing in this step copies one into the other or keeps them in step.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ADD AvecForfaitElevageVolaille bit NULL;")
      ' The UPDATE has no WHERE clause, so it writes every row of the table. The three columns
      ' were just added and hold only NULL, so no existing value is lost. On an empty table it
      ' touches zero rows, and the NOT NULL changes that follow still succeed.
      Me.Enqueue("UPDATE dbo.FAC_COMPL_COTISATION SET AvecForfaitElevageBovin=0, AvecForfaitElevageBovinGDS=0, AvecForfaitElevageVolaille=0;")
      ' The column can be made NOT NULL only because the UPDATE just before it filled every row.
      ' This runs while V_FAC_FACTURE_COTISATION is dropped. With the schema-bound view in place,
      ' SQL Server would reject altering a column of FAC_COMPL_COTISATION that the view reads,
      ' which is why the drop is queued before these steps.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecForfaitElevageBovin bit NOT NULL;")
      ' Like the column before it, this one is made NOT NULL with no default constraint. After
      ' this step an insert that leaves AvecForfaitElevageBovinGDS NULL fails, including a call to
      ' Action_FAC_COMPL_COTISATION with @AvecForfaitElevageBovinGDS set to NULL.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecForfaitElevageBovinGDS bit NOT NULL;")
      ' This is the last of the three column changes. It has to finish before
      ' Action_FAC_COMPL_COTISATION is altered and before the view is created, because both read
      ' all three columns. A NULL @AvecForfaitElevageVolaille passed in mode 'I' or 'U' is
      ' rejected from here on.
      Me.Enqueue("ALTER TABLE dbo.FAC_COMPL_COTISATION ALTER COLUMN AvecForfaitElevageVolaille bit NOT NULL;")


      ' The three new parameters have no default, so callers must pass them from this version on.
      ' The INSERT column list and the VALUES list match by position, with DtCreation taking
      ' GETDATE() instead of a parameter; keep both lists aligned when adding a column. DtCreation
      ' is set only on insert, and mode 'U' leaves it untouched. The procedure is altered only
      ' after the three columns exist, because SQL Server checks the column names of existing
      ' tables when compiling it.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_COMPL_COTISATION" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdComplCotisation int OUTPUT," & Environment.NewLine &
                         "       @CpTiers char(2)," & Environment.NewLine &
                         "       @NumTiers char(8)," & Environment.NewLine &
                         "       @TypeTiers int," & Environment.NewLine &
                         "       @CdAnnee char(2)," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @CdTypeCotisation int," & Environment.NewLine &
                         "       @TypeFacture char(1)," & Environment.NewLine &
                         "       @Commentaire varchar(255)," & Environment.NewLine &
                         "       @Categorie varchar(4)," & Environment.NewLine &
                         "       @AdhNotifElectronique bit," & Environment.NewLine &
                         "       @SectCL varchar(3)," & Environment.NewLine &
                         "       @DtEditLivreBovin datetime," & Environment.NewLine &
                         "       @NbBovins decimal(6,2)," & Environment.NewLine &
                         "       @NbPagesLivreBovin tinyint," & Environment.NewLine &
                         "       @NbMvtPapier int," & Environment.NewLine &
                         "       @NbMvtElectronique int," & Environment.NewLine &
                         "       @NbMvtIgnore int," & Environment.NewLine &
                         "       @AvecRemise bit," & Environment.NewLine &
                         "       @QuantiteRemise decimal(8,2)," & Environment.NewLine &
                         "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                         "       @AvecPartASDA bit," & Environment.NewLine &
                         "       @AvecPartGDS bit," & Environment.NewLine &
                         "       @AvecPartFDSEA bit," & Environment.NewLine &
                         "       @AvecPartEDE bit," & Environment.NewLine &
                         "       @AvecPartCaisseSolidarite bit," & Environment.NewLine &
                         "       @AvecRemboursementN98 bit," & Environment.NewLine &
                         "       @NbTotalN98 decimal(3,0)," & Environment.NewLine &
                         "       @NbRemboursementN98 decimal(3,0)," & Environment.NewLine &
                         "       @AvecCvoBovins bit," & Environment.NewLine &
                         "       @UbeVache decimal(6,2)," & Environment.NewLine &
                         "       @UbeAutreBovins decimal(6,2)," & Environment.NewLine &
                         "       @AvecForfaitBovins bit," & Environment.NewLine &
                         "       @AvecNbBovins bit," & Environment.NewLine &
                         "       @AvecForfaitOC bit," & Environment.NewLine &
                         "       @AvecForfaitCvoOC bit," & Environment.NewLine &
                         "       @AvecCvoOvins bit," & Environment.NewLine &
                         "       @AvecCvoCaprins bit," & Environment.NewLine &
                         "       @AnneeRecensementOC varchar(4)," & Environment.NewLine &
                         "       @OvinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
                         "       @OvinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
                         "       @CaprinsLaitReproducteurs decimal(4,0)," & Environment.NewLine &
                         "       @CaprinsViandeReproducteurs decimal(4,0)," & Environment.NewLine &
                         "       @OvinsEngraissesAnneePassee decimal(4,0)," & Environment.NewLine &
                         "       @CaprinsEngraissesAnneePassee decimal(4,0)," & Environment.NewLine &
                         "       @DtValeur datetime," & Environment.NewLine &
                         "       @NumDetenteur varchar(12)," & Environment.NewLine &
                         "       @ModeNbBovins varchar(4)," & Environment.NewLine &
                         "       @AvecAboNotifElec bit," & Environment.NewLine &
                         "       @EstAboEstElevageBovin bit," & Environment.NewLine &
                         "       @EstAboEstElevageOvin bit," & Environment.NewLine &
                         "       @EstAboSiteNeutreBovin bit," & Environment.NewLine &
                         "       @EstAboSiteNeutreOvin bit," & Environment.NewLine &
                         "       @EstAboFTP bit," & Environment.NewLine &
                         "       @AvecAboCPB bit," & Environment.NewLine &
                         "       @AvecDocCircOC bit," & Environment.NewLine &
                         "       @NbDocCircOC int," & Environment.NewLine &
                         "       @CdTransfertDetteAtm int," & Environment.NewLine &
                         "       @AvecForfaitElevageBovin bit," & Environment.NewLine &
                         "       @AvecForfaitElevageBovinGDS bit," & Environment.NewLine &
                         "       @AvecForfaitElevageVolaille bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "                   (CpTiers," & Environment.NewLine &
                         "                    NumTiers," & Environment.NewLine &
                         "                    TypeTiers," & Environment.NewLine &
                         "                    CdAnnee," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    CdTypeCotisation," & Environment.NewLine &
                         "                    TypeFacture," & Environment.NewLine &
                         "                    DtCreation," & Environment.NewLine &
                         "                    Commentaire," & Environment.NewLine &
                         "                    Categorie," & Environment.NewLine &
                         "                    AdhNotifElectronique," & Environment.NewLine &
                         "                    SectCL," & Environment.NewLine &
                         "                    DtEditLivreBovin," & Environment.NewLine &
                         "                    NbBovins," & Environment.NewLine &
                         "                    NbPagesLivreBovin," & Environment.NewLine &
                         "                    NbMvtPapier," & Environment.NewLine &
                         "                    NbMvtElectronique," & Environment.NewLine &
                         "                    NbMvtIgnore," & Environment.NewLine &
                         "                    AvecRemise," & Environment.NewLine &
                         "                    QuantiteRemise," & Environment.NewLine &
                         "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                    AvecPartASDA," & Environment.NewLine &
                         "                    AvecPartGDS," & Environment.NewLine &
                         "                    AvecPartFDSEA," & Environment.NewLine &
                         "                    AvecPartEDE," & Environment.NewLine &
                         "                    AvecPartCaisseSolidarite," & Environment.NewLine &
                         "                    AvecRemboursementN98," & Environment.NewLine &
                         "                    NbTotalN98," & Environment.NewLine &
                         "                    NbRemboursementN98," & Environment.NewLine &
                         "                    AvecCvoBovins," & Environment.NewLine &
                         "                    UbeVache," & Environment.NewLine &
                         "                    UbeAutreBovins," & Environment.NewLine &
                         "                    AvecForfaitBovins," & Environment.NewLine &
                         "                    AvecNbBovins," & Environment.NewLine &
                         "                    AvecForfaitOC," & Environment.NewLine &
                         "                    AvecForfaitCvoOC," & Environment.NewLine &
                         "                    AvecCvoOvins," & Environment.NewLine &
                         "                    AvecCvoCaprins," & Environment.NewLine &
                         "                    AnneeRecensementOC," & Environment.NewLine &
                         "                    OvinsLaitReproducteurs," & Environment.NewLine &
                         "                    OvinsViandeReproducteurs," & Environment.NewLine &
                         "                    CaprinsLaitReproducteurs," & Environment.NewLine &
                         "                    CaprinsViandeReproducteurs," & Environment.NewLine &
                         "                    OvinsEngraissesAnneePassee," & Environment.NewLine &
                         "                    CaprinsEngraissesAnneePassee," & Environment.NewLine &
                         "                    DtValeur," & Environment.NewLine &
                         "                    NumDetenteur," & Environment.NewLine &
                         "                    ModeNbBovins," & Environment.NewLine &
                         "                    AvecAboNotifElec," & Environment.NewLine &
                         "                    EstAboEstElevageBovin," & Environment.NewLine &
                         "                    EstAboEstElevageOvin," & Environment.NewLine &
                         "                    EstAboSiteNeutreBovin," & Environment.NewLine &
                         "                    EstAboSiteNeutreOvin," & Environment.NewLine &
                         "                    EstAboFTP," & Environment.NewLine &
                         "                    AvecAboCPB," & Environment.NewLine &
                         "                    AvecDocCircOC," & Environment.NewLine &
                         "                    NbDocCircOC," & Environment.NewLine &
                         "                    CdTransfertDetteAtm," & Environment.NewLine &
                         "                    AvecForfaitElevageBovin," & Environment.NewLine &
                         "                    AvecForfaitElevageBovinGDS," & Environment.NewLine &
                         "                    AvecForfaitElevageVolaille)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@CpTiers," & Environment.NewLine &
                         "                    @NumTiers," & Environment.NewLine &
                         "                    @TypeTiers," & Environment.NewLine &
                         "                    @CdAnnee," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @CdTypeCotisation," & Environment.NewLine &
                         "                    @TypeFacture," & Environment.NewLine &
                         "                    GETDATE()," & Environment.NewLine &
                         "                    @Commentaire," & Environment.NewLine &
                         "                    @Categorie," & Environment.NewLine &
                         "                    @AdhNotifElectronique," & Environment.NewLine &
                         "                    @SectCL," & Environment.NewLine &
                         "                    @DtEditLivreBovin," & Environment.NewLine &
                         "                    @NbBovins," & Environment.NewLine &
                         "                    @NbPagesLivreBovin," & Environment.NewLine &
                         "                    @NbMvtPapier," & Environment.NewLine &
                         "                    @NbMvtElectronique," & Environment.NewLine &
                         "                    @NbMvtIgnore," & Environment.NewLine &
                         "                    @AvecRemise," & Environment.NewLine &
                         "                    @QuantiteRemise," & Environment.NewLine &
                         "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                    @AvecPartASDA," & Environment.NewLine &
                         "                    @AvecPartGDS," & Environment.NewLine &
                         "                    @AvecPartFDSEA," & Environment.NewLine &
                         "                    @AvecPartEDE," & Environment.NewLine &
                         "                    @AvecPartCaisseSolidarite," & Environment.NewLine &
                         "                    @AvecRemboursementN98," & Environment.NewLine &
                         "                    @NbTotalN98," & Environment.NewLine &
                         "                    @NbRemboursementN98," & Environment.NewLine &
                         "                    @AvecCvoBovins," & Environment.NewLine &
                         "                    @UbeVache," & Environment.NewLine &
                         "                    @UbeAutreBovins," & Environment.NewLine &
                         "                    @AvecForfaitBovins," & Environment.NewLine &
                         "                    @AvecNbBovins," & Environment.NewLine &
                         "                    @AvecForfaitOC," & Environment.NewLine &
                         "                    @AvecForfaitCvoOC," & Environment.NewLine &
                         "                    @AvecCvoOvins," & Environment.NewLine &
                         "                    @AvecCvoCaprins," & Environment.NewLine &
                         "                    @AnneeRecensementOC," & Environment.NewLine &
                         "                    @OvinsLaitReproducteurs," & Environment.NewLine &
                         "                    @OvinsViandeReproducteurs," & Environment.NewLine &
                         "                    @CaprinsLaitReproducteurs," & Environment.NewLine &
                         "                    @CaprinsViandeReproducteurs," & Environment.NewLine &
                         "                    @OvinsEngraissesAnneePassee," & Environment.NewLine &
                         "                    @CaprinsEngraissesAnneePassee," & Environment.NewLine &
                         "                    @DtValeur," & Environment.NewLine &
                         "                    @NumDetenteur," & Environment.NewLine &
                         "                    @ModeNbBovins," & Environment.NewLine &
                         "                    @AvecAboNotifElec," & Environment.NewLine &
                         "                    @EstAboEstElevageBovin," & Environment.NewLine &
                         "                    @EstAboEstElevageOvin," & Environment.NewLine &
                         "                    @EstAboSiteNeutreBovin," & Environment.NewLine &
                         "                    @EstAboSiteNeutreOvin," & Environment.NewLine &
                         "                    @EstAboFTP," & Environment.NewLine &
                         "                    @AvecAboCPB," & Environment.NewLine &
                         "                    @AvecDocCircOC," & Environment.NewLine &
                         "                    @NbDocCircOC," & Environment.NewLine &
                         "                    @CdTransfertDetteAtm," & Environment.NewLine &
                         "                    @AvecForfaitElevageBovin," & Environment.NewLine &
                         "                    @AvecForfaitElevageBovinGDS," & Environment.NewLine &
                         "                    @AvecForfaitElevageVolaille);" & Environment.NewLine &
                         "            SET @IdComplCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "            SET CpTiers=@CpTiers," & Environment.NewLine &
                         "                NumTiers=@NumTiers," & Environment.NewLine &
                         "                TypeTiers=@TypeTiers," & Environment.NewLine &
                         "                CdAnnee=@CdAnnee," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                         "                TypeFacture=@TypeFacture," & Environment.NewLine &
                         "                Commentaire=@Commentaire," & Environment.NewLine &
                         "                Categorie=@Categorie," & Environment.NewLine &
                         "                AdhNotifElectronique=@AdhNotifElectronique," & Environment.NewLine &
                         "                SectCL=@SectCL," & Environment.NewLine &
                         "                DtEditLivreBovin=@DtEditLivreBovin," & Environment.NewLine &
                         "                NbBovins=@NbBovins," & Environment.NewLine &
                         "                NbPagesLivreBovin=@NbPagesLivreBovin," & Environment.NewLine &
                         "                NbMvtPapier=@NbMvtPapier," & Environment.NewLine &
                         "                NbMvtElectronique=@NbMvtElectronique," & Environment.NewLine &
                         "                NbMvtIgnore=@NbMvtIgnore," & Environment.NewLine &
                         "                AvecRemise=@AvecRemise," & Environment.NewLine &
                         "                QuantiteRemise=@QuantiteRemise," & Environment.NewLine &
                         "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                AvecPartASDA=@AvecPartASDA," & Environment.NewLine &
                         "                AvecPartGDS=@AvecPartGDS," & Environment.NewLine &
                         "                AvecPartFDSEA=@AvecPartFDSEA," & Environment.NewLine &
                         "                AvecPartEDE=@AvecPartEDE," & Environment.NewLine &
                         "                AvecPartCaisseSolidarite=@AvecPartCaisseSolidarite," & Environment.NewLine &
                         "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                         "                NbTotalN98=@NbTotalN98," & Environment.NewLine &
                         "                NbRemboursementN98=@NbRemboursementN98," & Environment.NewLine &
                         "                AvecCvoBovins=@AvecCvoBovins," & Environment.NewLine &
                         "                UbeVache=@UbeVache," & Environment.NewLine &
                         "                UbeAutreBovins=@UbeAutreBovins," & Environment.NewLine &
                         "                AvecForfaitBovins=@AvecForfaitBovins," & Environment.NewLine &
                         "                AvecNbBovins=@AvecNbBovins," & Environment.NewLine &
                         "                AvecForfaitOC=@AvecForfaitOC," & Environment.NewLine &
                         "                AvecForfaitCvoOC=@AvecForfaitCvoOC," & Environment.NewLine &
                         "                AvecCvoOvins=@AvecCvoOvins," & Environment.NewLine &
                         "                AvecCvoCaprins=@AvecCvoCaprins," & Environment.NewLine &
                         "                AnneeRecensementOC=@AnneeRecensementOC," & Environment.NewLine &
                         "                OvinsLaitReproducteurs=@OvinsLaitReproducteurs," & Environment.NewLine &
                         "                OvinsViandeReproducteurs=@OvinsViandeReproducteurs," & Environment.NewLine &
                         "                CaprinsLaitReproducteurs=@CaprinsLaitReproducteurs," & Environment.NewLine &
                         "                CaprinsViandeReproducteurs=@CaprinsViandeReproducteurs," & Environment.NewLine &
                         "                OvinsEngraissesAnneePassee=@OvinsEngraissesAnneePassee," & Environment.NewLine &
                         "                CaprinsEngraissesAnneePassee=@CaprinsEngraissesAnneePassee," & Environment.NewLine &
                         "                DtValeur=@DtValeur," & Environment.NewLine &
                         "                NumDetenteur=@NumDetenteur," & Environment.NewLine &
                         "                ModeNbBovins=@ModeNbBovins," & Environment.NewLine &
                         "                AvecAboNotifElec=@AvecAboNotifElec," & Environment.NewLine &
                         "                EstAboEstElevageBovin=@EstAboEstElevageBovin," & Environment.NewLine &
                         "                EstAboEstElevageOvin=@EstAboEstElevageOvin," & Environment.NewLine &
                         "                EstAboSiteNeutreBovin=@EstAboSiteNeutreBovin," & Environment.NewLine &
                         "                EstAboSiteNeutreOvin=@EstAboSiteNeutreOvin," & Environment.NewLine &
                         "                EstAboFTP=@EstAboFTP," & Environment.NewLine &
                         "                AvecAboCPB=@AvecAboCPB," & Environment.NewLine &
                         "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
                         "                NbDocCircOC=@NbDocCircOC," & Environment.NewLine &
                         "                CdTransfertDetteAtm=@CdTransfertDetteAtm," & Environment.NewLine &
                         "                AvecForfaitElevageBovin=@AvecForfaitElevageBovin," & Environment.NewLine &
                         "                AvecForfaitElevageBovinGDS=@AvecForfaitElevageBovinGDS," & Environment.NewLine &
                         "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille" & Environment.NewLine &
                         "            WHERE IdComplCotisation=@IdComplCotisation;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_COMPL_COTISATION" & Environment.NewLine &
                         "            WHERE IdComplCotisation = @IdComplCotisation;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

      ' The view is schema-bound. While it exists, SQL Server rejects changes to any column it
      ' reads from V_FAC_FACTURE, FAC_COMPL_COTISATION or FAC_COMPL_COTISATION_VOLAILLES, so a
      ' later step that alters those columns has to drop the view first, as done above. Schema
      ' binding also requires the two-part dbo names and an explicit column list instead of SELECT
      ' *. The inner join keeps only invoices that carry a contribution. TauxNotifElectronique is
      ' electronic movements over all movements, with NULL counts read as zero, and it is 0 when
      ' the total is 0 so the division never runs on zero. For 3 paper and 1 electronic it gives 1
      ' / 4 = 0.250000. The CONVERT to decimal(5,0) raises an overflow error once a count or the
      ' total passes 99999. Poultry rows are counted per contribution before the left join, so
      ' each invoice row still appears once, and NbElementsVolaille is 0 when the contribution has
      ' no poultry rows.
      Me.EnqueueWithInfo("CREATE VIEW dbo.V_FAC_FACTURE_COTISATION" & Environment.NewLine &
                         "WITH SCHEMABINDING" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "  SELECT f.IdFacture," & Environment.NewLine &
                         "         f.TypeTiers," & Environment.NewLine &
                         "         f.CpTiers," & Environment.NewLine &
                         "         f.NumTiers," & Environment.NewLine &
                         "         f.NumDetenteur," & Environment.NewLine &
                         "         f.TypeFacture," & Environment.NewLine &
                         "         f.Annee," & Environment.NewLine &
                         "         f.NumOrdre," & Environment.NewLine &
                         "         f.Civilite," & Environment.NewLine &
                         "         f.Nom," & Environment.NewLine &
                         "         f.Adresse," & Environment.NewLine &
                         "         f.Adresse2," & Environment.NewLine &
                         "         f.CodePostal," & Environment.NewLine &
                         "         f.Ville," & Environment.NewLine &
                         "         f.CdOrganisme," & Environment.NewLine &
                         "         f.DtCreation," & Environment.NewLine &
                         "         f.UserCreation," & Environment.NewLine &
                         "         f.OrigineCreation," & Environment.NewLine &
                         "         f.DtMiseEnFact," & Environment.NewLine &
                         "         f.CdDemandeFact," & Environment.NewLine &
                         "         f.DtLimitePaiement," & Environment.NewLine &
                         "         f.DtTitre," & Environment.NewLine &
                         "         f.NumTitre," & Environment.NewLine &
                         "         f.AnneeTitre," & Environment.NewLine &
                         "         f.Annule," & Environment.NewLine &
                         "         f.DtValeur," & Environment.NewLine &
                         "         f.Statut," & Environment.NewLine &
                         "         f.DtAnnulation," & Environment.NewLine &
                         "         f.MotifAnnulation," & Environment.NewLine &
                         "         f.UserAnnulation," & Environment.NewLine &
                         "         f.Observations," & Environment.NewLine &
                         "         f.SectCL," & Environment.NewLine &
                         "         f.MoisCL," & Environment.NewLine &
                         "         f.DtRealisationPrestation," & Environment.NewLine &
                         "         f.CdCommande," & Environment.NewLine &
                         "         f.CdComplCotisation," & Environment.NewLine &
                         "         f.CdPrestation," & Environment.NewLine &
                         "         f.CdLotPaiements," & Environment.NewLine &
                         "         f.OrdreLotPaiements," & Environment.NewLine &
                         "         f.CodePrestation," & Environment.NewLine &
                         "         f.CategoriePrestation," & Environment.NewLine &
                         "         f.LibPrestation," & Environment.NewLine &
                         "         f.LibTypeFacture," & Environment.NewLine &
                         "         f.LibOrigineCreation," & Environment.NewLine &
                         "         f.LibStatutLong," & Environment.NewLine &
                         "         f.LibStatutCourt," & Environment.NewLine &
                         "         f.CodeComptabilite," & Environment.NewLine &
                         "         f.LibOrganismeNomCourt," & Environment.NewLine &
                         "         f.LibOrganismeNomLong," & Environment.NewLine &
                         "         f.NbArticles," & Environment.NewLine &
                         "         f.BrutHT," & Environment.NewLine &
                         "         f.BrutTVA," & Environment.NewLine &
                         "         f.BrutTTC," & Environment.NewLine &
                         "         f.RemiseHT," & Environment.NewLine &
                         "         f.RemiseTVA," & Environment.NewLine &
                         "         f.RemiseTTC," & Environment.NewLine &
                         "         f.NetHT," & Environment.NewLine &
                         "         f.NetTVA," & Environment.NewLine &
                         "         f.NetTTC," & Environment.NewLine &
                         "         f.NbPaiements," & Environment.NewLine &
                         "         f.DerniereDatePaiement," & Environment.NewLine &
                         "         f.TotalPaye," & Environment.NewLine &
                         "         f.ResteAPayer," & Environment.NewLine &
                         "         f.DtRejetPrelevement," & Environment.NewLine &
                         "         f.DtDerniereRelanceCompta," & Environment.NewLine &
                         "         f.RangDerniereRelanceCompta," & Environment.NewLine &
                         "         f.CdBordereauATM," & Environment.NewLine &
                         "         c.CdTypeCotisation," & Environment.NewLine &
                         "         c.Commentaire," & Environment.NewLine &
                         "         c.Categorie," & Environment.NewLine &
                         "         c.AdhNotifElectronique," & Environment.NewLine &
                         "         c.DtEditLivreBovin," & Environment.NewLine &
                         "         c.NbBovins," & Environment.NewLine &
                         "         c.NbPagesLivreBovin," & Environment.NewLine &
                         "         c.NbMvtPapier," & Environment.NewLine &
                         "         c.NbMvtElectronique," & Environment.NewLine &
                         "         c.NbMvtIgnore," & Environment.NewLine &
                         "         (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)) AS NbMvtTotal," & Environment.NewLine &
                         "         (CASE (ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0))" & Environment.NewLine &
                         "          WHEN 0" & Environment.NewLine &
                         "          THEN 0" & Environment.NewLine &
                         "          ELSE CONVERT(decimal(5,0),ISNULL(c.NbMvtElectronique,0)) / CONVERT(decimal(5,0),(ISNULL(c.NbMvtPapier,0)+ISNULL(c.NbMvtElectronique,0)))" & Environment.NewLine &
                         "          END) AS TauxNotifElectronique," & Environment.NewLine &
                         "         c.AvecRemise," & Environment.NewLine &
                         "         c.QuantiteRemise," & Environment.NewLine &
                         "         c.AvecRemiseNotifElectronique," & Environment.NewLine &
                         "         c.AvecPartASDA," & Environment.NewLine &
                         "         c.AvecPartGDS," & Environment.NewLine &
                         "         c.AvecPartFDSEA," & Environment.NewLine &
                         "         c.AvecPartEDE," & Environment.NewLine &
                         "         c.AvecPartCaisseSolidarite," & Environment.NewLine &
                         "         c.AvecRemboursementN98," & Environment.NewLine &
                         "         c.NbTotalN98," & Environment.NewLine &
                         "         c.NbRemboursementN98," & Environment.NewLine &
                         "         c.AvecCvoBovins," & Environment.NewLine &
                         "         c.UbeVache," & Environment.NewLine &
                         "         c.UbeAutreBovins," & Environment.NewLine &
                         "         c.AvecForfaitBovins," & Environment.NewLine &
                         "         c.AvecNbBovins," & Environment.NewLine &
                         "         c.AvecForfaitOC," & Environment.NewLine &
                         "         c.AvecForfaitCvoOC," & Environment.NewLine &
                         "         c.AvecCvoOvins," & Environment.NewLine &
                         "         c.AvecCvoCaprins," & Environment.NewLine &
                         "         c.AnneeRecensementOC," & Environment.NewLine &
                         "         c.OvinsLaitReproducteurs," & Environment.NewLine &
                         "         c.OvinsViandeReproducteurs," & Environment.NewLine &
                         "         c.CaprinsLaitReproducteurs," & Environment.NewLine &
                         "         c.CaprinsViandeReproducteurs," & Environment.NewLine &
                         "         c.OvinsEngraissesAnneePassee," & Environment.NewLine &
                         "         c.CaprinsEngraissesAnneePassee," & Environment.NewLine &
                         "         c.ModeNbBovins," & Environment.NewLine &
                         "         c.AvecAboNotifElec," & Environment.NewLine &
                         "         c.EstAboEstElevageBovin," & Environment.NewLine &
                         "         c.EstAboEstElevageOvin," & Environment.NewLine &
                         "         c.EstAboSiteNeutreBovin," & Environment.NewLine &
                         "         c.EstAboSiteNeutreOvin," & Environment.NewLine &
                         "         c.EstAboFTP," & Environment.NewLine &
                         "         c.AvecAboCPB," & Environment.NewLine &
                         "         c.AvecDocCircOC," & Environment.NewLine &
                         "         c.NbDocCircOC," & Environment.NewLine &
                         "         c.CdTransfertDetteAtm," & Environment.NewLine &
                         "         c.AvecForfaitElevageBovin," & Environment.NewLine &
                         "         c.AvecForfaitElevageBovinGDS," & Environment.NewLine &
                         "         c.AvecForfaitElevageVolaille," & Environment.NewLine &
                         "         ISNULL(vol.NbElements, 0) AS NbElementsVolaille" & Environment.NewLine &
                         "  FROM dbo.V_FAC_FACTURE f" & Environment.NewLine &
                         "  INNER JOIN dbo.FAC_COMPL_COTISATION c ON f.CdComplCotisation = c.IdComplCotisation" & Environment.NewLine &
                         "  LEFT JOIN (SELECT CdComplCotisation, COUNT(*) AS NbElements" & Environment.NewLine &
                         "             FROM dbo.FAC_COMPL_COTISATION_VOLAILLES" & Environment.NewLine &
                         "             GROUP BY CdComplCotisation) vol" & Environment.NewLine &
                         "  ON vol.CdComplCotisation = c.IdComplCotisation;")


      ' Same add, fill, then NOT NULL sequence. Existing contribution types start with both
      ' poultry options off.
      Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ADD AvecForfaitElevageVolaille bit NULL;")
      ' Each column is added in its own command. The UPDATE that follows names both columns, so it
      ' must stay after both ADD statements or it fails on an unknown column.
      Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ADD AvecDetailVolaille bit NULL;")
      ' There is no WHERE clause, so every contribution type row gets 0 in both columns. The
      ' columns are new and hold only NULL, so nothing is overwritten. On an empty table the
      ' statement touches no rows, and the NOT NULL changes still succeed.
      Me.Enqueue("UPDATE dbo.FAC_TYPE_COTISATION SET AvecForfaitElevageVolaille=0, AvecDetailVolaille=0;")
      ' This succeeds only because the UPDATE before it left no NULL in the column. No default
      ' constraint is created, so every later insert must supply a value.
      ' Action_FAC_TYPE_COTISATION fails in mode 'I' or 'U' when @AvecForfaitElevageVolaille is
      ' NULL.
      Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN AvecForfaitElevageVolaille bit NOT NULL;")
      ' Same rule for AvecDetailVolaille. Both columns must be NOT NULL and present before the
      ' ALTER PROCEDURE below. That procedure names them in its INSERT and UPDATE, and SQL Server
      ' checks column names against the existing table when it compiles the procedure.
      Me.Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN AvecDetailVolaille bit NOT NULL;")

      ' The two new parameters have no default, so callers must pass them after this step. The
      ' procedure is altered only once both columns exist.
      Me.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine &
                         "       @MODE char(1)," & Environment.NewLine &
                         "       @IdTypeCotisation int OUTPUT," & Environment.NewLine &
                         "       @CdCampagne char(2)," & Environment.NewLine &
                         "       @Espece char(2)," & Environment.NewLine &
                         "       @CdOrganisme char(5)," & Environment.NewLine &
                         "       @CdPrestation int," & Environment.NewLine &
                         "       @TauxMinRemiseNotifElectronique int," & Environment.NewLine &
                         "       @AvecRemiseNotifElectronique bit," & Environment.NewLine &
                         "       @MinNbBovins decimal(8,2)," & Environment.NewLine &
                         "       @MaxNbBovins decimal(8,2)," & Environment.NewLine &
                         "       @Libelle varchar(100)," & Environment.NewLine &
                         "       @ModeSelection varchar(4)," & Environment.NewLine &
                         "       @DepartementSelection varchar(2)," & Environment.NewLine &
                         "       @SousTypeCotisation varchar(4)," & Environment.NewLine &
                         "       @AvecRemboursementN98 bit," & Environment.NewLine &
                         "       @FranchiseRemboursementN98 int," & Environment.NewLine &
                         "       @DtRechActifOC datetime," & Environment.NewLine &
                         "       @OnlyActifsDtJour bit," & Environment.NewLine &
                         "       @AvecForfaitNotifElec bit," & Environment.NewLine &
                         "       @AvecCotisationCPB bit," & Environment.NewLine &
                         "       @AvecDocCircOC bit," & Environment.NewLine &
                         "       @AvecForfaitElevageVolaille bit," & Environment.NewLine &
                         "       @AvecDetailVolaille bit" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         "     IF (@MODE='I')" & Environment.NewLine &
                         "            BEGIN" & Environment.NewLine &
                         "            INSERT INTO dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                         "                   (CdCampagne," & Environment.NewLine &
                         "                    Espece," & Environment.NewLine &
                         "                    CdOrganisme," & Environment.NewLine &
                         "                    CdPrestation," & Environment.NewLine &
                         "                    TauxMinRemiseNotifElectronique," & Environment.NewLine &
                         "                    AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                    MinNbBovins," & Environment.NewLine &
                         "                    MaxNbBovins," & Environment.NewLine &
                         "                    Libelle," & Environment.NewLine &
                         "                    ModeSelection," & Environment.NewLine &
                         "                    DepartementSelection," & Environment.NewLine &
                         "                    SousTypeCotisation," & Environment.NewLine &
                         "                    AvecRemboursementN98," & Environment.NewLine &
                         "                    FranchiseRemboursementN98," & Environment.NewLine &
                         "                    DtRechActifOC," & Environment.NewLine &
                         "                    OnlyActifsDtJour," & Environment.NewLine &
                         "                    AvecForfaitNotifElec," & Environment.NewLine &
                         "                    AvecCotisationCPB," & Environment.NewLine &
                         "                    AvecDocCircOC," & Environment.NewLine &
                         "                    AvecForfaitElevageVolaille," & Environment.NewLine &
                         "                    AvecDetailVolaille)" & Environment.NewLine &
                         "            VALUES" & Environment.NewLine &
                         "                   (@CdCampagne," & Environment.NewLine &
                         "                    @Espece," & Environment.NewLine &
                         "                    @CdOrganisme," & Environment.NewLine &
                         "                    @CdPrestation," & Environment.NewLine &
                         "                    @TauxMinRemiseNotifElectronique," & Environment.NewLine &
                         "                    @AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                    @MinNbBovins," & Environment.NewLine &
                         "                    @MaxNbBovins," & Environment.NewLine &
                         "                    @Libelle," & Environment.NewLine &
                         "                    @ModeSelection," & Environment.NewLine &
                         "                    @DepartementSelection," & Environment.NewLine &
                         "                    @SousTypeCotisation," & Environment.NewLine &
                         "                    @AvecRemboursementN98," & Environment.NewLine &
                         "                    @FranchiseRemboursementN98," & Environment.NewLine &
                         "                    @DtRechActifOC," & Environment.NewLine &
                         "                    @OnlyActifsDtJour," & Environment.NewLine &
                         "                    @AvecForfaitNotifElec," & Environment.NewLine &
                         "                    @AvecCotisationCPB," & Environment.NewLine &
                         "                    @AvecDocCircOC," & Environment.NewLine &
                         "                    @AvecForfaitElevageVolaille," & Environment.NewLine &
                         "                    @AvecDetailVolaille);" & Environment.NewLine &
                         "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine &
                         "            END" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='U')" & Environment.NewLine &
                         "            UPDATE dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                         "            SET CdCampagne=@CdCampagne," & Environment.NewLine &
                         "                Espece=@Espece," & Environment.NewLine &
                         "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                         "                CdPrestation=@CdPrestation," & Environment.NewLine &
                         "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & Environment.NewLine &
                         "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine &
                         "                MinNbBovins=@MinNbBovins," & Environment.NewLine &
                         "                MaxNbBovins=@MaxNbBovins," & Environment.NewLine &
                         "                Libelle=@Libelle," & Environment.NewLine &
                         "                ModeSelection=@ModeSelection," & Environment.NewLine &
                         "                DepartementSelection=@DepartementSelection," & Environment.NewLine &
                         "                SousTypeCotisation=@SousTypeCotisation," & Environment.NewLine &
                         "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine &
                         "                FranchiseRemboursementN98=@FranchiseRemboursementN98," & Environment.NewLine &
                         "                DtRechActifOC=@DtRechActifOC," & Environment.NewLine &
                         "                OnlyActifsDtJour=@OnlyActifsDtJour," & Environment.NewLine &
                         "                AvecForfaitNotifElec=@AvecForfaitNotifElec," & Environment.NewLine &
                         "                AvecCotisationCPB=@AvecCotisationCPB," & Environment.NewLine &
                         "                AvecDocCircOC=@AvecDocCircOC," & Environment.NewLine &
                         "                AvecForfaitElevageVolaille=@AvecForfaitElevageVolaille," & Environment.NewLine &
                         "                AvecDetailVolaille=@AvecDetailVolaille" & Environment.NewLine &
                         "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine &
                         Environment.NewLine &
                         "     IF (@MODE='D')" & Environment.NewLine &
                         "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine &
                         "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")

      ' Nothing here checks whether the CodeRef and ValRef pair already exists, so these inserts
      ' rely on the step running only once.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COTESP','VO','Volailles');")
      ' Only CodeRef, ValRef and LibRef are set. Every other REF_DIVERS column takes its default
      ' or NULL, so the insert fails if one of them is NOT NULL with no default. The earlier
      ' inserts in this block follow the same rule.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSELE','LIAV','Nb volailles sur liste Quarelia Volaille');")

      ' The same ValRef 'COVO' is inserted again further down under CodeRef 'PRTYSP'. The two rows
      ' differ by CodeRef, and the lookups in this step match on CodeRef and ValRef together.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COVO','Cotisation ATM Volaille');")
      ' This row is new, while the four UPDATE statements below only relabel values already under
      ' 'COSSTY'. The group therefore gains this entry alongside the relabelled ones instead of
      ' replacing any of them.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COBO','Cotisation Bovine');")
      ' This entry also goes under 'COSSTY'. Its LibRef is the same text the relabelled rows below
      ' use as the start of their labels, and only the bracketed suffix tells those labels apart.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COSSTY','COBG','Cotisation Bovine GDS');")
      ' These updates match on CodeRef and ValRef. When the row is absent, they change nothing and
      ' raise no error.
      Me.Enqueue("UPDATE dbo.REF_DIVERS SET LibRef='Cotisation Bovine (Petits cheptels)' WHERE CodeRef='COSSTY' AND ValRef='FOIP';")
      ' Only LibRef changes. CodeRef and ValRef keep their values, so a row matched here keeps its
      ' key. When no row has this CodeRef and ValRef, the UPDATE affects zero rows and the step
      ' carries on.
      Me.Enqueue("UPDATE dbo.REF_DIVERS SET LibRef='Cotisation Bovine (Grands cheptels)' WHERE CodeRef='COSSTY' AND ValRef='IPG';")
      ' This label uses the same bracketed suffix as the 'FOIP' entry above, with the text 'GDS'
      ' added before it. As with the others, nothing fails when the row is absent.
      Me.Enqueue("UPDATE dbo.REF_DIVERS SET LibRef='Cotisation Bovine GDS (Petits cheptels)' WHERE CodeRef='COSSTY' AND ValRef='FOGD';")
      ' This is the last relabel in the group. Its LibRef text mirrors the one set for 'IPG', with
      ' 'GDS' added. It raises no error when no matching row exists.
      Me.Enqueue("UPDATE dbo.REF_DIVERS SET LibRef='Cotisation Bovine GDS (Grands cheptels)' WHERE CodeRef='COSSTY' AND ValRef='GDS';")

      ' The literal has no N prefix, so the é in LibRef is carried in the database's code page and
      ' not as Unicode. The other accented label in this group behaves the same way.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIEB','Nb fixe (Forfait élevage Bovin)');")
      ' This is the second 'COMODE' value added here. Like its neighbours, it is inserted without
      ' a check for an existing CodeRef and ValRef pair.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIBG','Nb fixe (Forfait élevage Bovin - GDS)');")
      ' This third 'COMODE' value follows the same pattern as the two above. Only its ValRef and
      ' LibRef differ from them.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','FIVO','Nb fixe (Forfait élevage Volailles)');")
      ' This last 'COMODE' value also leaves Ordre and any other unnamed column to its default or
      ' NULL.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','CVOV','C.V.O Volailles (Liste Quarelia Volaille)');")

      ' This is the only row in this step that sets Ordre.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('PRTYSP','COVO','Cotisation ATM Volaille', 3);")

      ' Like every insert in this block except the 'PRTYSP' row, this one leaves Ordre unset. It
      ' is queued before the closing backfill of FAC_REFERENCE_ARTICLES, and that backfill does
      ' not depend on it.
      Me.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('LCOMPT','ALVO','Logiciel Quarelia Volaille');")

      ' Backfill that sets EstArticleCotisation to 1 on every reference billed at least once on an
      ' invoice linked to a contribution. References never billed that way keep 0, whatever they
      ' are used for. The GROUP BY returns each reference once from the subquery. This runs last
      ' so that the blanket 0 written when the column was added cannot overwrite it.
      Me.Enqueue("UPDATE dbo.FAC_REFERENCE_ARTICLES" & Environment.NewLine &
                 "SET dbo.FAC_REFERENCE_ARTICLES.EstArticleCotisation=1" & Environment.NewLine &
                 "FROM dbo.FAC_REFERENCE_ARTICLES re" & Environment.NewLine &
                 "INNER JOIN (SELECT r.IdReference," & Environment.NewLine &
                 "                   r.CdCategorie," & Environment.NewLine &
                 "                   r.CdOrganisme" & Environment.NewLine &
                 "            FROM ((dbo.FAC_ARTICLE art" & Environment.NewLine &
                 "            INNER JOIN dbo.FAC_FACTURE fac ON art.CdFacture = fac.IdFacture)" & Environment.NewLine &
                 "            INNER JOIN dbo.FAC_TARIF_ARTICLE tar ON art.CdTarifArticle = tar.IdTarifArticle)" & Environment.NewLine &
                 "            INNER JOIN dbo.FAC_REFERENCE_ARTICLES r ON (tar.CdCategorie = r.CdCategorie) AND (tar.CdReference = r.IdReference) AND (tar.CdOrganisme = r.CdOrganisme)" & Environment.NewLine &
                 "            WHERE ((fac.CdComplCotisation IS NOT NULL))" & Environment.NewLine &
                 "            GROUP BY r.IdReference, r.CdCategorie, r.CdOrganisme" & Environment.NewLine &
                 "            ) AS sRq" & Environment.NewLine &
                 "ON (sRq.CdOrganisme = re.CdOrganisme) AND (sRq.CdCategorie = re.CdCategorie) AND (sRq.IdReference = re.IdReference);")

   End Sub
End Class
End Namespace
