' Moves the database schema from version 184 to 185 by adding a NumRemise column to
' dbo.FAC_BORDEREAU and threading it through the procedure and view that read and write that
' table. The constructor hands the base updater the data worker, a checker and the two version
' numbers. FillSqlCommands then queues three statements in a fixed order: the column first, then
' the altered procedure, then the altered view. Both later statements name NumRemise, so they
' depend on the column already existing when they run.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.Data

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' The class is Friend and NotInheritable, so only this assembly can create it, and no subclass
    ''' can change the commands it queues.
    ''' </summary>
    Friend NotInheritable Class Version0184To0185Updater : Inherits BaseSqlServerUpdater
        Public Sub New()
            ' The values 184 and 185 are the schema version this update starts from and the
            ' version it ends at.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 184, 185)
        End Sub

        ''' <summary>
        ''' This method only queues SQL text through the base class helpers and runs nothing itself.
        ''' The order of the queued commands is significant, because each later statement refers to
        ''' the column that the first one creates.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The column is created on table dbo.FAC_BORDEREAU in schema dbo with type
            ' varchar(10). That is the same width as the new @NumRemise procedure parameter, so a
            ' value accepted by the procedure fits the column without truncation.
            MyBase.EnqueueCreateColumn("dbo", "FAC_BORDEREAU", "NumRemise", "varchar(10)", True)
            ' The procedure is replaced in full rather than patched, so its text must repeat every
            ' existing parameter and add @NumRemise at the end. Parameters are bound by name or
            ' position, and callers must also supply the new one. @MODE selects the action: 'I'
            ' inserts, 'U' updates by @IdBordereau, and 'D' deletes by @IdBordereau. Any other
            ' value matches none of the three IF blocks and changes nothing. On insert, NumOrdre
            ' is one more than the largest NumOrdre for the same AnneeCompta among borderaux whose
            ' organisme has CodeComptabilite = @CdComptabilite, joined through REF_ORGANISME. For
            ' example, a current maximum of 7 gives 8, and with no matching rows the NULL maximum
            ' becomes 0, which gives 1. @CdComptabilite is used only for this numbering and is
            ' never stored. The new identity is returned through @IdBordereau via SCOPE_IDENTITY.
            ' The update writes every column, including NumRemise, except NumOrdre, so the
            ' sequence number given at insert is kept.
            MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_BORDEREAU" & Environment.NewLine & _
        "       @MODE char(1)," & Environment.NewLine & _
        "       @CdComptabilite varchar(3)," & Environment.NewLine & _
        "       @IdBordereau int OUTPUT," & Environment.NewLine & _
        "       @AnneeCompta char(2)," & Environment.NewLine & _
        "       @TypeBordereau char(1)," & Environment.NewLine & _
        "       @DtEmission datetime," & Environment.NewLine & _
        "       @DtValidation datetime," & Environment.NewLine & _
        "       @CdOrganisme char(5)," & Environment.NewLine & _
        "       @CdTypeCotisation int," & Environment.NewLine & _
        "       @CdBordereauATM int," & Environment.NewLine & _
        "       @ModeTri char(1)," & Environment.NewLine & _
        "       @DtEnvoiFichierCompta datetime," & Environment.NewLine & _
        "       @UserEnvoiFichierCompta varchar(50)," & Environment.NewLine & _
        "       @MontantTotal decimal(10,2)," & Environment.NewLine & _
        "       @NbPaiements int," & Environment.NewLine & _
        "       @NbTitresRenseignes int," & Environment.NewLine & _
        "       @TitresCompletes bit," & Environment.NewLine & _
        "       @DtEncaisCompta datetime," & Environment.NewLine & _
        "       @UserEncaisCompta varchar(50)," & Environment.NewLine & _
        "       @NumRemise varchar(10)" & Environment.NewLine & _
        "AS" & Environment.NewLine & _
        "BEGIN" & Environment.NewLine & _
        "     IF (@MODE='I')" & Environment.NewLine & _
        "            BEGIN" & Environment.NewLine & _
        "" & Environment.NewLine & _
        "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine & _
        "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(b.NumOrdre)" & Environment.NewLine & _
        "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_BORDEREAU b" & Environment.NewLine & _
        "     " & vbTab & vbTab & vbTab & vbTab & "   " & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON b.CdOrganisme=o.IdOrganisme" & Environment.NewLine & _
        "     " & vbTab & vbTab & vbTab & "              WHERE ((b.AnneeCompta=@AnneeCompta) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine & _
        "               " & vbTab & "             )" & Environment.NewLine & _
        "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine & _
        "" & Environment.NewLine & _
        "            INSERT INTO dbo.FAC_BORDEREAU" & Environment.NewLine & _
        "                   (AnneeCompta," & Environment.NewLine & _
        "                    NumOrdre," & Environment.NewLine & _
        "                    TypeBordereau," & Environment.NewLine & _
        "                    DtEmission," & Environment.NewLine & _
        "                    DtValidation," & Environment.NewLine & _
        "                    CdOrganisme," & Environment.NewLine & _
        "                    CdTypeCotisation," & Environment.NewLine & _
        "                    CdBordereauATM," & Environment.NewLine & _
        "                    ModeTri," & Environment.NewLine & _
        "                    DtEnvoiFichierCompta," & Environment.NewLine & _
        "                    UserEnvoiFichierCompta," & Environment.NewLine & _
        "                    MontantTotal," & Environment.NewLine & _
        "                    NbPaiements," & Environment.NewLine & _
        "                    NbTitresRenseignes," & Environment.NewLine & _
        "                    TitresCompletes," & Environment.NewLine & _
        "                    DtEncaisCompta," & Environment.NewLine & _
        "                    UserEncaisCompta," & Environment.NewLine & _
        "                    NumRemise)" & Environment.NewLine & _
        "            VALUES" & Environment.NewLine & _
        "                   (@AnneeCompta," & Environment.NewLine & _
        "                    @NextNum + 1," & Environment.NewLine & _
        "                    @TypeBordereau," & Environment.NewLine & _
        "                    @DtEmission," & Environment.NewLine & _
        "                    @DtValidation," & Environment.NewLine & _
        "                    @CdOrganisme," & Environment.NewLine & _
        "                    @CdTypeCotisation," & Environment.NewLine & _
        "                    @CdBordereauATM," & Environment.NewLine & _
        "                    @ModeTri," & Environment.NewLine & _
        "                    @DtEnvoiFichierCompta," & Environment.NewLine & _
        "                    @UserEnvoiFichierCompta," & Environment.NewLine & _
        "                    @MontantTotal," & Environment.NewLine & _
        "                    @NbPaiements," & Environment.NewLine & _
        "                    @NbTitresRenseignes," & Environment.NewLine & _
        "                    @TitresCompletes," & Environment.NewLine & _
        "                    @DtEncaisCompta," & Environment.NewLine & _
        "                    @UserEncaisCompta," & Environment.NewLine & _
        "                    @NumRemise);" & Environment.NewLine & _
        "            SET @IdBordereau = SCOPE_IDENTITY();" & Environment.NewLine & _
        "            END" & Environment.NewLine & _
        "" & Environment.NewLine & _
        "     IF (@MODE='U')" & Environment.NewLine & _
        "            UPDATE dbo.FAC_BORDEREAU" & Environment.NewLine & _
        "            SET AnneeCompta=@AnneeCompta," & Environment.NewLine & _
        "                TypeBordereau=@TypeBordereau," & Environment.NewLine & _
        "                DtEmission=@DtEmission," & Environment.NewLine & _
        "                DtValidation=@DtValidation," & Environment.NewLine & _
        "                CdOrganisme=@CdOrganisme," & Environment.NewLine & _
        "                CdTypeCotisation=@CdTypeCotisation," & Environment.NewLine & _
        "                CdBordereauATM=@CdBordereauATM," & Environment.NewLine & _
        "                ModeTri=@ModeTri," & Environment.NewLine & _
        "                DtEnvoiFichierCompta=@DtEnvoiFichierCompta," & Environment.NewLine & _
        "                UserEnvoiFichierCompta=@UserEnvoiFichierCompta," & Environment.NewLine & _
        "                MontantTotal=@MontantTotal," & Environment.NewLine & _
        "                NbPaiements=@NbPaiements," & Environment.NewLine & _
        "                NbTitresRenseignes=@NbTitresRenseignes," & Environment.NewLine & _
        "                TitresCompletes=@TitresCompletes," & Environment.NewLine & _
        "                DtEncaisCompta=@DtEncaisCompta," & Environment.NewLine & _
        "                UserEncaisCompta=@UserEncaisCompta," & Environment.NewLine & _
        "                NumRemise=@NumRemise" & Environment.NewLine & _
        "            WHERE IdBordereau=@IdBordereau;" & Environment.NewLine & _
        "" & Environment.NewLine & _
        "     IF (@MODE='D')" & Environment.NewLine & _
        "            DELETE FROM dbo.FAC_BORDEREAU" & Environment.NewLine & _
        "            WHERE IdBordereau = @IdBordereau;" & Environment.NewLine & _
        "" & Environment.NewLine & _
        "END")
            ' The view is schema-bound, so it must be altered for NumRemise to appear in it, and
            ' it can only compile once the column exists. The same binding also blocks later
            ' changes to the columns it references while the view stands. Both joins are inner
            ' joins. A bordereau appears only if its CdTypeCotisation matches a
            ' FAC_TYPE_COTISATION row and its TypeBordereau matches a REF_DIVERS value under
            ' CodeRef 'FATYPA'. That REF_DIVERS row supplies LibTypeBordereau. The view does not
            ' expose DtEnvoiFichierCompta or UserEnvoiFichierCompta, even though the procedure
            ' writes them.
            MyBase.EnqueueWithInfo("ALTER VIEW dbo.V_FAC_BORDEREAU" & Environment.NewLine & _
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
        "         b.ModeTri," & Environment.NewLine & _
        "         b.MontantTotal," & Environment.NewLine & _
        "         b.NbPaiements," & Environment.NewLine & _
        "         b.NbTitresRenseignes," & Environment.NewLine & _
        "         b.TitresCompletes," & Environment.NewLine & _
        "         b.DtEncaisCompta," & Environment.NewLine & _
        "         b.UserEncaisCompta," & Environment.NewLine & _
        "         b.NumRemise" & Environment.NewLine & _
        "FROM (dbo.FAC_BORDEREAU b" & Environment.NewLine & _
        "INNER JOIN dbo.FAC_TYPE_COTISATION ty ON b.CdTypeCotisation = ty.IdTypeCotisation)" & Environment.NewLine & _
        "INNER JOIN (SELECT ValRef, LibRef FROM dbo.REF_DIVERS WHERE CodeRef='FATYPA') AS RefFATYPA ON b.TypeBordereau = RefFATYPA.ValRef;")
        End Sub

    End Class

End Namespace
