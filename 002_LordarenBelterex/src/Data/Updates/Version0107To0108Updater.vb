' Replaces the stored procedure belterex.sp_getcol_Cheptels_Actifs_Brut by queueing a drop and
' then a fresh CREATE PROCEDURE. The new procedure narrows V_ELEVEURS_ACTIF to the cheptels that
' match two caller-supplied LIKE patterns and joins them to V_CheptelAsTiers_DernierDet.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  ''' <summary>
  ''' Moves the schema from version 107 to 108 by recreating belterex.sp_getcol_Cheptels_Actifs_Brut.
  ''' </summary>
  Friend NotInheritable Class Version0107To0108Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Instancie une nouvelle instance de Version0107To0108Updater
    ''' </summary>
    Public Sub New()
      ' The numbers 107 and 108 are passed along with the Belterex worker and checker as the
      ' version step this updater belongs to.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 107, 108)
    End Sub

    Protected Overrides Sub FillSqlCommands()

      ' Modif 2023-10-20

      '' Acte de suppression
      MyBase.EnqueueDropProcedure("belterex.sp_getcol_Cheptels_Actifs_Brut", True)

      '' Acte de création
      Dim sqlCr As String = "CREATE PROCEDURE belterex.sp_getcol_Cheptels_Actifs_Brut" & Environment.NewLine _
        & "       @Departement varchar(3)," & Environment.NewLine _
        & "       @Production varchar(3)" & Environment.NewLine _
        & "AS" & Environment.NewLine _
        & "BEGIN" & Environment.NewLine _
        & Environment.NewLine _
        & vbTab & "WITH" & Environment.NewLine _
        & "    tmp_ElevagesActifs" & Environment.NewLine _
        & "    AS (" & Environment.NewLine _
        & "        SELECT a.Cheptel" & Environment.NewLine _
        & "        FROM belterex.V_ELEVEURS_ACTIF a" & Environment.NewLine _
        & "        WHERE ((a.Cheptel LIKE @Departement) AND (a.Productions LIKE @Production))" & Environment.NewLine _
        & "       )" & Environment.NewLine _
        & Environment.NewLine _
        & vbTab & "SELECT ch.*" & Environment.NewLine _
        & "    FROM tmp_ElevagesActifs a" & Environment.NewLine _
        & "    INNER JOIN belterex.V_CheptelAsTiers_DernierDet ch" & Environment.NewLine _
        & "    ON (a.Cheptel = ch.NumeroTiers);" & Environment.NewLine _
        & Environment.NewLine _
        & "END"

      '' Exécution de l'ordre de création
      MyBase.EnqueueWithInfo(sqlCr)

      ' Fin modif 2023-10-20

    End Sub

  End Class

End Namespace
