' Replaces belterex.sp_getcol_SKB_ForListe with two procedures over belterex.SKB, one for
' conventional rows and one for electronic rows. Both filter on the TDComm date range and on the
' cheptel and TypeBou patterns, keep only rows with no TDRetour, and sort by TDComm and then
' Bovin. They differ only in how they test the Electro column. The drop is queued first, so once
' this update has run the old name no longer exists and any caller still using it will get an
' error.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  Friend NotInheritable Class Version0108To0109Updater
    Inherits BaseSqlServerUpdater

    ''' <summary>
    ''' Instancie une nouvelle instance de Version0108To0109Updater
    ''' </summary>
    Public Sub New()
      ' Passes the version step 108 to 109 along with the same Belterex worker and checker used by
      ' the other updaters.
      MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 108, 109)
    End Sub

    Protected Overrides Sub FillSqlCommands()

      ' Modif 2024-11-20
      ' Séparation de la procédure en deux : conventionné et électronique

      '' Acte de suppression
      MyBase.EnqueueDropProcedure("belterex.sp_getcol_SKB_ForListe", True)

      '' Acte de création
      ' Pour le Conventionné
      Dim sqlCr As String = "CREATE PROCEDURE belterex.sp_getcol_SKB_ForListe_Conv" & Environment.NewLine _
        & vbTab & "@DtMin datetime," & Environment.NewLine _
        & "    @DtMax datetime," & Environment.NewLine _
        & "    @Cheptel varchar(8)," & Environment.NewLine _
        & "    @TypeBou varchar(1)" & Environment.NewLine _
        & "AS" & Environment.NewLine _
        & "BEGIN" & Environment.NewLine _
        & Environment.NewLine _
        & vbTab & "SELECT *" & Environment.NewLine _
        & "    FROM belterex.SKB" & Environment.NewLine _
        & "    WHERE ((TDComm BETWEEN @DtMin AND @DtMax)" & Environment.NewLine _
        & "       AND (Cheptel LIKE @Cheptel)" & Environment.NewLine _
        & "       AND (TypeBou LIKE @TypeBou)" & Environment.NewLine _
        & "       AND (Electro IS NULL)" & Environment.NewLine _
        & "       AND (TDRetour IS NULL))" & Environment.NewLine _
        & "    ORDER BY TDComm ASC, Bovin ASC;" & Environment.NewLine _
        & Environment.NewLine _
        & "END"

      '' Exécution de l'ordre de création
      MyBase.EnqueueWithInfo(sqlCr)

      ' Pour l'Electro
      sqlCr = "CREATE PROCEDURE belterex.sp_getcol_SKB_ForListe_Elec" & Environment.NewLine _
        & vbTab & "@DtMin datetime," & Environment.NewLine _
        & "    @DtMax datetime," & Environment.NewLine _
        & "    @Cheptel varchar(8)," & Environment.NewLine _
        & "    @TypeBou varchar(1)," & Environment.NewLine _
        & "    @Electro varchar(3)" & Environment.NewLine _
        & "AS" & Environment.NewLine _
        & "BEGIN" & Environment.NewLine _
        & Environment.NewLine _
        & vbTab & "SELECT *" & Environment.NewLine _
        & "    FROM belterex.SKB" & Environment.NewLine _
        & "    WHERE ((TDComm BETWEEN @DtMin AND @DtMax)" & Environment.NewLine _
        & "       AND (Cheptel LIKE @Cheptel)" & Environment.NewLine _
        & "       AND (TypeBou LIKE @TypeBou)" & Environment.NewLine _
        & "       AND (Electro LIKE @Electro)" & Environment.NewLine _
        & "       AND (TDRetour IS NULL))" & Environment.NewLine _
        & "    ORDER BY TDComm ASC, Bovin ASC;" & Environment.NewLine _
        & Environment.NewLine _
        & "END"

      '' Exécution de l'ordre de création
      MyBase.EnqueueWithInfo(sqlCr)

      ' Fin modif 2024-11-20

    End Sub

  End Class

End Namespace
