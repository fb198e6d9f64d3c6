' Moves the schema from version 99 to 100 by redefining the four stored procedures that read
' belterex.V_RECENSEMENT_OC. Each one filters on @CpCheptel char(2) and @Cheptel char(8). They
' return, respectively, every row for that pair, its earliest row, its latest row up to a limit,
' or the row for one exact AnneeBDNI.
Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  Friend NotInheritable Class Version0099To0100Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
      MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 99, 100)
    End Sub

    Protected Overrides Sub FillSqlCommands()

      ' Returns every row for the pair with the smallest AnneeBDNI first; because of SELECT *, the
      ' result columns follow the view's definition.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_V_RECENSEMENT_OC" & Environment.NewLine _
                  & "       @CpCheptel char(2)," & Environment.NewLine _
                  & "       @Cheptel char(8)" & Environment.NewLine _
                  & "AS" & Environment.NewLine _
                  & "BEGIN" & Environment.NewLine _
                  & "  SELECT * FROM belterex.V_RECENSEMENT_OC" & Environment.NewLine _
                  & "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel))" & Environment.NewLine _
                  & "  ORDER BY AnneeBDNI ASC;" & Environment.NewLine _
                  & "END")

      ' TOP(1) with ascending order keeps only the row with the smallest AnneeBDNI, or gives an
      ' empty result when the pair has no rows.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_V_RECENSEMENT_OC_MinAnnee" & Environment.NewLine _
                  & "       @CpCheptel char(2)," & Environment.NewLine _
                  & "       @Cheptel char(8)" & Environment.NewLine _
                  & "AS" & Environment.NewLine _
                  & "BEGIN" & Environment.NewLine _
                  & "  SELECT TOP(1) * FROM belterex.V_RECENSEMENT_OC" & Environment.NewLine _
                  & "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel))" & Environment.NewLine _
                  & "  ORDER BY AnneeBDNI ASC;" & Environment.NewLine _
                  & "END")

      ' The limit is inclusive: descending order with TOP(1) picks the latest AnneeBDNI not above
      ' @LimiteAnneeBDNI, and a limit below every year gives no row.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_V_RECENSEMENT_OC_MaxAnnee" & Environment.NewLine _
                  & "       @CpCheptel char(2)," & Environment.NewLine _
                  & "       @Cheptel char(8)," & Environment.NewLine _
                  & "       @LimiteAnneeBDNI CHAR(4)" & Environment.NewLine _
                  & "AS" & Environment.NewLine _
                  & "BEGIN" & Environment.NewLine _
                  & "  SELECT TOP(1) * FROM belterex.V_RECENSEMENT_OC" & Environment.NewLine _
                  & "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel) AND (AnneeBDNI<=@LimiteAnneeBDNI))" & Environment.NewLine _
                  & "  ORDER BY AnneeBDNI DESC;" & Environment.NewLine _
                  & "END")

      ' V_RECENSEMENT_OC groups by Cheptel, CpCheptel and Annee, so at most one row matches an
      ' exact AnneeBDNI.
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_get_V_RECENSEMENT_OC" & Environment.NewLine _
                  & "       @CpCheptel char(2)," & Environment.NewLine _
                  & "       @Cheptel char(8)," & Environment.NewLine _
                  & "       @AnneeBDNI char(4)" & Environment.NewLine _
                  & "AS" & Environment.NewLine _
                  & "BEGIN" & Environment.NewLine _
                  & "  SELECT * FROM belterex.V_RECENSEMENT_OC" & Environment.NewLine _
                  & "  WHERE ((CpCheptel=@CpCheptel) AND (Cheptel=@Cheptel) AND (AnneeBDNI=@AnneeBDNI))" & Environment.NewLine _
                  & "END")

    End Sub

  End Class

End Namespace
