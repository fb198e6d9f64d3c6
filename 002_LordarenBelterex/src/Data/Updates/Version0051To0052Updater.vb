' Defines an updater step driven by the base SQL Server updater. The constructor hands the base
' class a data worker, a data checker and the version pair. FillSqlCommands supplies one script
' that carries all of the step's work; nothing here calls it, since it is a protected override
' left for the base class to call. The script rewrites a stored procedure that back-fills columns
' of SKB and V_BOUCLES_BOVINES. It then reruns procedures in the stats schema and rebuilds
' stats.N98_TRANCHE_DISPONIBLE from the active N98 ranges.
Namespace Lordaren.Belterex.Data.Updates
   ''' <summary>
   ''' Moves the database from version 51 to 52 by replacing the body of
   ''' belterex.sp_SPGLAF_StatBoucles. ALTER PROCEDURE needs that procedure to exist already, so this
   ''' step only applies to a database that has it.
   ''' </summary>
   Friend NotInheritable Class Version0051To0052Updater
      Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

      ''' <summary>
      ''' Needs no arguments: the worker, the checker and both version numbers are fixed in the base
      ''' constructor call.
      ''' </summary>
      Public Sub New()
         ' 51 and 52 are the source and target versions. The worker comes from
         ' BelterexDataWorker.NewInstance at the moment this updater is constructed, and each
         ' updater gets its own BelterexDataChecker.
         MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 51, 52)
      End Sub

      ''' <summary>
      ''' The whole new procedure body is passed as one string through a single EnqueueWithInfo
      ''' call. SQL Server requires ALTER PROCEDURE to be the first statement of its batch, and the
      ''' text has nothing before it and no GO separators. The body only runs when the procedure is
      ''' later executed, not during this update. After the back-fills, the procedure runs two stats
      ''' procedures and empties stats.N98_TRANCHE_DISPONIBLE once. It then walks
      ''' stats.N98_TRANCHES_ACTIVES with a cursor, calling sp_ChercheTrancheN98Disponible for each
      ''' row. The first FETCH sits before the WHILE, so an empty table skips the loop entirely.
      ''' </summary>
      Protected Overrides Sub FillSqlCommands()
         ' The Environment.NewLine joins are required: the script carries -- comments, and without
         ' a line break each one would swallow the rest of the statement. SKB first takes NuComFab
         ' from the CMO row with the same NuCom and Departement. The three V_BOUCLES_BOVINES
         ' updates touch only rows whose CodeFab is NULL and copy fields from REF_CC_BOVINS by
         ' NuCahCharg. N98 and N10 rows get all five fields. R1 and R2 rows without Electro get
         ' RepPdt1 but not RepPdt2. R2 rows with Electro get RepPdt2 but not RepPdt1.
         EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPGLAF_StatBoucles" & Environment.NewLine &
                         "AS" & Environment.NewLine &
                         "BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Mise à jour de la colonne n° Commande Fabricant" & Environment.NewLine &
                         "  UPDATE belterex.SKB SET belterex.SKB.NuComFab=belterex.CMO.NuComFab" & Environment.NewLine &
                         "  FROM belterex.SKB INNER JOIN belterex.CMO ON ((belterex.CMO.NuCom = belterex.SKB.NuCom) AND (belterex.CMO.Departement = belterex.SKB.Departement));" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Remplissage de référence produit pour les enregistrements qui n'en ont pas --" & Environment.NewLine &
                         "  UPDATE belterex.V_BOUCLES_BOVINES" & Environment.NewLine &
                         "  SET belterex.V_BOUCLES_BOVINES.CodeFab = cc.CodeFab," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.CodeEspece = cc.CodeEspece," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.TypPdt = cc.TypPdt," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.RepPdt1 = cc.RepPdt1," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.RepPdt2 = cc.RepPdt2" & Environment.NewLine &
                         "  FROM belterex.V_BOUCLES_BOVINES" & Environment.NewLine &
                         "  INNER JOIN belterex.REF_CC_BOVINS cc" & Environment.NewLine &
                         "  ON belterex.V_BOUCLES_BOVINES.NuCahCharg = cc.NuCahCharg" & Environment.NewLine &
                         "  WHERE ((belterex.V_BOUCLES_BOVINES.TypeBoucle='N98') Or (belterex.V_BOUCLES_BOVINES.TypeBoucle='N10'))" & Environment.NewLine &
                         "     AND (belterex.V_BOUCLES_BOVINES.CodeFab IS NULL);" & Environment.NewLine &
                         Environment.NewLine &
                         "  UPDATE belterex.V_BOUCLES_BOVINES" & Environment.NewLine &
                         "  SET belterex.V_BOUCLES_BOVINES.CodeFab = cc.CodeFab," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.CodeEspece = cc.CodeEspece," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.TypPdt = cc.TypPdt," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.RepPdt1 = cc.RepPdt1" & Environment.NewLine &
                         "  FROM belterex.V_BOUCLES_BOVINES" & Environment.NewLine &
                         "  INNER JOIN belterex.REF_CC_BOVINS cc" & Environment.NewLine &
                         "  ON belterex.V_BOUCLES_BOVINES.NuCahCharg = cc.NuCahCharg" & Environment.NewLine &
                         "  WHERE ((belterex.V_BOUCLES_BOVINES.TypeBoucle='R1') Or (belterex.V_BOUCLES_BOVINES.TypeBoucle='R2'))" & Environment.NewLine &
                         "     AND (belterex.V_BOUCLES_BOVINES.CodeFab IS NULL)" & Environment.NewLine &
                         "     AND (belterex.V_BOUCLES_BOVINES.Electro IS NULL);" & Environment.NewLine &
                         Environment.NewLine &
                         "  UPDATE belterex.V_BOUCLES_BOVINES" & Environment.NewLine &
                         "  SET belterex.V_BOUCLES_BOVINES.CodeFab = cc.CodeFab," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.CodeEspece = cc.CodeEspece," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.TypPdt = cc.TypPdt," & Environment.NewLine &
                         "      belterex.V_BOUCLES_BOVINES.RepPdt2 = cc.RepPdt2" & Environment.NewLine &
                         "  FROM belterex.V_BOUCLES_BOVINES" & Environment.NewLine &
                         "  INNER JOIN belterex.REF_CC_BOVINS cc" & Environment.NewLine &
                         "  ON belterex.V_BOUCLES_BOVINES.NuCahCharg = cc.NuCahCharg" & Environment.NewLine &
                         "  WHERE (belterex.V_BOUCLES_BOVINES.TypeBoucle='R2')" & Environment.NewLine &
                         "     AND (belterex.V_BOUCLES_BOVINES.CodeFab IS NULL)" & Environment.NewLine &
                         "     AND (belterex.V_BOUCLES_BOVINES.Electro IS NOT NULL);" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Recalcul des statistiques de tenue" & Environment.NewLine &
                         "  EXEC stats.sp_recalc_TENUE_BOUCLES;" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Rechargement des Etats de Stock N98" & Environment.NewLine &
                         "  EXEC stats.sp_Calcul_Etat_Stock_N98;" & Environment.NewLine &
                         Environment.NewLine &
                         "  -- Recherche des tranches libres" & Environment.NewLine &
                         "  TRUNCATE TABLE stats.N98_TRANCHE_DISPONIBLE;" & Environment.NewLine &
                         Environment.NewLine &
                         "  DECLARE @Dept AS CHAR(2);" & Environment.NewLine &
                         "  DECLARE @DebutTranche AS CHAR(10);" & Environment.NewLine &
                         "  DECLARE @FinTranche AS CHAR(10);" & Environment.NewLine &
                         "  DECLARE CurseurTr CURSOR FOR" & Environment.NewLine &
                         "    SELECT Departement, DebutTranche, FinTranche" & Environment.NewLine &
                         "    FROM stats.N98_TRANCHES_ACTIVES;" & Environment.NewLine &
                         Environment.NewLine &
                         "  OPEN CurseurTr;" & Environment.NewLine &
                         "  FETCH NEXT FROM CurseurTr INTO @Dept, @DebutTranche, @FinTranche" & Environment.NewLine &
                         "  WHILE @@FETCH_STATUS = 0" & Environment.NewLine &
                         "  BEGIN" & Environment.NewLine &
                         Environment.NewLine &
                         "    EXEC stats.sp_ChercheTrancheN98Disponible @DebTrancheN98=@DebutTranche, @FinTrancheN98=@FinTranche, @Departement=@Dept;" & Environment.NewLine &
                         Environment.NewLine &
                         "    FETCH NEXT FROM CurseurTr INTO @Dept, @DebutTranche, @FinTranche;" & Environment.NewLine &
                         Environment.NewLine &
                         "  END" & Environment.NewLine &
                         "  CLOSE CurseurTr;" & Environment.NewLine &
                         "  DEALLOCATE CurseurTr;" & Environment.NewLine &
                         Environment.NewLine &
                         "END")
      End Sub

   End Class
End Namespace
