' Rebuilds the stats.CL_BILAN_ACTIVITE monthly summary table and its read procedures, then fills
' the table from belterex.CL_ACTIVITE. FillSqlCommands only queues SQL text in a fixed order;
' running that text is left to the base updater, which gets the data worker, the checker and the
' two version numbers from the constructor. The queue first drops the procedures and the table. It
' then recreates the table, the six query procedures and the reload procedure, and ends with one
' call to the reload so the new table is populated. The import supplies the unqualified NewLine
' used to keep line breaks in the generated scripts.
Imports System.Environment

Namespace Lordaren.Elevage.Data.Updates

  ''' <summary>
  ''' Mise à jour d'une base EDE de la version 44 à la version 45
  ''' </summary>
  Friend NotInheritable Class Version0044To0045Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ' Constructeur par défaut
    Public Sub New()
      ' The values 44 and 45 are the source and target versions handed to the base updater,
      ' together with a fresh worker instance and a checker.
      MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker, 44, 45)
    End Sub

    ' Remplissage de la file de commandes SQL à exécuter
    Protected Overrides Sub FillSqlCommands()

      ' The procedures that read the table are dropped before the table itself. Each one is queued
      ' for recreation below, so no definition is left pointing at the old table shape.
      EnqueueDropProcedure("stats.sp_get_CL_BILAN_ACTIVITE", True)
      EnqueueDropProcedure("stats.sp_getcol_CL_BILAN_ACTIVITE_Annee", True)
      EnqueueDropProcedure("stats.sp_getcol_CL_BILAN_ACTIVITE_AnneeMois", True)
      EnqueueDropProcedure("stats.sp_getcol_CL_BILAN_ACTIVITE_Controleur", True)
      EnqueueDropProcedure("stats.sp_getcol_CL_BILAN_ACTIVITE_ControleurAnnee", True)
      EnqueueDropProcedure("stats.sp_getcol_CL_BILAN_ACTIVITE_ControleurAnneeMois", True)
      EnqueueDropProcedure("stats.Reload_CL_BILAN_ACTIVITE", True)

      ' Dropping and recreating the table discards every existing row. The reload queued at the
      ' end rebuilds them from the activity table.
      EnqueueDropTable("stats.CL_BILAN_ACTIVITE", True)

      ' The clustered key allows one row per controller, month and activity type. Column order
      ' matters here because the reload procedure inserts without a column list.
      EnqueueWithInfo("CREATE TABLE stats.CL_BILAN_ACTIVITE (" & NewLine _
                    & "  Controleur varchar(5) COLLATE French_CI_AS NOT NULL," & NewLine _
                    & "  AnneeMois varchar(7) COLLATE French_CI_AS NOT NULL," & NewLine _
                    & "  TypeActivite varchar(4) COLLATE French_CI_AS NOT NULL," & NewLine _
                    & "  TotalMinutes smallint NOT NULL," & NewLine _
                    & "  NbActivites smallint NOT NULL," & NewLine _
                    & "  Annee smallint NOT NULL," & NewLine _
                    & "  Mois tinyint NOT NULL," & NewLine _
                    & "  DMAJ datetime NOT NULL," & NewLine _
                    & "  CONSTRAINT CL_BILAN_ACTIVITE_pk PRIMARY KEY CLUSTERED (Controleur, AnneeMois, TypeActivite)" & NewLine _
                    & "    WITH (" & NewLine _
                    & "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & NewLine _
                    & "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & NewLine _
                    & ")" & NewLine _
                    & "ON [PRIMARY]")

      ' Filters on every column of the primary key, so it returns at most one row.
      EnqueueWithInfo("CREATE PROCEDURE stats.sp_get_CL_BILAN_ACTIVITE" & NewLine _
                    & "       @Controleur varchar(5)," & NewLine _
                    & "       @AnneeMois varchar(7)," & NewLine _
                    & "       @TypeActivite varchar(4)" & NewLine _
                    & "AS" & NewLine _
                    & "BEGIN" & NewLine _
                    & NewLine _
                    & "  SELECT *" & NewLine _
                    & "  FROM stats.CL_BILAN_ACTIVITE" & NewLine _
                    & "  WHERE ((Controleur=@Controleur)" & NewLine _
                    & "     AND (AnneeMois=@AnneeMois)" & NewLine _
                    & "     AND (TypeActivite=@TypeActivite));" & NewLine _
                    & NewLine _
                    & "END")

      ' Filters on Annee rather than AnneeMois. Rows that share a controller and month come back
      ' in no set order of TypeActivite.
      EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_CL_BILAN_ACTIVITE_Annee" & NewLine _
                    & "       @Annee smallint" & NewLine _
                    & "AS" & NewLine _
                    & "BEGIN" & NewLine _
                    & NewLine _
                    & "  SELECT *" & NewLine _
                    & "  FROM stats.CL_BILAN_ACTIVITE" & NewLine _
                    & "  WHERE Annee=@Annee" & NewLine _
                    & "  ORDER BY Controleur ASC, AnneeMois ASC;" & NewLine _
                    & NewLine _
                    & "END")

      ' Sorts only by Controleur, so one controller's activity types for that month come back in
      ' no fixed order.
      EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_CL_BILAN_ACTIVITE_AnneeMois" & NewLine _
                    & "       @AnneeMois varchar(7)" & NewLine _
                    & "AS" & NewLine _
                    & "BEGIN" & NewLine _
                    & NewLine _
                    & "  SELECT *" & NewLine _
                    & "  FROM stats.CL_BILAN_ACTIVITE" & NewLine _
                    & "  WHERE AnneeMois=@AnneeMois" & NewLine _
                    & "  ORDER BY Controleur ASC;" & NewLine _
                    & NewLine _
                    & "END")

      EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_CL_BILAN_ACTIVITE_Controleur" & NewLine _
                    & "       @Controleur varchar(5)" & NewLine _
                    & "AS" & NewLine _
                    & "BEGIN" & NewLine _
                    & NewLine _
                    & "  SELECT *" & NewLine _
                    & "  FROM stats.CL_BILAN_ACTIVITE" & NewLine _
                    & "  WHERE Controleur=@Controleur" & NewLine _
                    & "  ORDER BY AnneeMois ASC;" & NewLine _
                    & NewLine _
                    & "END")

      ' Sorts by month and then by type, which groups one controller's year month by month.
      EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_CL_BILAN_ACTIVITE_ControleurAnnee" & NewLine _
                    & "       @Controleur varchar(5)," & NewLine _
                    & "       @Annee smallint" & NewLine _
                    & "AS" & NewLine _
                    & "BEGIN" & NewLine _
                    & NewLine _
                    & "  SELECT *" & NewLine _
                    & "  FROM stats.CL_BILAN_ACTIVITE" & NewLine _
                    & "  WHERE ((Controleur=@Controleur)" & NewLine _
                    & "     AND (Annee=@Annee))" & NewLine _
                    & "  ORDER BY AnneeMois ASC, TypeActivite ASC;" & NewLine _
                    & NewLine _
                    & "END")

      EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_CL_BILAN_ACTIVITE_ControleurAnneeMois" & NewLine _
                    & "       @Controleur varchar(5)," & NewLine _
                    & "       @AnneeMois varchar(7)" & NewLine _
                    & "AS" & NewLine _
                    & "BEGIN" & NewLine _
                    & NewLine _
                    & "  SELECT *" & NewLine _
                    & "  FROM stats.CL_BILAN_ACTIVITE" & NewLine _
                    & "  WHERE ((Controleur=@Controleur)" & NewLine _
                    & "     AND (AnneeMois=@AnneeMois))" & NewLine _
                    & "  ORDER BY TypeActivite ASC;" & NewLine _
                    & NewLine _
                    & "END")

      ' The NewLine breaks are required here, since each "--" comment runs to the end of its line
      ' and would otherwise swallow the TRUNCATE and the INSERT. The INSERT relies on the SELECT
      ' order matching the table's columns. For example, activities of 30, 45 and 15 minutes for
      ' one controller, month and type give one row with TotalMinutes 90 and NbActivites 3.
      ' Because the grouping also uses Annee and Mois, each AnneeMois must map to a single Annee
      ' and Mois pair, or the key repeats and the insert fails. Sums above 32767 overflow
      ' smallint.
      EnqueueWithInfo("CREATE PROCEDURE stats.Reload_CL_BILAN_ACTIVITE" & NewLine _
                    & "AS" & NewLine _
                    & "BEGIN" & NewLine _
                    & NewLine _
                    & "  -- Vidage de la table stats.CL_BILAN_ACTIVITE" & NewLine _
                    & "  TRUNCATE TABLE stats.CL_BILAN_ACTIVITE;" & NewLine _
                    & NewLine _
                    & "  -- Insertion des données à partir de belterex.CL_ACTIVITE" & NewLine _
                    & "  INSERT INTO stats.CL_BILAN_ACTIVITE" & NewLine _
                    & "  SELECT Controleur," & NewLine _
                    & "         AnneeMois," & NewLine _
                    & "         [Type] AS TypeActivite," & NewLine _
                    & "         SUM(NbMinutes) AS TotalMinutes," & NewLine _
                    & "         COUNT(*) AS NbActivites," & NewLine _
                    & "         Annee," & NewLine _
                    & "         Mois," & NewLine _
                    & "         GETDATE() AS DMAJ" & NewLine _
                    & "  FROM belterex.CL_ACTIVITE" & NewLine _
                    & "  GROUP BY Controleur, AnneeMois,[Type],Annee,Mois;" & NewLine _
                    & NewLine _
                    & "END")

      ' Runs the reload once, so the table is filled as part of the update. It must stay after the
      ' procedure's creation in the queue. DMAJ then holds the time of this run for every row.
      Enqueue("EXEC stats.Reload_CL_BILAN_ACTIVITE;")

    End Sub

  End Class

End Namespace
