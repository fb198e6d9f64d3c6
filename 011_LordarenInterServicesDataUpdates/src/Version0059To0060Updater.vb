' Moves the database schema from version 59 to 60 by queuing DDL and data statements on the base
' SQL Server updater, which receives the data worker, the checker and the two version numbers
' through the constructor. FillSqlCommands runs three private steps and then queues two reference
' rows. Each step adds columns to one table and rewrites the stored procedures that list that
' table's columns. MajBordereau and MajDemFact then backfill the new columns from rows already
' present. Within each step, columns are queued before any procedure, view or UPDATE that names
' them, and count backfills come before the flag that compares those counts.
Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Sealed, assembly-internal step of the update chain; all of its work is the statements queued
    ''' by FillSqlCommands, and it keeps no state of its own.
    ''' </summary>
    Friend NotInheritable Class Version0059To0060Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' 59 and 60 are the source and target schema versions; each updater created hands a fresh
        ''' data worker instance and a new checker to the base class.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker, 59, 60)
        End Sub

        ''' <summary>
        ''' Statements are queued in the order these calls run. The three steps touch different
        ''' tables' new columns and do not depend on one another, but each must keep its own
        ''' internal order; the two REF_DIVERS inserts touch only reference data and can stay at the
        ''' end.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            MajBordereau()

            MajDemFact()

            MajCatPrestation()

            ' Plain INSERTs with no existence test: two new CodeRef entries that share ValRef
            ' 'CJ', each with its own label.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','CJ','Rejet Chq.');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','CJ','Chèque rejeté');")
        End Sub

        ''' <summary>
        ''' Adds the title-count and completeness columns to FAC_BORDEREAU and brings every object
        ''' that lists the table's columns explicitly into line with them: the write procedure, the
        ''' schema-bound view and a new read procedure. It finishes with the backfill of the two
        ''' columns for existing rows.
        ''' </summary>
        Private Sub MajBordereau()
            ' The schema-bound view names FAC_BORDEREAU columns explicitly, so it is dropped here
            ' and recreated further down once the new columns exist; recreating it is what puts
            ' the two new columns into its select list.
            EnqueueDropView("dbo.V_FAC_BORDEREAU", False)

            ' Both columns must be queued before the procedure, view and UPDATEs below, because
            ' SQL Server rejects a procedure or view that names a column missing from an existing
            ' table.
            EnqueueCreateColumn("dbo", "FAC_BORDEREAU", "NbTitresRenseignes", "int", False, False, "0")
            EnqueueCreateColumn("dbo", "FAC_BORDEREAU", "TitresCompletes", "bit", False, False, "0")

            ' No parameter has a default, so every caller of Action_FAC_BORDEREAU must now supply
            ' @NbTitresRenseignes and @TitresCompletes. @MODE selects the branch: 'I' inserts and
            ' returns the new key through @IdBordereau via SCOPE_IDENTITY, 'U' overwrites every
            ' column of the row with that key, 'D' deletes it, and any other value changes
            ' nothing.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdBordereau int OUTPUT," & Environment.NewLine &
                            "       @AnneeCompta char(2)," & Environment.NewLine &
                            "       @TypeBordereau char(1)," & Environment.NewLine &
                            "       @NumOrdre smallint," & Environment.NewLine &
                            "       @DtEmission datetime," & Environment.NewLine &
                            "       @DtValidation datetime," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdTypeCotisation int," & Environment.NewLine &
                            "       @CdBordereauATM int," & Environment.NewLine &
                            "       @ModeTri char(1)," & Environment.NewLine &
                            "       @DtEnvoiFichierCompta datetime," & Environment.NewLine &
                            "       @UserEnvoiFichierCompta varchar(50)," & Environment.NewLine &
                            "       @MontantTotal decimal(10,2)," & Environment.NewLine &
                            "       @NbPaiements int," & Environment.NewLine &
                            "       @NbTitresRenseignes int," & Environment.NewLine &
                            "       @TitresCompletes bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_BORDEREAU" & Environment.NewLine &
                            "                   (AnneeCompta," & Environment.NewLine &
                            "                    NumOrdre," & Environment.NewLine &
                            "                    TypeBordereau," & Environment.NewLine &
                            "                    DtEmission," & Environment.NewLine &
                            "                    DtValidation," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    CdTypeCotisation," & Environment.NewLine &
                            "                    CdBordereauATM," & Environment.NewLine &
                            "                    ModeTri," & Environment.NewLine &
                            "                    DtEnvoiFichierCompta," & Environment.NewLine &
                            "                    UserEnvoiFichierCompta," & Environment.NewLine &
                            "                    MontantTotal," & Environment.NewLine &
                            "                    NbPaiements," & Environment.NewLine &
                            "                    NbTitresRenseignes," & Environment.NewLine &
                            "                    TitresCompletes)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@AnneeCompta," & Environment.NewLine &
                            "                    @NumOrdre," & Environment.NewLine &
                            "                    @TypeBordereau," & Environment.NewLine &
                            "                    @DtEmission," & Environment.NewLine &
                            "                    @DtValidation," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @CdTypeCotisation," & Environment.NewLine &
                            "                    @CdBordereauATM," & Environment.NewLine &
                            "                    @ModeTri," & Environment.NewLine &
                            "                    @DtEnvoiFichierCompta," & Environment.NewLine &
                            "                    @UserEnvoiFichierCompta," & Environment.NewLine &
                            "                    @MontantTotal," & Environment.NewLine &
                            "                    @NbPaiements," & Environment.NewLine &
                            "                    @NbTitresRenseignes," & Environment.NewLine &
                            "                    @TitresCompletes);" & Environment.NewLine &
                            "            SET @IdBordereau = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_BORDEREAU" & Environment.NewLine &
                            "            SET AnneeCompta=@AnneeCompta," & Environment.NewLine &
                            "                NumOrdre=@NumOrdre," & Environment.NewLine &
                            "                TypeBordereau=@TypeBordereau," & Environment.NewLine &
                            "                DtEmission=@DtEmission," & Environment.NewLine &
                            "                DtValidation=@DtValidation," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine &
                            "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine &
                            "                ModeTri=@ModeTri," & Environment.NewLine &
                            "                DtEnvoiFichierCompta=@DtEnvoiFichierCompta," & Environment.NewLine &
                            "                UserEnvoiFichierCompta=@UserEnvoiFichierCompta," & Environment.NewLine &
                            "                MontantTotal=@MontantTotal," & Environment.NewLine &
                            "                NbPaiements=@NbPaiements," & Environment.NewLine &
                            "                NbTitresRenseignes=@NbTitresRenseignes," & Environment.NewLine &
                            "                TitresCompletes=@TitresCompletes" & Environment.NewLine &
                            "            WHERE IdBordereau=@IdBordereau;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                            "            WHERE IdBordereau = @IdBordereau;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
            ' WITH SCHEMABINDING requires the two-part dbo. names and an explicit column list.
            ' Both joins are inner, so a bordereau is left out of the view if its CdTypeCotisation
            ' has no FAC_TYPE_COTISATION row or its TypeBordereau has no REF_DIVERS entry under
            ' CodeRef 'FATYPA'.
            EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BORDEREAU" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT b.IdBordereau," & Environment.NewLine &
                            "         b.AnneeCompta," & Environment.NewLine &
                            "         b.NumOrdre," & Environment.NewLine &
                            "         b.CdOrganisme," & Environment.NewLine &
                            "         b.TypeBordereau," & Environment.NewLine &
                            "         RefFATYPA.LibRef AS LibTypeBordereau," & Environment.NewLine &
                            "         b.DtEmission," & Environment.NewLine &
                            "         b.DtValidation," & Environment.NewLine &
                            "         ty.IdTypeCotisation," & Environment.NewLine &
                            "         ty.Libelle," & Environment.NewLine &
                            "         ty.CdCampagne," & Environment.NewLine &
                            "         b.CdBordereauATM," & Environment.NewLine &
                            "         b.ModeTri," & Environment.NewLine &
                            "         b.MontantTotal," & Environment.NewLine &
                            "         b.NbPaiements," & Environment.NewLine &
                            "         b.NbTitresRenseignes," & Environment.NewLine &
                            "         b.TitresCompletes" & Environment.NewLine &
                            "FROM (dbo.FAC_BORDEREAU b" & Environment.NewLine &
                            "INNER JOIN dbo.FAC_TYPE_COTISATION ty ON b.CdTypeCotisation = ty.IdTypeCotisation)" & Environment.NewLine &
                            "INNER JOIN (SELECT ValRef, LibRef FROM dbo.REF_DIVERS WHERE CodeRef='FATYPA') AS RefFATYPA ON b.TypeBordereau = RefFATYPA.ValRef;")
            ' Returns only FAC_BORDEREAU columns (b.*) for one accounting code and year, and only
            ' rows whose TitresCompletes flag is set, highest NumOrdre first. The REF_ORGANISME
            ' join serves only to filter on CodeComptabilite, so a bordereau whose CdOrganisme
            ' matches no organisation is never returned.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_BORDEREAU_TitresCompletes" & Environment.NewLine &
                            "       @CdComptabilite char(3)," & Environment.NewLine &
                            "       @AnneeCompta char(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT b.*" & Environment.NewLine &
                            "     FROM dbo.FAC_BORDEREAU b" & Environment.NewLine &
                            "     INNER JOIN dbo.REF_ORGANISME org" & Environment.NewLine &
                            "     ON b.CdOrganisme=org.IdOrganisme" & Environment.NewLine &
                            "     WHERE ((org.CodeComptabilite=@CdComptabilite) AND (b.AnneeCompta=@AnneeCompta) AND (b.TitresCompletes=1)) ORDER BY b.NumOrdre DESC" & Environment.NewLine &
                            "END")
            ' Backfills NbTitresRenseignes with the number of payments per bordereau whose invoice
            ' has a NumTitre. Example: a bordereau with 4 payments whose invoices carry a NumTitre
            ' on 3 of them gets 3. The grouped subquery is built from inner joins, so a bordereau
            ' with no payment linked to a titled invoice is not updated and keeps its current
            ' value.
            Enqueue("UPDATE dbo.FAC_BORDEREAU" & Environment.NewLine &
                    "SET dbo.FAC_BORDEREAU.NbTitresRenseignes = CompteTitres.NbTitres" & Environment.NewLine &
                    "FROM" & Environment.NewLine &
                    "(SELECT b.IdBordereau, Count(p.IdPaiement) AS NbTitres" & Environment.NewLine &
                    "FROM (dbo.FAC_BORDEREAU b INNER JOIN dbo.FAC_PAIEMENT p ON b.IdBordereau = p.CdBordereau)" & Environment.NewLine &
                    "INNER JOIN dbo.FAC_FACTURE f ON p.CdFacture = f.IdFacture" & Environment.NewLine &
                    "WHERE (f.NumTitre Is Not Null)" & Environment.NewLine &
                    "GROUP BY b.IdBordereau) AS CompteTitres" & Environment.NewLine &
                    "INNER JOIN dbo.FAC_BORDEREAU" & Environment.NewLine &
                    "ON CompteTitres.IdBordereau = dbo.FAC_BORDEREAU.IdBordereau;")

            ' Must run after the count backfill above. Example: NbPaiements 4 against
            ' NbTitresRenseignes 4 sets the flag, while 4 against 3 leaves it unchanged. A
            ' bordereau with no payments whose count is still 0 is also flagged, and a NULL
            ' NbPaiements never matches. This statement only sets flags to 1 and never clears
            ' them.
            Enqueue("UPDATE dbo.FAC_BORDEREAU SET TitresCompletes=1 WHERE NbPaiements=NbTitresRenseignes;")
        End Sub

        ''' <summary>
        ''' Adds the EstTypeSpecial flag to FAC_CATEGORIE_PRESTATIONS and rewrites the write
        ''' procedure and three read procedures so that callers choose whether special categories
        ''' are counted or listed. No backfill follows, so existing categories keep the value the
        ''' column is created with.
        ''' </summary>
        Private Sub MajCatPrestation()
            ' Queued before the procedures below, all of which refer to EstTypeSpecial.
            EnqueueCreateColumn("dbo", "FAC_CATEGORIE_PRESTATIONS", "EstTypeSpecial", "bit", False, False, "0")

            ' Rows are matched on the pair IdCategorie and CdOrganisme, so 'U' and 'D' act only on
            ' rows matching both values, and 'U' never changes either key value. Callers must now
            ' also pass @EstTypeSpecial.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdCategorie varchar(5)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @LibCategorie varchar(30)," & Environment.NewLine &
                            "       @EstTypeSpecial bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "                   (IdCategorie," & Environment.NewLine &
                            "                    CdOrganisme," & Environment.NewLine &
                            "                    LibCategorie," & Environment.NewLine &
                            "                    EstTypeSpecial)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@IdCategorie," & Environment.NewLine &
                            "                    @CdOrganisme," & Environment.NewLine &
                            "                    @LibCategorie," & Environment.NewLine &
                            "                    @EstTypeSpecial);" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "            SET IDCategorie=@IDCategorie," & Environment.NewLine &
                            "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                LibCategorie=@LibCategorie," & Environment.NewLine &
                            "                EstTypeSpecial=@EstTypeSpecial" & Environment.NewLine &
                            "            WHERE (IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "            WHERE (IdCategorie=@IdCategorie) AND (CdOrganisme=@CdOrganisme);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' @WithSpecial = 0 returns only rows with EstTypeSpecial = 0, and 1 returns every row.
            ' NULL makes both branches of the WHERE unknown, so no row comes back. Results are
            ' sorted by label.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_CATEGORIE_PRESTATIONS_All" & Environment.NewLine &
                            "       @WithSpecial bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "     WHERE (((@WithSpecial=0) AND (EstTypeSpecial=0)) OR (@WithSpecial=1))" & Environment.NewLine &
                            "     ORDER BY LibCategorie ASC" & Environment.NewLine &
                            "END")
            ' Same @WithSpecial rule as the procedure above, restricted to one CdOrganisme.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_CATEGORIE_PRESTATIONS_Organisme" & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @WithSpecial bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_CATEGORIE_PRESTATIONS" & Environment.NewLine &
                            "     WHERE CdOrganisme=@CdOrganisme" & Environment.NewLine &
                            "     AND (((@WithSpecial=0) AND (EstTypeSpecial=0)) OR (@WithSpecial=1))" & Environment.NewLine &
                            "     ORDER BY LibCategorie ASC" & Environment.NewLine &
                            "END")

            ' Counts FAC_ADH_PREL_AUTO rows for one TypeTiers, CpTiers, NumTiers, organisation and
            ' category that are in force on @DtRecherche, meaning they start on or before that
            ' date and have either no end or an end on or after it, so both bounds are inclusive.
            ' With @IncludeSpecial_ALL = 1, rows whose CdCatPrest is the literal '[ALL]' also
            ' count. A NULL @NumDetenteur takes the first branch and ignores the holder; any other
            ' value adds an exact NumDetenteur match.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getCount_FAC_ADH_PREL_AUTO_TiersOrgaCatDt" & Environment.NewLine &
                            "       @TypeTiers int," & Environment.NewLine &
                            "       @CpTiers char(2)," & Environment.NewLine &
                            "       @NumTiers char(8)," & Environment.NewLine &
                            "       @NumDetenteur varchar(12)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @CdCatPrest char(5)," & Environment.NewLine &
                            "       @DtRecherche datetime," & Environment.NewLine &
                            "       @IncludeSpecial_ALL bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@NumDetenteur IS NULL)" & Environment.NewLine &
                            "      BEGIN" & Environment.NewLine &
                            "       SELECT COUNT(*) As Nb FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                            "       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
                            "          AND (CpTiers=@CpTiers)" & Environment.NewLine &
                            "          AND (NumTiers=@NumTiers)" & Environment.NewLine &
                            "          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                            "          AND ((CdCatPrest=@CdCatPrest) OR ((@IncludeSpecial_ALL=1) AND (CdCatPrest='[ALL]')))" & Environment.NewLine &
                            "          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
                            "            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
                            "              );" & Environment.NewLine &
                            "      END" & Environment.NewLine &
                            "     ELSE" & Environment.NewLine &
                            "      BEGIN" & Environment.NewLine &
                            "       SELECT COUNT(*) As Nb FROM dbo.FAC_ADH_PREL_AUTO" & Environment.NewLine &
                            "       WHERE ((TypeTiers=@TypeTiers)" & Environment.NewLine &
                            "          AND (CpTiers=@CpTiers)" & Environment.NewLine &
                            "          AND (NumTiers=@NumTiers)" & Environment.NewLine &
                            "          AND (NumDetenteur=@NumDetenteur)" & Environment.NewLine &
                            "          AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                            "          AND ((CdCatPrest=@CdCatPrest) OR ((@IncludeSpecial_ALL=1) AND (CdCatPrest='[ALL]')))" & Environment.NewLine &
                            "          AND (((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation IS NULL))" & Environment.NewLine &
                            "            OR ((DtDebutAutorisation<=@DtRecherche) AND (DtFinAutorisation>=@DtRecherche)))" & Environment.NewLine &
                            "              );" & Environment.NewLine &
                            "      END" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

        ''' <summary>
        ''' Adds the invoice count, title count and completeness flag to FAC_DEMANDE_FACTURATION and
        ''' rewrites its write procedure to carry them. It then derives the three values for
        ''' existing rows, in that order.
        ''' </summary>
        Private Sub MajDemFact()
            ' All three columns are queued before the ALTER PROCEDURE and the UPDATEs below that
            ' name them.
            EnqueueCreateColumn("dbo", "FAC_DEMANDE_FACTURATION", "NbFactures", "int", False, False, "0")
            EnqueueCreateColumn("dbo", "FAC_DEMANDE_FACTURATION", "NbTitresRenseignes", "int", False, False, "0")
            EnqueueCreateColumn("dbo", "FAC_DEMANDE_FACTURATION", "TitresCompletes", "bit", False, False, "0")

            ' As with the bordereau procedure, the three new parameters have no default, so every
            ' caller must pass them. 'I' returns the new key in @IdDemFact, 'U' rewrites every
            ' column of that row, and 'D' deletes it.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @IdDemFact int OUTPUT," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @Annee char(2)," & Environment.NewLine &
                            "       @NumDemande smallint," & Environment.NewLine &
                            "       @DtCreation datetime," & Environment.NewLine &
                            "       @DtCompta datetime," & Environment.NewLine &
                            "       @TypeFacture char(1)," & Environment.NewLine &
                            "       @DtEcheance datetime," & Environment.NewLine &
                            "       @DtReglement datetime," & Environment.NewLine &
                            "       @LibelleObjet varchar(100)," & Environment.NewLine &
                            "       @Observations varchar(255)," & Environment.NewLine &
                            "       @DtTransCompta datetime," & Environment.NewLine &
                            "       @ModeTransCompta varchar(1)," & Environment.NewLine &
                            "       @UserTransCompta varchar(50)," & Environment.NewLine &
                            "       @ModeRegroupementFact varchar(4)," & Environment.NewLine &
                            "       @NbFactures int," & Environment.NewLine &
                            "       @NbTitresRenseignes int," & Environment.NewLine &
                            "       @TitresCompletes bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    Annee," & Environment.NewLine &
                            "                    NumDemande," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    DtCompta," & Environment.NewLine &
                            "                    TypeFacture," & Environment.NewLine &
                            "                    DtEcheance," & Environment.NewLine &
                            "                    DtReglement," & Environment.NewLine &
                            "                    LibelleObjet," & Environment.NewLine &
                            "                    Observations," & Environment.NewLine &
                            "                    DtTransCompta," & Environment.NewLine &
                            "                    ModeTransCompta," & Environment.NewLine &
                            "                    UserTransCompta," & Environment.NewLine &
                            "                    ModeRegroupementFact," & Environment.NewLine &
                            "                    NbFactures," & Environment.NewLine &
                            "                    NbTitresRenseignes," & Environment.NewLine &
                            "                    TitresCompletes)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @Annee," & Environment.NewLine &
                            "                    @NumDemande," & Environment.NewLine &
                            "                    @DtCreation," & Environment.NewLine &
                            "                    @DtCompta," & Environment.NewLine &
                            "                    @TypeFacture," & Environment.NewLine &
                            "                    @DtEcheance," & Environment.NewLine &
                            "                    @DtReglement," & Environment.NewLine &
                            "                    @LibelleObjet," & Environment.NewLine &
                            "                    @Observations," & Environment.NewLine &
                            "                    @DtTransCompta," & Environment.NewLine &
                            "                    @ModeTransCompta," & Environment.NewLine &
                            "                    @UserTransCompta," & Environment.NewLine &
                            "                    @ModeRegroupementFact," & Environment.NewLine &
                            "                    @NbFactures," & Environment.NewLine &
                            "                    @NbTitresRenseignes," & Environment.NewLine &
                            "                    @TitresCompletes)" & Environment.NewLine &
                            "            SET @IdDemFact = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                Annee=@Annee," & Environment.NewLine &
                            "                NumDemande=@NumDemande," & Environment.NewLine &
                            "                DtCreation=@DtCreation," & Environment.NewLine &
                            "                DtCompta=@DtCompta," & Environment.NewLine &
                            "                TypeFacture=@TypeFacture," & Environment.NewLine &
                            "                DtEcheance=@DtEcheance," & Environment.NewLine &
                            "                DtReglement=@DtReglement," & Environment.NewLine &
                            "                LibelleObjet=@LibelleObjet," & Environment.NewLine &
                            "                Observations=@Observations," & Environment.NewLine &
                            "                DtTransCompta=@DtTransCompta," & Environment.NewLine &
                            "                ModeTransCompta=@ModeTransCompta," & Environment.NewLine &
                            "                UserTransCompta=@UserTransCompta," & Environment.NewLine &
                            "                ModeRegroupementFact=@ModeRegroupementFact," & Environment.NewLine &
                            "                NbFactures=@NbFactures," & Environment.NewLine &
                            "                NbTitresRenseignes=@NbTitresRenseignes," & Environment.NewLine &
                            "                TitresCompletes=@TitresCompletes" & Environment.NewLine &
                            "            WHERE IdDemFact=@IdDemFact;" & Environment.NewLine &
                            Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "            WHERE IdDemFact = @IdDemFact;" & Environment.NewLine &
                            Environment.NewLine &
                            "END")

            ' Sets NbFactures to the number of FAC_FACTURE rows whose CdDemandeFact points at each
            ' request. Requests with no invoice are absent from the grouped subquery and are left
            ' unchanged.
            Enqueue("UPDATE dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                    "SET dbo.FAC_DEMANDE_FACTURATION.NbFactures = CompteTitres.NbElts" & Environment.NewLine &
                    "FROM" & Environment.NewLine &
                    "(SELECT d.IdDemFact, Count(f.IdFacture) AS NbElts" & Environment.NewLine &
                    "FROM dbo.FAC_DEMANDE_FACTURATION d INNER JOIN dbo.FAC_FACTURE f ON f.CdDemandeFact = d.IdDemFact" & Environment.NewLine &
                    "GROUP BY d.IdDemFact) AS CompteTitres" & Environment.NewLine &
                    "INNER JOIN dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                    "ON CompteTitres.IdDemFact = dbo.FAC_DEMANDE_FACTURATION.IdDemFact;")

            ' Same shape as the previous UPDATE but counts only invoices with a NumTitre, so for
            ' any request this value is never above its NbFactures. Example: 5 invoices of which 2
            ' have a title give NbFactures 5 and NbTitresRenseignes 2.
            Enqueue("UPDATE dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                    "SET dbo.FAC_DEMANDE_FACTURATION.NbTitresRenseignes = CompteTitres.NbTitres" & Environment.NewLine &
                    "FROM" & Environment.NewLine &
                    "(SELECT d.IdDemFact, Count(f.IdFacture) AS NbTitres" & Environment.NewLine &
                    "FROM dbo.FAC_DEMANDE_FACTURATION d INNER JOIN dbo.FAC_FACTURE f ON f.CdDemandeFact = d.IdDemFact" & Environment.NewLine &
                    "WHERE (f.NumTitre Is Not Null)" & Environment.NewLine &
                    "GROUP BY d.IdDemFact) AS CompteTitres" & Environment.NewLine &
                    "INNER JOIN dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                    "ON CompteTitres.IdDemFact = dbo.FAC_DEMANDE_FACTURATION.IdDemFact;")

            ' Needs both counts above. With 5 and 2 the flag stays as it was; with 5 and 5 it is
            ' set. A request with no invoice keeps whatever both counts held, and if those two
            ' values are equal it is flagged too.
            Enqueue("UPDATE dbo.FAC_DEMANDE_FACTURATION SET TitresCompletes=1 WHERE NbFactures=NbTitresRenseignes;")
        End Sub

    End Class
End Namespace
