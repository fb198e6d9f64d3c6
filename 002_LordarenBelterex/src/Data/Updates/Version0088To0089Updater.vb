Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    ''' <summary>
    ''' Upgrade step 88 to 89: adds a count of COMOC rows by product, period and department.
    ''' </summary>
    Friend NotInheritable Class Version0088To0089Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' 88 and 89 are the versions before and after this step, in the same order as in the
            ' class name.
            MyBase.New(BelterexDataWorker.NewInstance, _
                       New BelterexDataChecker, 88, 89)
        End Sub


        Protected Overrides Sub FillSqlCommands()

            '  Creation de la proc sp_getcount_COMOC_ProduitPeriode
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_getcount_COMOC_ProduitPeriode" & Environment.NewLine & _
                            "       @LibPdt varchar(50)," & Environment.NewLine & _
                            "       @DtDeb datetime," & Environment.NewLine & _
                            "       @DtFin datetime," & Environment.NewLine & _
                            "       @Departement char(2)" & Environment.NewLine & _
                            "AS" & Environment.NewLine & _
                            "BEGIN" & Environment.NewLine & _
                            "  SELECT Count(*) FROM belterex.COMOC" & Environment.NewLine & _
                            "  WHERE ((LibPdt=@LibPdt)" & Environment.NewLine & _
                            "     AND (TDValid BETWEEN @DtDeb AND @DtFin)" & Environment.NewLine & _
                            "     AND (LEFT(Cheptel, 2)=@Departement))" & Environment.NewLine & _
                            "END")


        End Sub

    End Class
End Namespace
