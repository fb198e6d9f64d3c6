' Adds a TimeOut column to progs.MAJIC_INSTRUCTIONSQL and redefines the table's action procedure
' so that its inserts and updates write that column. FillSqlCommands queues the column before the
' procedure. The order matters because the ALTER PROCEDURE names TimeOut in its INSERT and UPDATE,
' and SQL Server rejects a reference to a column the existing table does not yet have.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Friend and NotInheritable, so it is usable only inside this assembly and cannot be
    ''' subclassed.
    ''' </summary>
    Friend NotInheritable Class Version0069To0070Updater
        Inherits BaseSqlServerUpdater

#Region "Constructors"

        Public Sub New()
            ' The pair 69, 70 must stay in step with Version0070To0071Updater, which starts at 70,
            ' so the steps follow one another without a gap.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 69, 70)
        End Sub

#End Region

#Region "BaseSqlServerUpdater implementation"

        ''' <summary>
        ''' Modification de la procédure progs.Action_MAJIC_INSTRUCTIONSQL : 
        ''' ajout du nouveau champ TimeOut.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' decimal(2, 0) holds whole numbers from -99 to 99 and matches the @TimeOut parameter
            ' queued next. A caller value such as 120 therefore fails with an overflow error
            ' instead of being stored.
            EnqueueCreateColumn("progs", "MAJIC_INSTRUCTIONSQL", "TimeOut", "decimal(2, 0)", True, False, "6")
            EnqueueWithInfo("ALTER PROCEDURE progs.Action_MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @IdInstructionSql int OUTPUT," & Environment.NewLine &
                "       @CdTable int," & Environment.NewLine &
                "       @CdConnexion int," & Environment.NewLine &
                "       @SqlText varchar(1000)," & Environment.NewLine &
                "       @Ordre int," & Environment.NewLine &
                "       @AvecDepartement bit," & Environment.NewLine &
                "       @Departement tinyint," & Environment.NewLine &
                "       @DtMaj datetime," & Environment.NewLine &
                "       @NbEnr int," & Environment.NewLine &
                "       @TpsExec bigint," & Environment.NewLine &
                "       @TimeOut decimal(2, 0)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "       IF (@MODE='I')" & Environment.NewLine &
                "       BEGIN" & Environment.NewLine &
                "            INSERT INTO progs.MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
                "                   (CdTable," & Environment.NewLine &
                "                    CdConnexion," & Environment.NewLine &
                "                    SqlText," & Environment.NewLine &
                "                    Ordre," & Environment.NewLine &
                "                    AvecDepartement," & Environment.NewLine &
                "                    Departement," & Environment.NewLine &
                "                    DtMaj," & Environment.NewLine &
                "                    NbEnr," & Environment.NewLine &
                "                    TpsExec," & Environment.NewLine &
                "                    TimeOut)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@CdTable," & Environment.NewLine &
                "                    @CdConnexion," & Environment.NewLine &
                "                    @SqlText," & Environment.NewLine &
                "                    @Ordre," & Environment.NewLine &
                "                    @AvecDepartement," & Environment.NewLine &
                "                    @Departement," & Environment.NewLine &
                "                    @DtMaj," & Environment.NewLine &
                "                    @NbEnr," & Environment.NewLine &
                "                    @TpsExec," & Environment.NewLine &
                "                    @TimeOut);" & Environment.NewLine &
                "            SET @IdInstructionSql = SCOPE_IDENTITY();" & Environment.NewLine &
                "       END" & Environment.NewLine & Environment.NewLine &
                "       IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE progs.MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
                "            SET CdTable=@CdTable," & Environment.NewLine &
                "                CdConnexion=@CdConnexion," & Environment.NewLine &
                "                SqlText=@SqlText," & Environment.NewLine &
                "                Ordre=@Ordre," & Environment.NewLine &
                "                AvecDepartement=@AvecDepartement," & Environment.NewLine &
                "                Departement=@Departement," & Environment.NewLine &
                "                DtMaj=@DtMaj," & Environment.NewLine &
                "                NbEnr=@NbEnr," & Environment.NewLine &
                "                TpsExec=@TpsExec," & Environment.NewLine &
                "                TimeOut=@TimeOut" & Environment.NewLine &
                "            WHERE IdInstructionSql=@IdInstructionSql;" & Environment.NewLine & Environment.NewLine &
                "       IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM progs.MAJIC_INSTRUCTIONSQL" & Environment.NewLine &
                "            WHERE IdInstructionSql=@IdInstructionSql;" & Environment.NewLine & Environment.NewLine &
                "END")
        End Sub

#End Region

    End Class

End Namespace
