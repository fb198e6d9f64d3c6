' Moves the database schema from version 81 to version 82 by queueing SQL commands for the base
' updater. The constructor hands the base class a data worker, a checker and the two version
' numbers. FillSqlCommands fills the queue by delegating to Maj_FG. Maj_FG rebuilds the primary
' key of FG_DERNIER_MOIS and replaces the FG stored procedures. Every drop is queued ahead of the
' matching create, so the queue order is the order the statements need.
Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0081To0082Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

#Region "Constructeur"
        Public Sub New()
            ' 81 and 82 are the source and target schema versions this updater covers.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 81, 82)
        End Sub
#End Region ' Constructeur

#Region "Remplir la liste des commmandes"
        Protected Overrides Sub FillSqlCommands()
            Maj_FG()
        End Sub
#End Region ' Remplir la liste des commmandes

#Region "Evolutions de la version 5.16"
        Private Sub Maj_FG()
            ' The old constraint is dropped first because the new key reuses the name
            ' FG_DERNIER_MOIS_pk. Afterwards the key is on (CpMere, NumMere), so the table can
            ' hold only one row per CpMere and NumMere pair.
            Me.Enqueue("ALTER TABLE belterex.FG_DERNIER_MOIS DROP CONSTRAINT FG_DERNIER_MOIS_pk;")
            Me.EnqueueCreatePrimaryKey("belterex.FG_DERNIER_MOIS", "FG_DERNIER_MOIS_pk", "CpMere, NumMere", "BELTEREX")
            ' All four procedures are dropped before any create, since CREATE PROCEDURE fails
            ' while a procedure of that name still exists. sp_get_FG_DERNIER_MOIS_DerniereFg is
            ' dropped here and is not recreated below.
            Me.EnqueueDropProcedure("belterex.sp_get_FG_DERNIER_MOIS_DerniereFg", True)
            Me.EnqueueDropProcedure("belterex.sp_get_FG", True)
            Me.EnqueueDropProcedure("belterex.sp_getcol_FG", True)
            Me.EnqueueDropProcedure("belterex.sp_get_FG_DERNIER_MOIS", True)
            ' Returns the FG rows matching one CpMere, one NumMere and an exact DtFinGestation
            ' value.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_FG" & System.Environment.NewLine &
                               "       @CpMere char(2)," & System.Environment.NewLine &
                               "       @NumMere varchar(12)," & System.Environment.NewLine &
                               "       @DtFinGestation datetime" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "  SELECT *" & System.Environment.NewLine &
                               "  FROM belterex.FG" & System.Environment.NewLine &
                               "  WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere) AND (DtFinGestation=@DtFinGestation))" & System.Environment.NewLine &
                               "END")
            ' Returns every FG row for a CpMere and NumMere, ordered from the earliest
            ' DtFinGestation to the latest.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcol_FG" & System.Environment.NewLine &
                               "       @CpMere char(2)," & System.Environment.NewLine &
                               "       @NumMere varchar(12)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "  SELECT *" & System.Environment.NewLine &
                               "  FROM belterex.FG" & System.Environment.NewLine &
                               "  WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere))" & System.Environment.NewLine &
                               "  ORDER BY DtFinGestation ASC" & System.Environment.NewLine &
                               "END")
            ' With the new primary key, this yields at most one row for a given CpMere and
            ' NumMere.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_FG_DERNIER_MOIS" & System.Environment.NewLine &
                               "       @CpMere char(2)," & System.Environment.NewLine &
                               "       @NumMere varchar(12)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "  SELECT *" & System.Environment.NewLine &
                               "  FROM belterex.FG_DERNIER_MOIS" & System.Environment.NewLine &
                               "  WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere))" & System.Environment.NewLine &
                               "END")
        End Sub
#End Region ' Evolutions de la version 5.16

    End Class
End Namespace
