' Moves the muse database schema from version 135 to version 136 by queuing SQL text rather than
' running it directly. FillSqlCommands drives the work and queues commands in a fixed order.
' First, Create_VAP queues the new MS_VAP table and its three procedures. Next, Maj_PRD queues the
' removal of three columns from MS_PRD and a redefinition of sp_Sync_MS_PRD without them. Finally,
' the SUIVI_MAJ_MUSE rows for both tables are deleted. The three columns leaving MS_PRD reappear
' in MS_VAP with the same sizes, so these values move into a table of their own.
Imports Lordaren.InterServices.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Sealed and Friend, so only this assembly can create it, and the inherited queueing behavior
    ''' cannot be changed further.
    ''' </summary>
    Friend NotInheritable Class Version0135To0136Updater
        Inherits BaseSqlServerUpdater

        '------------------------------------------------------------
        Public Sub New()
            ' Passes a fresh worker, a fresh checker and the version pair 135 and 136 to the base,
            ' matching the step named by the class.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 135, 136)
        End Sub

        '------------------------------------------------------------
        Protected Overrides Sub FillSqlCommands()
            ' MS_VAP and its procedures are queued ahead of the MS_PRD changes, so the new home
            ' for SEANAL, PRANAL and DEANAL comes before the statements that drop those columns
            ' from MS_PRD.
            Create_VAP()
            ' Both helpers only add to the queue, so calling them in a different order only
            ' changes the order of the queued statements.
            Maj_PRD()

            ' Queued after every schema statement, so these tracking rows are removed only once
            ' both tables have their new shape; rows for any other TableName are left alone.
            Me.Enqueue("DELETE FROM muse.SUIVI_MAJ_MUSE WHERE TableName='MS_PRD';")
            Me.Enqueue("DELETE FROM muse.SUIVI_MAJ_MUSE WHERE TableName='MS_VAP';")
        End Sub

        '------------------------------------------------------------
        Private Sub Create_VAP()
            ' The primary key spans four columns, so one product (CdComptabilite, COETAB, COPROD)
            ' can hold many rows, one per SEANAL value. Only PRANAL and DEANAL may be null.
            ' Because IGNORE_DUP_KEY is OFF, inserting an existing key raises an error instead of
            ' being silently skipped. The French_CI_AS collation is case-insensitive, so SEANAL
            ' values 'abc' and 'ABC' under the same product count as the same key.
            Me.EnqueueWithInfo("CREATE TABLE muse.MS_VAP (" & Environment.NewLine &
                "  CdComptabilite char(3) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  COETAB varchar(5) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  COPROD varchar(15) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  SEANAL varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  PRANAL varchar(8) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  DEANAL varchar(8) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  CONSTRAINT MS_VAP_pk PRIMARY KEY CLUSTERED (CdComptabilite, COETAB, COPROD, SEANAL)" & Environment.NewLine &
                "    WITH (" & Environment.NewLine &
                "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                ")" & Environment.NewLine &
                "ON [PRIMARY]")

            ' Filters on all four key columns, so the result is either one row or none. The
            ' parameter @CdComptabilite is varchar(3) while the column is char(3); trailing spaces
            ' are ignored when comparing, so 'AB' matches a stored 'AB '.
            Me.EnqueueWithInfo("CREATE PROCEDURE muse.sp_get_MS_VAP_Pk" & Environment.NewLine &
                "       @CdComptabilite varchar(3)," & Environment.NewLine &
                "       @COETAB varchar(5)," & Environment.NewLine &
                "       @COPROD varchar(15)," & Environment.NewLine &
                "       @SEANAL varchar(12)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT * FROM muse.MS_VAP" & Environment.NewLine &
                "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (COPROD=@COPROD) AND (SEANAL=@SEANAL));" & Environment.NewLine &
                "END")

            ' Leaves SEANAL out of the filter, so it returns every MS_VAP row for one product:
            ' zero, one or many.
            Me.EnqueueWithInfo("CREATE PROCEDURE muse.sp_getcol_MS_VAP_Produit" & Environment.NewLine &
                "       @CdComptabilite varchar(3)," & Environment.NewLine &
                "       @COETAB varchar(5)," & Environment.NewLine &
                "       @COPROD varchar(15)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     SELECT * FROM muse.MS_VAP" & Environment.NewLine &
                "     WHERE ((CdComptabilite=@CdComptabilite) AND (COETAB=@COETAB) AND (COPROD=@COPROD));" & Environment.NewLine &
                "END")

            ' Does a plain INSERT with no existence check and no UPDATE branch, so syncing a key
            ' that already exists ends in a primary key violation rather than overwriting the row.
            ' PRANAL and DEANAL may be passed as NULL because their columns allow it.
            Me.EnqueueWithInfo("CREATE PROCEDURE muse.sp_Sync_MS_VAP" & Environment.NewLine &
                "    @CdComptabilite varchar(3)," & Environment.NewLine &
                "    @COETAB varchar(5)," & Environment.NewLine &
                "    @COPROD varchar(15)," & Environment.NewLine &
                "    @SEANAL varchar(12)," & Environment.NewLine &
                "    @PRANAL varchar(8)," & Environment.NewLine &
                "    @DEANAL varchar(8)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                Environment.NewLine &
                vbTab & "INSERT INTO muse.MS_VAP" & Environment.NewLine &
                "    " & vbTab & "(CdComptabilite," & Environment.NewLine &
                "         COETAB," & Environment.NewLine &
                "         COPROD," & Environment.NewLine &
                "         SEANAL," & Environment.NewLine &
                "         PRANAL," & Environment.NewLine &
                "         DEANAL)" & Environment.NewLine &
                vbTab & "VALUES" & Environment.NewLine &
                "    " & vbTab & "(@CdComptabilite," & Environment.NewLine &
                "         @COETAB," & Environment.NewLine &
                "         @COPROD," & Environment.NewLine &
                "         @SEANAL," & Environment.NewLine &
                "         @PRANAL," & Environment.NewLine &
                "         @DEANAL);" & Environment.NewLine &
                Environment.NewLine &
                "END")

        End Sub


        '------------------------------------------------------------
        Private Sub Maj_PRD()
            ' Drops the three columns that MS_VAP now holds. The meaning of the final False
            ' argument depends on EnqueueDropColumn and is not shown here.
            Me.EnqueueDropColumn("muse", "MS_PRD", "SEANAL", False)
            Me.EnqueueDropColumn("muse", "MS_PRD", "PRANAL", False)
            Me.EnqueueDropColumn("muse", "MS_PRD", "DEANAL", False)

            ' Redefines the MS_PRD insert so it no longer names SEANAL, PRANAL or DEANAL, which
            ' keeps it consistent with the dropped columns. SQL Server rejects unknown named
            ' parameters, so any caller still passing @SEANAL, @PRANAL or @DEANAL will fail. There
            ' are 34 parameters, 34 target columns and 34 values, and VALUES maps to the column
            ' list by position. Adding or removing a field therefore means editing all three lists
            ' in the same place. For example, @DECOUR is fourth in each list and lands in DECOUR.
            Me.EnqueueWithInfo("ALTER PROCEDURE muse.sp_Sync_MS_PRD" & Environment.NewLine &
                "    @CdComptabilite varchar(3)," & Environment.NewLine &
                "    @COETAB varchar(5)," & Environment.NewLine &
                "    @COPROD varchar(15)," & Environment.NewLine &
                "    @DECOUR varchar(30)," & Environment.NewLine &
                "    @DELON1 varchar(50)," & Environment.NewLine &
                "    @DELON2 varchar(50)," & Environment.NewLine &
                "    @DELON3 varchar(50)," & Environment.NewLine &
                "    @TYPROD varchar(1)," & Environment.NewLine &
                "    @FASTAT varchar(4)," & Environment.NewLine &
                "    @FATARI varchar(4)," & Environment.NewLine &
                "    @COIMP varchar(2)," & Environment.NewLine &
                "    @GESTOC varchar(1)," & Environment.NewLine &
                "    @REMISA varchar(1)," & Environment.NewLine &
                "    @UNVENT varchar(4)," & Environment.NewLine &
                "    @DADEVE int," & Environment.NewLine &
                "    @PUDEVE decimal(12, 3)," & Environment.NewLine &
                "    @DALIUT int," & Environment.NewLine &
                "    @TA1MHT decimal(12, 3)," & Environment.NewLine &
                "    @TA1MTT decimal(12, 3)," & Environment.NewLine &
                "    @TA1DAD int," & Environment.NewLine &
                "    @TA2MHT decimal(12, 3)," & Environment.NewLine &
                "    @TA2MTT decimal(12, 3)," & Environment.NewLine &
                "    @TA2DAD int," & Environment.NewLine &
                "    @TA3MHT decimal(12, 3)," & Environment.NewLine &
                "    @TA3MTT decimal(12, 3)," & Environment.NewLine &
                "    @TA3DAD int," & Environment.NewLine &
                "    @NOIMPU int," & Environment.NewLine &
                "    @EXDEVA int," & Environment.NewLine &
                "    @EXFIVA int," & Environment.NewLine &
                "    @IMPLGA int," & Environment.NewLine &
                "    @COVALG varchar(1)," & Environment.NewLine &
                "    @PRPECU varchar(1)," & Environment.NewLine &
                "    @COSETV varchar(2)," & Environment.NewLine &
                "    @ANCOPM varchar(15)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                Environment.NewLine &
                vbTab & "INSERT INTO muse.MS_PRD" & Environment.NewLine &
                "    " & vbTab & "(CdComptabilite," & Environment.NewLine &
                "         COETAB," & Environment.NewLine &
                "         COPROD," & Environment.NewLine &
                "         DECOUR," & Environment.NewLine &
                "         DELON1," & Environment.NewLine &
                "         DELON2," & Environment.NewLine &
                "         DELON3," & Environment.NewLine &
                "         TYPROD," & Environment.NewLine &
                "         FASTAT," & Environment.NewLine &
                "         FATARI," & Environment.NewLine &
                "         COIMP," & Environment.NewLine &
                "         GESTOC," & Environment.NewLine &
                "         REMISA," & Environment.NewLine &
                "         UNVENT," & Environment.NewLine &
                "         DADEVE," & Environment.NewLine &
                "         PUDEVE," & Environment.NewLine &
                "         DALIUT," & Environment.NewLine &
                "         TA1MHT," & Environment.NewLine &
                "         TA1MTT," & Environment.NewLine &
                "         TA1DAD," & Environment.NewLine &
                "         TA2MHT," & Environment.NewLine &
                "         TA2MTT," & Environment.NewLine &
                "         TA2DAD," & Environment.NewLine &
                "         TA3MHT," & Environment.NewLine &
                "         TA3MTT," & Environment.NewLine &
                "         TA3DAD," & Environment.NewLine &
                "         NOIMPU," & Environment.NewLine &
                "         EXDEVA," & Environment.NewLine &
                "         EXFIVA," & Environment.NewLine &
                "         IMPLGA," & Environment.NewLine &
                "         COVALG," & Environment.NewLine &
                "         PRPECU," & Environment.NewLine &
                "         COSETV," & Environment.NewLine &
                "         ANCOPM)" & Environment.NewLine &
                vbTab & "VALUES" & Environment.NewLine &
                "    " & vbTab & "(@CdComptabilite," & Environment.NewLine &
                "         @COETAB," & Environment.NewLine &
                "         @COPROD," & Environment.NewLine &
                "         @DECOUR," & Environment.NewLine &
                "         @DELON1," & Environment.NewLine &
                "         @DELON2," & Environment.NewLine &
                "         @DELON3," & Environment.NewLine &
                "         @TYPROD," & Environment.NewLine &
                "         @FASTAT," & Environment.NewLine &
                "         @FATARI," & Environment.NewLine &
                "         @COIMP," & Environment.NewLine &
                "         @GESTOC," & Environment.NewLine &
                "         @REMISA," & Environment.NewLine &
                "         @UNVENT," & Environment.NewLine &
                "         @DADEVE," & Environment.NewLine &
                "         @PUDEVE," & Environment.NewLine &
                "         @DALIUT," & Environment.NewLine &
                "         @TA1MHT," & Environment.NewLine &
                "         @TA1MTT," & Environment.NewLine &
                "         @TA1DAD," & Environment.NewLine &
                "         @TA2MHT," & Environment.NewLine &
                "         @TA2MTT," & Environment.NewLine &
                "         @TA2DAD," & Environment.NewLine &
                "         @TA3MHT," & Environment.NewLine &
                "         @TA3MTT," & Environment.NewLine &
                "         @TA3DAD," & Environment.NewLine &
                "         @NOIMPU," & Environment.NewLine &
                "         @EXDEVA," & Environment.NewLine &
                "         @EXFIVA," & Environment.NewLine &
                "         @IMPLGA," & Environment.NewLine &
                "         @COVALG," & Environment.NewLine &
                "         @PRPECU," & Environment.NewLine &
                "         @COSETV," & Environment.NewLine &
                "         @ANCOPM);" & Environment.NewLine &
                Environment.NewLine &
                "END")

        End Sub

    End Class

End Namespace
