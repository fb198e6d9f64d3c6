' Migrates the InterServices SQL Server schema for cotisation types, passing the numbers 33 and 34
' to the base updater along with a data worker and a checker. FillSqlCommands only queues
' statements, and their order matters. The schema-bound view over the cotisation type table is
' dropped first. Next the table is altered: two counts are widened to decimals and three required
' bit flags are added. The view is then recreated, and the insert/update/delete procedure is
' altered so it reads and writes the new flags.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Not inheritable and Friend, so it is only built inside this assembly; all its behaviour comes
''' from the statements it queues for the base class.
''' </summary>
Friend NotInheritable Class Version0033To0034Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Each instance gets a new worker from InterServicesDataWorker.NewInstance and its own
    ''' checker, so no instance shares them with another updater.
    ''' </summary>
    Public Sub New()
        MyBase.New(InterServicesDataWorker.NewInstance, _
                   New InterServicesDataChecker, _
                   33, 34)
    End Sub

    ''' <summary>
    ''' Override that the base class calls to collect the statements; it delegates to a single
    ''' method that queues everything in order.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        Maj_TypeCotisation()
    End Sub

    ''' <summary>
    ''' Queues every statement for this step. The steps run in a fixed order: drop the view, change
    ''' columns, backfill, tighten to NOT NULL, recreate the view, then alter the procedure that
    ''' depends on the new columns.
    ''' </summary>
    Private Sub Maj_TypeCotisation()
        ' The view is created WITH SCHEMABINDING over FAC_TYPE_COTISATION, so it is removed before
        ' the table is changed and recreated only after all column changes are queued.
        EnqueueDropView("dbo.V_FAC_BORDEREAU", True)

        ' decimal(8,2) keeps two fractional digits and six integer digits, so values up to
        ' 999999.99 fit. An existing integer such as 12 becomes 12.00. Both columns stay
        ' NULL-able.
        Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN MinNbBovins decimal(8,2) NULL;")
        Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN MaxNbBovins decimal(8,2) NULL;")

        ' Each new flag is added as NULL first. Adding a NOT NULL column with no default would
        ' fail on a table that already has rows, so the column is backfilled and tightened
        ' afterwards.
        Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ADD AvecForfaitNotifElec bit NULL;")
        Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ADD AvecCotisationCPB bit NULL;")
        Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ADD AvecDocCircOC bit NULL;")
        ' There is no WHERE clause, so every existing row gets 0 for all three flags. This must
        ' run before the NOT NULL alterations below, or they would fail on the NULL values just
        ' added.
        Enqueue("UPDATE dbo.FAC_TYPE_COTISATION SET AvecForfaitNotifElec=0, AvecCotisationCPB=0, AvecDocCircOC=0;")
        ' From here on, any insert into the table must supply all three flags; this is why the
        ' procedure below gains matching parameters.
        Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN AvecForfaitNotifElec bit NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN AvecCotisationCPB bit NOT NULL;")
        Enqueue("ALTER TABLE dbo.FAC_TYPE_COTISATION ALTER COLUMN AvecDocCircOC bit NOT NULL;")

        ' Rebuilds the view with one row per bordereau, totalling its payments. A bordereau with
        ' payments of 100 and 50 gives MontantTotal 150 and NbPaiements 2. Because all joins are
        ' inner, a bordereau with no payment, or whose TypeBordereau has no FATYPA entry in
        ' REF_DIVERS, does not appear. SCHEMABINDING requires the two-part dbo. names used here.
        ' Every non-aggregated column is repeated in GROUP BY.
        EnqueueWithInfo("CREATE VIEW dbo.V_FAC_BORDEREAU" & Environment.NewLine & _
                        "WITH SCHEMABINDING" & Environment.NewLine & _
                        "AS" & Environment.NewLine & _
                        "  SELECT b.IdBordereau," & Environment.NewLine & _
                        "         b.AnneeCompta," & Environment.NewLine & _
                        "         b.NumOrdre," & Environment.NewLine & _
                        "         b.CdOrganisme," & Environment.NewLine & _
                        "         b.TypeBordereau," & Environment.NewLine & _
                        "         RefFATYPA.LibRef AS LibTypeBordereau," & Environment.NewLine & _
                        "         b.DtEmission," & Environment.NewLine & _
                        "         b.DtValidation," & Environment.NewLine & _
                        "         ty.IdTypeCotisation," & Environment.NewLine & _
                        "         ty.Libelle," & Environment.NewLine & _
                        "         ty.CdCampagne," & Environment.NewLine & _
                        "         b.CdBordereauATM," & Environment.NewLine & _
                        "         Sum(pa.MontantPaye) AS MontantTotal," & Environment.NewLine & _
                        "         Count(pa.IDPaiement) AS NbPaiements" & Environment.NewLine & _
                        "FROM ((dbo.FAC_BORDEREAU b" & Environment.NewLine & _
                        "INNER JOIN dbo.FAC_TYPE_COTISATION ty ON b.CdTypeCotisation = ty.IdTypeCotisation)" & Environment.NewLine & _
                        "INNER JOIN dbo.FAC_PAIEMENT pa ON b.IdBordereau = pa.CdBordereau)" & Environment.NewLine & _
                        "INNER JOIN (SELECT ValRef, LibRef FROM dbo.REF_DIVERS WHERE CodeRef='FATYPA') AS RefFATYPA ON b.TypeBordereau = RefFATYPA.ValRef" & Environment.NewLine & _
                        "GROUP BY b.IdBordereau," & Environment.NewLine & _
                        "         b.AnneeCompta," & Environment.NewLine & _
                        "         b.NumOrdre," & Environment.NewLine & _
                        "         b.CdOrganisme," & Environment.NewLine & _
                        "         b.TypeBordereau," & Environment.NewLine & _
                        "         RefFATYPA.LibRef," & Environment.NewLine & _
                        "         b.DtEmission," & Environment.NewLine & _
                        "         b.DtValidation," & Environment.NewLine & _
                        "         ty.IdTypeCotisation," & Environment.NewLine & _
                        "         ty.Libelle," & Environment.NewLine & _
                        "         ty.CdCampagne," & Environment.NewLine & _
                        "         b.CdBordereauATM;")

        ' ALTER rather than CREATE, so the procedure must already exist. It has no parameter
        ' defaults, so callers must now pass @AvecForfaitNotifElec, @AvecCotisationCPB and
        ' @AvecDocCircOC. The three IF blocks are independent, but @MODE is a single char, so at
        ' most one of 'I', 'U' or 'D' runs, and any other value does nothing. On 'I',
        ' IdTypeCotisation is left out of the column list, and SCOPE_IDENTITY returns the identity
        ' generated by this insert through the OUTPUT parameter. 'U' overwrites every listed
        ' column of the row matching @IdTypeCotisation, and 'D' deletes that row. Both ignore
        ' @IdTypeCotisation values that match no row.
        EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TYPE_COTISATION" & Environment.NewLine & _
                        "       @MODE char(1)," & Environment.NewLine & _
                        "       @IdTypeCotisation int OUTPUT," & Environment.NewLine & _
                        "       @CdCampagne char(2)," & Environment.NewLine & _
                        "       @Espece char(2)," & Environment.NewLine & _
                        "       @CdOrganisme char(5)," & Environment.NewLine & _
                        "       @CdPrestation int," & Environment.NewLine & _
                        "       @TauxMinRemiseNotifElectronique int," & Environment.NewLine & _
                        "       @AvecRemiseNotifElectronique bit," & Environment.NewLine & _
                        "       @MinNbBovins decimal(8,2)," & Environment.NewLine & _
                        "       @MaxNbBovins decimal(8,2)," & Environment.NewLine & _
                        "       @Libelle varchar(100)," & Environment.NewLine & _
                        "       @ModeSelection varchar(4)," & Environment.NewLine & _
                        "       @DepartementSelection varchar(2)," & Environment.NewLine & _
                        "       @SousTypeCotisation varchar(4)," & Environment.NewLine & _
                        "       @AvecRemboursementN98 bit," & Environment.NewLine & _
                        "       @FranchiseRemboursementN98 int," & Environment.NewLine & _
                        "       @DtRechActifOC datetime," & Environment.NewLine & _
                        "       @OnlyActifsDtJour bit," & Environment.NewLine & _
                        "       @AvecForfaitNotifElec bit," & Environment.NewLine & _
                        "       @AvecCotisationCPB bit," & Environment.NewLine & _
                        "       @AvecDocCircOC bit" & Environment.NewLine & _
                        "AS" & Environment.NewLine & _
                        "BEGIN" & Environment.NewLine & _
                        "     IF (@MODE='I')" & Environment.NewLine & _
                        "            BEGIN" & Environment.NewLine & _
                        "            INSERT INTO dbo.FAC_TYPE_COTISATION" & Environment.NewLine & _
                        "                   (CdCampagne," & Environment.NewLine & _
                        "                    Espece," & Environment.NewLine & _
                        "                    CdOrganisme," & Environment.NewLine & _
                        "                    CdPrestation," & Environment.NewLine & _
                        "                    TauxMinRemiseNotifElectronique," & Environment.NewLine & _
                        "                    AvecRemiseNotifElectronique," & Environment.NewLine & _
                        "                    MinNbBovins," & Environment.NewLine & _
                        "                    MaxNbBovins," & Environment.NewLine & _
                        "                    Libelle," & Environment.NewLine & _
                        "                    ModeSelection," & Environment.NewLine & _
                        "                    DepartementSelection," & Environment.NewLine & _
                        "                    SousTypeCotisation," & Environment.NewLine & _
                        "                    AvecRemboursementN98," & Environment.NewLine & _
                        "                    FranchiseRemboursementN98," & Environment.NewLine & _
                        "                    DtRechActifOC," & Environment.NewLine & _
                        "                    OnlyActifsDtJour," & Environment.NewLine & _
                        "                    AvecForfaitNotifElec," & Environment.NewLine & _
                        "                    AvecCotisationCPB," & Environment.NewLine & _
                        "                    AvecDocCircOC)" & Environment.NewLine & _
                        "            VALUES" & Environment.NewLine & _
                        "                   (@CdCampagne," & Environment.NewLine & _
                        "                    @Espece," & Environment.NewLine & _
                        "                    @CdOrganisme," & Environment.NewLine & _
                        "                    @CdPrestation," & Environment.NewLine & _
                        "                    @TauxMinRemiseNotifElectronique," & Environment.NewLine & _
                        "                    @AvecRemiseNotifElectronique," & Environment.NewLine & _
                        "                    @MinNbBovins," & Environment.NewLine & _
                        "                    @MaxNbBovins," & Environment.NewLine & _
                        "                    @Libelle," & Environment.NewLine & _
                        "                    @ModeSelection," & Environment.NewLine & _
                        "                    @DepartementSelection," & Environment.NewLine & _
                        "                    @SousTypeCotisation," & Environment.NewLine & _
                        "                    @AvecRemboursementN98," & Environment.NewLine & _
                        "                    @FranchiseRemboursementN98," & Environment.NewLine & _
                        "                    @DtRechActifOC," & Environment.NewLine & _
                        "                    @OnlyActifsDtJour," & Environment.NewLine & _
                        "                    @AvecForfaitNotifElec," & Environment.NewLine & _
                        "                    @AvecCotisationCPB," & Environment.NewLine & _
                        "                    @AvecDocCircOC);" & Environment.NewLine & _
                        "            SET @IdTypeCotisation = SCOPE_IDENTITY();" & Environment.NewLine & _
                        "            END" & Environment.NewLine & _
                        Environment.NewLine & _
                        "     IF (@MODE='U')" & Environment.NewLine & _
                        "            UPDATE dbo.FAC_TYPE_COTISATION" & Environment.NewLine & _
                        "            SET CdCampagne=@CdCampagne," & Environment.NewLine & _
                        "                Espece=@Espece," & Environment.NewLine & _
                        "                CdOrganisme=@CdOrganisme," & Environment.NewLine & _
                        "                CdPrestation=@CdPrestation," & Environment.NewLine & _
                        "                TauxMinRemiseNotifElectronique=@TauxMinRemiseNotifElectronique," & Environment.NewLine & _
                        "                AvecRemiseNotifElectronique=@AvecRemiseNotifElectronique," & Environment.NewLine & _
                        "                MinNbBovins=@MinNbBovins," & Environment.NewLine & _
                        "                MaxNbBovins=@MaxNbBovins," & Environment.NewLine & _
                        "                Libelle=@Libelle," & Environment.NewLine & _
                        "                ModeSelection=@ModeSelection," & Environment.NewLine & _
                        "                DepartementSelection=@DepartementSelection," & Environment.NewLine & _
                        "                SousTypeCotisation=@SousTypeCotisation," & Environment.NewLine & _
                        "                AvecRemboursementN98=@AvecRemboursementN98," & Environment.NewLine & _
                        "                FranchiseRemboursementN98=@FranchiseRemboursementN98," & Environment.NewLine & _
                        "                DtRechActifOC=@DtRechActifOC," & Environment.NewLine & _
                        "                OnlyActifsDtJour=@OnlyActifsDtJour," & Environment.NewLine & _
                        "                AvecForfaitNotifElec=@AvecForfaitNotifElec," & Environment.NewLine & _
                        "                AvecCotisationCPB=@AvecCotisationCPB," & Environment.NewLine & _
                        "                AvecDocCircOC=@AvecDocCircOC" & Environment.NewLine & _
                        "            WHERE IdTypeCotisation=@IdTypeCotisation;" & Environment.NewLine & _
                        Environment.NewLine & _
                        "     IF (@MODE='D')" & Environment.NewLine & _
                        "            DELETE FROM dbo.FAC_TYPE_COTISATION" & Environment.NewLine & _
                        "            WHERE IdTypeCotisation = @IdTypeCotisation;" & Environment.NewLine & _
                        Environment.NewLine & _
                        "END")

    End Sub

End Class
End Namespace
