' Recreates belterex.sp_getcol_BOV_VeauxSoumisCPB so that it returns only calves born to a given
' cheptel within a date range that either have an IndEcbCert value in GEN or have at least one RFI
' row whose code is not '02' or 'CI'. A CTE groups each calf with its certificate and its refusal
' count, and the outer query joins back to BOV to return the full calf rows.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  Friend NotInheritable Class Version0109To0110Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Instancie une nouvelle instance de Version0109To0110Updater
    ''' </summary>
    Public Sub New()
      ' Passes the version step 109 to 110 along with the shared worker and checker.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 109, 110)
    End Sub

    Protected Overrides Sub FillSqlCommands()

      ' Modif 2024-11-20
      ' Ajout condition "les bovins ont eu au moins une info importante"
      ' (éco certificat ou refus)

      '' Acte de suppression
      MyBase.EnqueueDropProcedure("belterex.sp_getcol_BOV_VeauxSoumisCPB", True)

      '' Acte de création
      Dim sqlCr As String = "CREATE PROCEDURE belterex.sp_getcol_BOV_VeauxSoumisCPB" & Environment.NewLine _
        & "    @Cheptel varchar(8)," & Environment.NewLine _
        & "    @DtDeb datetime," & Environment.NewLine _
        & "    @DtFin datetime" & Environment.NewLine _
        & "AS" & Environment.NewLine _
        & "BEGIN" & Environment.NewLine _
        & Environment.NewLine _
        & "  WITH VxCPB" & Environment.NewLine _
        & "  AS (SELECT TOP(1000)" & Environment.NewLine _
        & "             b.CpBovin," & Environment.NewLine _
        & "             b.NumBovin," & Environment.NewLine _
        & "             b.Race," & Environment.NewLine _
        & "             g.IndEcbCert," & Environment.NewLine _
        & "             COUNT(r.CodRfi) AS NbRefus" & Environment.NewLine _
        & "      FROM belterex.BOV b" & Environment.NewLine _
        & "      LEFT JOIN belterex.GEN g ON ((b.CpBovin = g.CPBovin) AND (b.NumBovin = g.Bovin))" & Environment.NewLine _
        & "      LEFT JOIN (SELECT *" & Environment.NewLine _
        & "                 FROM belterex.RFI" & Environment.NewLine _
        & "                 WHERE CodRfi NOT IN('02', 'CI')) r ON ((b.CpBovin = r.CpBovin) AND (b.NumBovin = r.Bovin))" & Environment.NewLine _
        & "      WHERE ((b.NumNaisseur = @Cheptel) AND (b.DtNaissance BETWEEN @DtDeb AND @DtFin))" & Environment.NewLine _
        & "      GROUP BY b.CpBovin, b.NumBovin, b.Race, g.IndEcbCert" & Environment.NewLine _
        & "      HAVING ((g.IndEcbCert IS NOT NULL) OR (COUNT(r.CodRfi) > 0))" & Environment.NewLine _
        & "      ORDER BY b.NumBovin ASC" & Environment.NewLine _
        & "      )" & Environment.NewLine _
        & Environment.NewLine _
        & "  SELECT b.*" & Environment.NewLine _
        & "  FROM belterex.BOV b" & Environment.NewLine _
        & "  INNER JOIN VxCPB vx ON ((vx.CpBovin = b.CpBovin) AND (vx.NumBovin = b.NumBovin));" & Environment.NewLine _
        & Environment.NewLine _
        & "END"

      '' Exécution de l'ordre de création
      MyBase.EnqueueWithInfo(sqlCr)

      ' Fin modif 2024-11-20

    End Sub

  End Class

End Namespace
