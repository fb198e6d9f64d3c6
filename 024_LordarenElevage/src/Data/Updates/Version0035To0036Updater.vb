Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

  ''' <summary>
  ''' Raises the schema from 35 to 36 by adding a department to the free N98 ranges and to the
  ''' procedure that computes them.
  ''' </summary>
  Friend NotInheritable Class Version0035To0036Updater : Inherits BaseSqlServerUpdater

#Region "Constructor"

    ''' <summary>
    ''' Builds the updater for the single step from 35 to 36, whose work is queued by
    ''' FillSqlCommands. The order of that queue matters: the altered procedure inserts into the
    ''' Departement column of stats.N98_TRANCHE_DISPONIBLE, so EnqueueCreateColumn must stay queued
    ''' before the ALTER PROCEDURE. Otherwise SQL Server rejects the procedure because the column
    ''' does not exist.
    ''' </summary>
    Public Sub New()
      ' With versions 35 and 36, this step expects a schema that is already at 35; the move from
      ' 34 to 35 is not made here.
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 35, 36)
    End Sub

#End Region

#Region "Methods"

    ''' <summary>
    ''' The new table's bounds are char(10), the same size as the procedure's range parameters.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()

      ' Création de la table des N98 attribuées, tables pour la recherche des N98 encore disponible
      MyBase.EnqueueWithInfo("CREATE TABLE [stats].[N98_TRANCHES_ACTIVES] (" + Environment.NewLine +
                             "  [Departement] char(2) NOT NULL," + Environment.NewLine +
                             "  [DebutTranche] char(10) NOT NULL," + Environment.NewLine +
                             "  [FinTranche] char(10) NOT NULL," + Environment.NewLine +
                             "  [Commentaire] varchar(255) NULL" + Environment.NewLine +
                             ")" + Environment.NewLine +
                             "ON [EDE]")

      ' Ajout du département sur la table des N98 disponible
      MyBase.EnqueueCreateColumn("stats", "N98_TRANCHE_DISPONIBLE",
                                 "Departement", "char(2)",
                                 True, False, "'XX'")

      ' Modification de la requete de recherche des N98 disponible
      MyBase.EnqueueWithInfo("ALTER PROCEDURE stats.sp_ChercheTrancheN98Disponible" + Environment.NewLine +
                             "  @DebTrancheN98 AS char(10)," + Environment.NewLine +
                             "  @FinTrancheN98 AS char(10)," + Environment.NewLine +
                             "  @Departement AS char(2)" + Environment.NewLine +
                             "AS" + Environment.NewLine +
                             "BEGIN" + Environment.NewLine +
                             Environment.NewLine +
                             "  -- Paramètres" + Environment.NewLine +
                             "  DECLARE @LastNumBovin AS BIGINT;" + Environment.NewLine +
                             Environment.NewLine +
                             "  SET @LastNumBovin=(CONVERT(BIGINT,@DebTrancheN98)-1);" + Environment.NewLine +
                             Environment.NewLine +
                             "  -- REQUETE N98 ATTRIBUEES" + Environment.NewLine +
                             "  DECLARE Curseur CURSOR FOR" + Environment.NewLine +
                             "  SELECT Bovin FROM" + Environment.NewLine +
                             "  (SELECT Bovin FROM belterex.SKB" + Environment.NewLine +
                             "   WHERE ((Bovin BETWEEN @DebTrancheN98 AND @FinTrancheN98)" + Environment.NewLine +
                             "   AND (belterex.SKB.TypeBou='4'))" + Environment.NewLine +
                             "   UNION" + Environment.NewLine +
                             "   SELECT CONVERT(VARCHAR(12), CONVERT(BIGINT,@FinTrancheN98) + 1) AS Bovin" + Environment.NewLine +
                             "  ) AS N98" + Environment.NewLine +
                             "  ORDER BY Bovin ASC  ;" + Environment.NewLine +
                             Environment.NewLine +
                             Environment.NewLine +
                             Environment.NewLine +
                             "  -- DEBUT TRAITEMENT ----------------------" + Environment.NewLine +
                             "  OPEN Curseur;" + Environment.NewLine +
                             "  DECLARE @NumBovin varchar(12);" + Environment.NewLine +
                             "  DECLARE @NumBovinInt BIGINT;" + Environment.NewLine +
                             "  DECLARE @FirstNumBovinTexte varchar(10);" + Environment.NewLine +
                             "  DECLARE @LastNumBovinTexte varchar(10);" + Environment.NewLine +
                             Environment.NewLine +
                             Environment.NewLine +
                             "  FETCH NEXT FROM Curseur INTO @NumBovin" + Environment.NewLine +
                             "  WHILE @@FETCH_STATUS = 0" + Environment.NewLine +
                             "  BEGIN" + Environment.NewLine +
                             Environment.NewLine +
                             "    SET @NumBovinInt = CONVERT(BIGINT,RTRIM(@NumBovin));" + Environment.NewLine +
                             Environment.NewLine +
                             "    IF ((@LastNumBovin+1) <> @NumBovinInt)" + Environment.NewLine +
                             "    BEGIN" + Environment.NewLine +
                             Environment.NewLine +
                             "      SET @FirstNumBovinTexte = CONVERT(VARCHAR(10),(@LastNumBovin+1))" + Environment.NewLine +
                             "      SET @LastNumBovinTexte = CONVERT(VARCHAR(10),(@NumBovinInt-1))" + Environment.NewLine +
                             Environment.NewLine +
                             "      INSERT INTO stats.N98_TRANCHE_DISPONIBLE" + Environment.NewLine +
                             "          (NumeroDebut," + Environment.NewLine +
                             "           NumeroTravailDebut," + Environment.NewLine +
                             "           NumeroFin," + Environment.NewLine +
                             "           NumeroTravailFin," + Environment.NewLine +
                             "           Nombre," + Environment.NewLine +
                             "           Departement)" + Environment.NewLine +
                             "      VALUES" + Environment.NewLine +
                             "          (@FirstNumBovinTexte," + Environment.NewLine +
                             "           RIGHT(@FirstNumBovinTexte,4)," + Environment.NewLine +
                             "           @LastNumBovinTexte," + Environment.NewLine +
                             "           RIGHT(@LastNumBovinTexte,4)," + Environment.NewLine +
                             "           (@NumBovinInt-@LastNumBovin-1)," + Environment.NewLine +
                             "           @Departement);" + Environment.NewLine +
                             "    END" + Environment.NewLine +
                             Environment.NewLine +
                             "    SET @LastNumBovin=@NumBovinInt;" + Environment.NewLine +
                             Environment.NewLine +
                             "    FETCH NEXT FROM Curseur INTO @NumBovin" + Environment.NewLine +
                             Environment.NewLine +
                             "  END" + Environment.NewLine +
                             "  CLOSE Curseur;" + Environment.NewLine +
                             "  DEALLOCATE Curseur;" + Environment.NewLine +
                             "  -- FIN TRAITEMENT --------------------------" + Environment.NewLine +
                             Environment.NewLine +
                             Environment.NewLine +
                             Environment.NewLine +
                             "  -- Suppression des lignes indiquant uniquement un numéro '0000'" + Environment.NewLine +
                             "  DELETE FROM stats.N98_TRANCHE_DISPONIBLE" + Environment.NewLine +
                             "  WHERE ((RIGHT(RTRIM(NumeroDebut),4)='0000')" + Environment.NewLine +
                             "     AND (RIGHT(RTRIM(NumeroFin),4)='0000'));" + Environment.NewLine +
                             Environment.NewLine +
                             "  -- Modification du numéro fin s'il termine par '0000'" + Environment.NewLine +
                             "  UPDATE stats.N98_TRANCHE_DISPONIBLE" + Environment.NewLine +
                             "  SET NumeroFin = CONVERT(VARCHAR(12), CONVERT(BIGINT,NumeroFin) - 1)," + Environment.NewLine +
                             "      NumeroTravailFin = '9999'," + Environment.NewLine +
                             "      Nombre = (Nombre - 1)" + Environment.NewLine +
                             "  WHERE NumeroTravailFin='0000';" + Environment.NewLine +
                             Environment.NewLine +
                             "END"
                             )

    End Sub

#End Region

  End Class

End Namespace
