' Brings the ede database schema from version 57 to 58. It rebuilds the MAELCA list in
' ref.REF_DIVERS, redefines the lookup of an event's animals, adds the DtEnvoiCatalogue column to
' ede.MANELV_GROUPE and extends the group write procedure to carry that column. The constructor
' hands the base updater a data worker, a checker and the two version numbers. FillSqlCommands
' then queues the statements through inherited Enqueue helpers in the order written. That order
' matters, because the column must exist before the procedure that names it is altered.
Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0057To0058Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Constructor"

        Public Sub New()
            ' The last two arguments, 57 and 58, are the version pair this class steps between;
            ' the worker and checker are the same kinds the other updaters here pass.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 57, 58)
        End Sub

#End Region

#Region "Private Methods"

        Protected Overrides Sub FillSqlCommands()


            ' Clearing every MAELCA row before the inserts leaves exactly the nine rows below,
            ' whatever the list held before, so running these statements again does not duplicate
            ' entries.
            Me.Enqueue("DELETE FROM ref.REF_DIVERS WHERE CodeRef='MAELCA';")
            ' The '--' row with Ordre 0 is the catch-all '[Toutes catégories]' entry; read in
            ' Ordre order it comes ahead of the eight real categories numbered 1 to 8.
            Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','--','[Toutes catégories]',0);")
            Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','IN','Indéterminé',1);")
            Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','GL','Génisse laitière',2);")
            Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VL','Vache laitière',3);")
            Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','GA','Génisse allaitante',4);")
            Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VA','Vache allaitante',5);")
            Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','BP','Bovin en présentation',6);")
            Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','MA','Mâle',7);")
            Me.Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('MAELCA','VX','Veau',8);")

            ' Each optional filter has the form (flag=1 AND test) OR flag=0, so a flag of 0 makes
            ' its test always true. For example, @FilterRace=0, @FilterSection=1 and @CdSection=4
            ' return the event's animals in section 4, of any breed. Setting both @FilterSection
            ' and @FilterNotSection to 1 returns nothing, because CdSection cannot equal a value
            ' and be NULL at once. Unsectioned animals are only reachable through
            ' @FilterNotSection, since CdSection=@CdSection is never true for NULL.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_getcol_MANELV_BOVINS_EventGroupeSection" & Environment.NewLine &
                               "       @CdEvenement int," & Environment.NewLine &
                               "       @FilterRace bit, @RaceSujet char(2)," & Environment.NewLine &
                               "       @FilterSection bit, @CdSection int," & Environment.NewLine &
                               "       @FilterNotSection bit" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               "     SELECT *" & Environment.NewLine &
                               "     FROM ede.MANELV_BOVINS" & Environment.NewLine &
                               "     WHERE ((CdEvenement=@CdEvenement)" & Environment.NewLine &
                               "        AND (((@FilterRace=1) AND (RaceSujet=@RaceSujet)) OR (@FilterRace=0))" & Environment.NewLine &
                               "        AND (((@FilterSection=1) AND (CdSection=@CdSection)) OR (@FilterSection=0))" & Environment.NewLine &
                               "        AND (((@FilterNotSection=1) AND (CdSection IS NULL)) OR (@FilterNotSection=0))" & Environment.NewLine &
                               "           )" & Environment.NewLine &
                               "     ORDER BY RaceSujet ASC, NumOrdre ASC;" & Environment.NewLine &
                               "END")


            ' Queued before Action_MANELV_GROUPE is altered, because SQL Server rejects a
            ' procedure that names a column missing from an existing table; swapping these two
            ' steps would make the update fail.
            Me.EnqueueCreateColumn("ede", "MANELV_GROUPE", "DtEnvoiCatalogue", "datetime", True)

            ' @MODE picks the action: 'I' inserts a row and returns the new key in @IdGroupe
            ' through SCOPE_IDENTITY, 'U' overwrites every column of the row matching @IdGroupe,
            ' and 'D' deletes that row. Any other value does nothing. @DtEnvoiCatalogue has no
            ' default, so every caller must now pass it, even for deletes, where it is unused.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.Action_MANELV_GROUPE" & Environment.NewLine &
                               "       @MODE char(1)," & Environment.NewLine &
                               "       @IdGroupe int OUTPUT," & Environment.NewLine &
                               "       @CdEvenement int," & Environment.NewLine &
                               "       @Race char(2)," & Environment.NewLine &
                               "       @Ordre int," & Environment.NewLine &
                               "       @TitreGroupe varchar(30)," & Environment.NewLine &
                               "       @DtEnvoiCatalogue datetime" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "BEGIN" & Environment.NewLine &
                               Environment.NewLine &
                               "     IF (@MODE='I')" & Environment.NewLine &
                               "     BEGIN" & Environment.NewLine &
                               "       INSERT INTO ede.MANELV_GROUPE" & Environment.NewLine &
                               "       	 (CdEvenement," & Environment.NewLine &
                               "          Race," & Environment.NewLine &
                               "          Ordre," & Environment.NewLine &
                               "          TitreGroupe," & Environment.NewLine &
                               "          DtEnvoiCatalogue)" & Environment.NewLine &
                               "       VALUES" & Environment.NewLine &
                               "         (@CdEvenement," & Environment.NewLine &
                               "          @Race," & Environment.NewLine &
                               "          @Ordre," & Environment.NewLine &
                               "          @TitreGroupe," & Environment.NewLine &
                               "          @DtEnvoiCatalogue);" & Environment.NewLine &
                               "       SET @IdGroupe = SCOPE_IDENTITY();" & Environment.NewLine &
                               "     END" & Environment.NewLine &
                               Environment.NewLine &
                               "     IF (@MODE='U')" & Environment.NewLine &
                               "       UPDATE ede.MANELV_GROUPE" & Environment.NewLine &
                               "       SET CdEvenement=@CdEvenement," & Environment.NewLine &
                               "           Race=@Race," & Environment.NewLine &
                               "           Ordre=@Ordre," & Environment.NewLine &
                               "           TitreGroupe=@TitreGroupe," & Environment.NewLine &
                               "           DtEnvoiCatalogue=@DtEnvoiCatalogue" & Environment.NewLine &
                               "       WHERE IdGroupe=@IdGroupe;" & Environment.NewLine &
                               Environment.NewLine &
                               "     IF (@MODE='D')" & Environment.NewLine &
                               "       DELETE FROM ede.MANELV_GROUPE" & Environment.NewLine &
                               "       WHERE IdGroupe=@IdGroupe;" & Environment.NewLine &
                               Environment.NewLine &
                               "END")

        End Sub

#End Region

    End Class

End Namespace
