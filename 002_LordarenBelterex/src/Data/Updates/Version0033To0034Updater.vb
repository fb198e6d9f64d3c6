' Queues three column drops on belterex.LCM, then a new body for sp_SPTBCH_V_LCM whose INSERT
' names only six columns. None of those six is NbPreta, TypPinc or TypPoin, so the procedure no
' longer refers to the dropped columns.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.Core
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  Friend NotInheritable Class Version0033To0034Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
      ' Hands the base updater a worker from BelterexDataWorker.NewInstance, a fresh
      ' BelterexDataChecker and the numbers 33 and 34, which match the class name.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 33, 34)
    End Sub

    Protected Overrides Sub FillSqlCommands()

      ' Each column is dropped in its own statement, queued ahead of the procedure change. SQL
      ' Server refuses a drop while an index, constraint or schema-bound view still depends on
      ' that column.
      Enqueue("ALTER TABLE belterex.LCM DROP COLUMN NbPreta;")
      Enqueue("ALTER TABLE belterex.LCM DROP COLUMN TypPinc;")
      Enqueue("ALTER TABLE belterex.LCM DROP COLUMN TypPoin;")
      ' ALTER PROCEDURE needs the procedure to exist already. Any LCM column left out of the
      ' INSERT receives its default or NULL, and the insert fails if the column allows neither.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_LCM" & Environment.NewLine &
                      "       @NuDebTran varchar(12)," & Environment.NewLine &
                      "       @NuFinTran varchar(12)," & Environment.NewLine &
                      "       @NbCom int," & Environment.NewLine &
                      "       @TypLigCom char(1)," & Environment.NewLine &
                      "       @NuCom int," & Environment.NewLine &
                      "       @Departement varchar(2)" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "     INSERT INTO belterex.LCM" & Environment.NewLine &
                      "         (NuDebTran," & Environment.NewLine &
                      "          NuFinTran," & Environment.NewLine &
                      "          NbCom," & Environment.NewLine &
                      "          TypLigCom," & Environment.NewLine &
                      "          NuCom," & Environment.NewLine &
                      "          Departement)" & Environment.NewLine &
                      "     VALUES" & Environment.NewLine &
                      "         (@NuDebTran," & Environment.NewLine &
                      "          @NuFinTran," & Environment.NewLine &
                      "          @NbCom," & Environment.NewLine &
                      "          @TypLigCom," & Environment.NewLine &
                      "          @NuCom," & Environment.NewLine &
                      "          @Departement)" & Environment.NewLine &
                      "END")

    End Sub

  End Class

End Namespace
