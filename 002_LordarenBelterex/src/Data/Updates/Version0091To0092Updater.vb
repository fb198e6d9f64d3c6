' Adds an AdrSpec column to belterex.ADR (bit) and to icmiroir.V_ADR (char(1)), both with "0"
' passed as the last argument. It then rewrites belterex.sp_SPTBCH_V_ADR so that callers pass
' AdrSpec and the procedure stores it. The constructor registers the 91 → 92 step, and
' FillSqlCommands enqueues the columns before the procedure that writes to them.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0091To0092Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(
                BelterexDataWorker.NewInstance(),
                New BelterexDataChecker(),
                91, 92)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' The column in belterex.ADR must exist before the ALTER PROCEDURE below is enqueued,
            ' because that procedure's INSERT names AdrSpec.
            Me.EnqueueCreateColumn("belterex", "ADR", "AdrSpec", "bit", True, False, "0")
            Me.EnqueueCreateColumn("icmiroir", "V_ADR", "AdrSpec", "char(1)", True, False, "0")

            ' @AdrSpec is char(1) but the target column is bit, so SQL Server converts it: '0'
            ' becomes 0, any other digit becomes 1, and a non-numeric character raises a
            ' conversion error. @TDFin is parsed with style 102, which is the yyyy.mm.dd layout
            ' and fits the 10 characters of the parameter. Departement is not a parameter; it is
            ' the first two characters of @Cheptel.
            Me.EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPTBCH_V_ADR" & Environment.NewLine &
                "       @CpCheptel char(2)," & Environment.NewLine &
                "       @Cheptel char(8)," & Environment.NewLine &
                "       @Civil nvarchar(4)," & Environment.NewLine &
                "       @Nom nvarchar(30)," & Environment.NewLine &
                "       @Tel1 nvarchar(20)," & Environment.NewLine &
                "       @Tel2 nvarchar(20)," & Environment.NewLine &
                "       @Fax nvarchar(20)," & Environment.NewLine &
                "       @Adresse nvarchar(30)," & Environment.NewLine &
                "       @Adresse2 nvarchar(30)," & Environment.NewLine &
                "       @CPostal nvarchar(5)," & Environment.NewLine &
                "       @Commune nvarchar(30)," & Environment.NewLine &
                "       @TDFin nvarchar(10)," & Environment.NewLine &
                "       @AdrSpec char(1)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     INSERT INTO belterex.ADR" & Environment.NewLine &
                "         (CpCheptel," & Environment.NewLine &
                "          Cheptel," & Environment.NewLine &
                "          Civil," & Environment.NewLine &
                "          Nom," & Environment.NewLine &
                "          Tel1," & Environment.NewLine &
                "          Tel2," & Environment.NewLine &
                "          Fax," & Environment.NewLine &
                "          Adresse," & Environment.NewLine &
                "          Adresse2," & Environment.NewLine &
                "          CPostal," & Environment.NewLine &
                "          Commune," & Environment.NewLine &
                "          TDFin," & Environment.NewLine &
                "          Departement," & Environment.NewLine &
                "          AdrSpec)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "         (@CpCheptel," & Environment.NewLine &
                "          @Cheptel," & Environment.NewLine &
                "          @Civil," & Environment.NewLine &
                "          @Nom," & Environment.NewLine &
                "          @Tel1," & Environment.NewLine &
                "          @Tel2," & Environment.NewLine &
                "          @Fax," & Environment.NewLine &
                "          @Adresse," & Environment.NewLine &
                "          @Adresse2," & Environment.NewLine &
                "          @CPostal," & Environment.NewLine &
                "          @Commune," & Environment.NewLine &
                "          CONVERT(datetime, @TDFin, 102)," & Environment.NewLine &
                "          LEFT(@Cheptel,2)," & Environment.NewLine &
                "          @AdrSpec);" & Environment.NewLine &
                Environment.NewLine &
                "END")

        End Sub
    End Class
End Namespace
