' Queues the SQL that takes the InterServices database from schema version 69 to 70, using helpers
' inherited from GallaTor's BaseSqlServerUpdater. The constructor hands the base class its worker,
' its checker and its version pair, and FillSqlCommands builds the work list in a fixed order.
' FAC_PRESTATIONS first gets a renamed bit column and a new one, and then its Action procedure is
' rewritten to read and write both. FAC_CDE_LOTCOMMANDES has its RefExterne index dropped, the
' column redefined and the index rebuilt, and then its Action procedure is rewritten with a
' matching varchar(30) parameter.
Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Has no fields of its own, so everything it adds to BaseSqlServerUpdater is the SQL queued in
    ''' FillSqlCommands.
    ''' </summary>
    Friend NotInheritable Class Version0069To0070Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            ' Passes a worker from InterServicesDataWorker.NewInstance(), a new
            ' InterServicesDataChecker and the version pair 69 and 70. The pair matches the class
            ' name, and the next updater here starts from 70, so these numbers chain the steps
            ' together.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 69, 70)
        End Sub

        ''' <summary>
        ''' Statements are added in the order they are enqueued, and that order matters here. Each
        ''' ALTER PROCEDURE comes after the column changes it names, because SQL Server resolves the
        ''' columns of an existing table when it compiles a procedure. It would reject
        ''' IsIpgCpbBovins or IsIpgOvins if they did not exist yet.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            '1. Table FAC_PRESTATIONS
            '------------------------
            Enqueue("EXEC sp_rename N'[dbo].[FAC_PRESTATIONS].[CanFlagPasseports]', N'IsIpgCpbBovins', 'COLUMN'")
            ' sp_rename above keeps the values already stored, now under the name IsIpgCpbBovins,
            ' while IsIpgOvins is a new bit column. This call passes the text "0" for it, in the
            ' same argument slot where the 71-to-72 updater passes "-1" for an int column.
            EnqueueCreateColumn("dbo", "FAC_PRESTATIONS", "IsIpgOvins", "bit", True, False, "0")

            ' Dispatches on @MODE. 'I' inserts a row and returns its identity through
            ' @IdPrestation via SCOPE_IDENTITY(), which ignores identities created by triggers.
            ' 'U' overwrites every listed column of the row matching @IdPrestation, 'D' deletes
            ' that row, and any other mode does nothing. Neither new parameter has a default, so
            ' every caller must now pass @IsIpgCpbBovins and @IsIpgOvins. An update overwrites
            ' both stored flags with whatever the caller sends.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_PRESTATIONS" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdPrestation int OUTPUT," & Environment.NewLine &
                "       @CodePrestation varchar(10)," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @CdCategorie varchar(5)," & Environment.NewLine &
                "       @LibPrestation varchar(100)," & Environment.NewLine &
                "       @LibForPrint varchar(100)," & Environment.NewLine &
                "       @CdInterlocuteur67 varchar(10)," & Environment.NewLine &
                "       @CdInterlocuteur68 varchar(10)," & Environment.NewLine &
                "       @DtDebValidite datetime," & Environment.NewLine &
                "       @DtFinValidite datetime," & Environment.NewLine &
                "       @TypeSpecial varchar(4)," & Environment.NewLine &
                "       @TauxRemisePrelAuto decimal(5,2)," & Environment.NewLine &
                "       @IsIpgCpbBovins bit," & Environment.NewLine &
                "       @IsIpgOvins bit" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine &
                "            INSERT INTO dbo.FAC_PRESTATIONS" & Environment.NewLine &
                "                   (CodePrestation," & Environment.NewLine &
                "                    CdOrganisme," & Environment.NewLine &
                "                    CdCategorie," & Environment.NewLine &
                "                    LibPrestation," & Environment.NewLine &
                "                    LibForPrint," & Environment.NewLine &
                "                    CdInterlocuteur67," & Environment.NewLine &
                "                    CdInterlocuteur68," & Environment.NewLine &
                "                    DtDebValidite," & Environment.NewLine &
                "                    DtFinValidite," & Environment.NewLine &
                "                    TypeSpecial," & Environment.NewLine &
                "                    TauxRemisePrelAuto," & Environment.NewLine &
                "                    IsIpgCpbBovins," & Environment.NewLine &
                "                    IsIpgOvins)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@CodePrestation," & Environment.NewLine &
                "                    @CdOrganisme," & Environment.NewLine &
                "                    @CdCategorie," & Environment.NewLine &
                "                    @LibPrestation," & Environment.NewLine &
                "                    @LibForPrint," & Environment.NewLine &
                "                    @CdInterlocuteur67," & Environment.NewLine &
                "                    @CdInterlocuteur68," & Environment.NewLine &
                "                    @DtDebValidite," & Environment.NewLine &
                "                    @DtFinValidite," & Environment.NewLine &
                "                    @TypeSpecial," & Environment.NewLine &
                "                    @TauxRemisePrelAuto," & Environment.NewLine &
                "                    @IsIpgCpbBovins," & Environment.NewLine &
                "                    @IsIpgOvins);" & Environment.NewLine &
                "            SET @IdPrestation = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_PRESTATIONS" & Environment.NewLine &
                "            SET CodePrestation=@CodePrestation," & Environment.NewLine &
                "                CdOrganisme=@CdOrganisme," & Environment.NewLine &
                "                CdCategorie=@CdCategorie," & Environment.NewLine &
                "                LibPrestation=@LibPrestation," & Environment.NewLine &
                "                LibForPrint=@LibForPrint," & Environment.NewLine &
                "                CdInterlocuteur67=@CdInterlocuteur67," & Environment.NewLine &
                "                CdInterlocuteur68=@CdInterlocuteur68," & Environment.NewLine &
                "                DtDebValidite=@DtDebValidite," & Environment.NewLine &
                "                DtFinValidite=@DtFinValidite," & Environment.NewLine &
                "                TypeSpecial=@TypeSpecial," & Environment.NewLine &
                "                TauxRemisePrelAuto=@TauxRemisePrelAuto," & Environment.NewLine &
                "                IsIpgCpbBovins=@IsIpgCpbBovins," & Environment.NewLine &
                "                IsIpgOvins=@IsIpgOvins" & Environment.NewLine &
                "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                "            WHERE (IdPrestation=@IdPrestation);" & Environment.NewLine & Environment.NewLine &
                "END")

            '2. Table FAC_CDE_LOTCOMMANDES
            '-----------------------------
            EnqueueDropIndex("dbo.FAC_CDE_LOTCOMMANDES", "FAC_CDE_LOTCOMMANDES_idx2", True)

            ' Redefines RefExterne as varchar(30) and spells out NULL, because ALTER COLUMN
            ' otherwise applies the session's default nullability. It sits between dropping
            ' FAC_CDE_LOTCOMMANDES_idx2 and recreating it, so the column is not indexed while its
            ' definition changes.
            Enqueue("ALTER TABLE dbo.FAC_CDE_LOTCOMMANDES ALTER COLUMN RefExterne varchar(30) NULL;")
            ' Rebuilds the index under its previous name, on RefExterne alone and on SQL Server's
            ' PRIMARY filegroup, so lookups by RefExterne are indexed again once the column has
            ' its new definition.
            EnqueueCreateIndex("dbo.FAC_CDE_LOTCOMMANDES", "FAC_CDE_LOTCOMMANDES_idx2", "RefExterne", "PRIMARY")

            ' @RefExterne now matches the varchar(30) column, since SQL Server silently cuts a
            ' longer value passed to a shorter varchar parameter. On insert, NumLot is not taken
            ' from the caller. It is the highest NumLot for the same Annee and CdOrganisme plus
            ' one, starting at 1 when none exists, so an organisme holding lots 1, 2 and 5 for an
            ' Annee gets 6. @NextNum is smallint, so existing numbers must stay within its range.
            ' Update leaves NumLot unchanged even when Annee or CdOrganisme change.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdLotCommande int OUTPUT," & Environment.NewLine &
                "       @CdOrganisme char(5)," & Environment.NewLine &
                "       @Annee char(2)," & Environment.NewLine &
                "       @CdCategoriePrestation varchar(5)," & Environment.NewLine &
                "       @DtCreation datetime," & Environment.NewLine &
                "       @RefExterne varchar(30)," & Environment.NewLine &
                "       @Commentaire varchar(255)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            BEGIN" & Environment.NewLine & Environment.NewLine &
                "     " & vbTab & vbTab & "DECLARE @NextNum smallint;" & Environment.NewLine &
                "     " & vbTab & vbTab & "SELECT @NextNum =(SELECT Max(NumLot)" & Environment.NewLine &
                "     " & vbTab & "        " & vbTab & "   " & vbTab & vbTab & "  FROM dbo.FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                "     " & vbTab & vbTab & vbTab & "              WHERE ((Annee=@Annee) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine &
                "               " & vbTab & "             )" & Environment.NewLine &
                "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine & Environment.NewLine &
                "            INSERT INTO dbo.FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                "                   (CdOrganisme," & Environment.NewLine &
                "                    Annee," & Environment.NewLine &
                "                    NumLot," & Environment.NewLine &
                "                    CdCategoriePrestation," & Environment.NewLine &
                "                    DtCreation," & Environment.NewLine &
                "                    RefExterne," & Environment.NewLine &
                "                    Commentaire)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@CdOrganisme," & Environment.NewLine &
                "                    @Annee," & Environment.NewLine &
                "                    @NextNum + 1," & Environment.NewLine &
                "                    @CdCategoriePrestation," & Environment.NewLine &
                "                    @DtCreation," & Environment.NewLine &
                "                    @RefExterne," & Environment.NewLine &
                "                    @Commentaire);" & Environment.NewLine &
                "            SET @IdLotCommande = SCOPE_IDENTITY();" & Environment.NewLine &
                "            END" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE dbo.FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                "                Annee=@Annee," & Environment.NewLine &
                "                CdCategoriePrestation=@CdCategoriePrestation," & Environment.NewLine &
                "                DtCreation=@DtCreation," & Environment.NewLine &
                "                RefExterne=@RefExterne," & Environment.NewLine &
                "                Commentaire=@Commentaire" & Environment.NewLine &
                "            WHERE IdLotCommande=@IdLotCommande;" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM dbo.FAC_CDE_LOTCOMMANDES" & Environment.NewLine &
                "            WHERE IdLotCommande = @IdLotCommande;" & Environment.NewLine & Environment.NewLine &
                "END")

        End Sub

    End Class

End Namespace
