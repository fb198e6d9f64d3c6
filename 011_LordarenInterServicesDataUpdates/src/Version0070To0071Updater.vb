' Queues the SQL that takes the InterServices database from schema version 70 to 71 through
' BaseSqlServerUpdater's helpers. FAC_BORDEREAU gains a datetime column and a varchar(50) column,
' and its Action procedure is then rewritten to accept, store and update them. The columns are
' queued first because the new procedure body names them, and SQL Server checks the column names
' of an existing table when it compiles a procedure.
Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Has no fields of its own; its only work is the SQL queued in FillSqlCommands.
    ''' </summary>
    Friend NotInheritable Class Version0070To0071Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments; the worker, the checker and the version pair are all fixed here.
        ''' </summary>
        Public Sub New()
            ' Starts at 70, where Version0069To0070Updater stops, and ends at 71, where
            ' Version0071To0072Updater begins.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 70, 71)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            '1. Table FAC_BORDEREAU
            EnqueueCreateColumn("dbo", "FAC_BORDEREAU", "DtEncaisCompta", "datetime", True)
            ' Both columns use the five-argument form of EnqueueCreateColumn, without the extra
            ' flag and value text the other updaters pass. Their types, datetime and varchar(50),
            ' are the same as DtEnvoiFichierCompta and UserEnvoiFichierCompta.
            EnqueueCreateColumn("dbo", "FAC_BORDEREAU", "UserEncaisCompta", "varchar(50)", True)

            ' On insert, NumOrdre is numbered per AnneeCompta and per accounting code, not per
            ' organisme. The INNER JOIN maps each bordereau's CdOrganisme to
            ' REF_ORGANISME.IdOrganisme and keeps only rows whose CodeComptabilite equals
            ' @CdComptabilite. If two organismes share a code and already hold NumOrdre 3 and 7
            ' for that year, the next bordereau of either gets 8; with none it gets 1. Bordereaux
            ' whose organisme has no REF_ORGANISME row are left out of the maximum.
            ' @CdComptabilite is used only for this numbering and is not stored.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @CdComptabilite varchar(3)," & Environment.NewLine &
                "       @IdBordereau int OUTPUT," & Environment.NewLine &
                "       @AnneeCompta char(2)," & Environment.NewLine &
                "       @TypeBordereau char(1)," & Environment.NewLine &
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
                "       @TitresCompletes bit," & Environment.NewLine &
                "       @DtEncaisCompta datetime," & Environment.NewLine &
                "       @UserEncaisCompta varchar(50)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine & Environment.NewLine &
                "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(b.NumOrdre)" & Environment.NewLine &
                "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_BORDEREAU b" & Environment.NewLine &
                "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                "     " & vbTab & vbTab & vbTab & "              WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                "               " & vbTab & "             )" & Environment.NewLine &
                "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine & Environment.NewLine &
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
                "                    TitresCompletes," & Environment.NewLine &
                "                    DtEncaisCompta," & Environment.NewLine &
                "                    UserEncaisCompta)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@AnneeCompta," & Environment.NewLine &
                "                    @NextNum + 1," & Environment.NewLine &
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
                "                    @TitresCompletes," & Environment.NewLine &
                "                    @DtEncaisCompta," & Environment.NewLine &
                "                    @UserEncaisCompta);" & Environment.NewLine &
                "            SET @IdBordereau = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_BORDEREAU" & Environment.NewLine &
                "            SET AnneeCompta=@AnneeCompta," & Environment.NewLine &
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
                "                TitresCompletes=@TitresCompletes," & Environment.NewLine &
                "                DtEncaisCompta=@DtEncaisCompta," & Environment.NewLine &
                "                UserEncaisCompta=@UserEncaisCompta" & Environment.NewLine &
                "            WHERE IdBordereau=@IdBordereau;" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_BORDEREAU" & Environment.NewLine &
                "            WHERE IdBordereau = @IdBordereau;" & Environment.NewLine & Environment.NewLine &
                "END")

        End Sub

    End Class

End Namespace
