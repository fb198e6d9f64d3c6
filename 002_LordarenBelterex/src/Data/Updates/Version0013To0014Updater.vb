' Applies a schema update to the Belterex SQL Server database and rewrites the genetic-reference
' data that depends on it. It creates a table of ANRG analyses to exclude and a view over ANRG
' that hides them. It then redefines two procedures so they read from that view, and runs both so
' stored values are rebuilt at once. The queued order matters. The schema-bound view can only be
' created once the table exists, and the final EXEC calls must come after the ALTERs so the new
' definitions run.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  ''' <summary>
  ''' One step in the update chain, supplying its SQL through FillSqlCommands and getting everything
  ''' else from BaseSqlServerUpdater.
  ''' </summary>
  Friend NotInheritable Class Version0013To0014Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
      ' Gives the base class a fresh worker from BelterexDataWorker.NewInstance, a new
      ' BelterexDataChecker, and the numbers 13 and 14 that match the class name.
      MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 13, 14)
    End Sub

    ''' <summary>
    ''' Commands are queued in the order they must run. The view filters with a left join plus a
    ''' check that nv.NumBovin IS NULL, and since NumBovin is NOT NULL in the new table, a null
    ''' there only means no match. The result is that ANRG rows whose country code, animal number
    ''' and reference all appear in TMP_ANRG_NONVALIDE are dropped. Each procedure first clears
    ''' DernRefGen and DernDateRefGen on every row. It then takes, per animal, the latest
    ''' DatRecDemAn among visible analyses and copies that analysis's reference and date. For
    ''' example, with analyses R1 dated d1 and R2 dated later d2, where R2 is listed as invalid, the
    ''' animal gets R1 and d1. An animal whose analyses are all hidden or undated stays NULL. BOVIDE
    ''' is joined on NUNATI and COPAIP, BOV on NumBovin and CpBovin.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Ajout de la table des ANRG non valides (supprimés dans BELTEREX)
      EnqueueWithInfo("CREATE TABLE [belterex].[TMP_ANRG_NONVALIDE] (" & Environment.NewLine &
                      "  [CpBovin] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [NumBovin] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [NuRefGen] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                      "  [Commentaire] varchar(255) COLLATE French_CI_AS NULL," & Environment.NewLine &
                      "  CONSTRAINT [TMP_ANRG_NONVALIDE_pk] PRIMARY KEY CLUSTERED ([CpBovin], [NumBovin], [NuRefGen])" & Environment.NewLine &
                      ")" & Environment.NewLine &
                      "ON [BELTEREX]")
      ' Ajout de la vue
      EnqueueWithInfo("CREATE VIEW belterex.V_ANRG" & Environment.NewLine &
                      "WITH SCHEMABINDING" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "  SELECT a.CpBovin," & Environment.NewLine &
                      "         a.Bovin," & Environment.NewLine &
                      "         a.TypRefG," & Environment.NewLine &
                      "         a.DatPreRG," & Environment.NewLine &
                      "         a.CodLabo," & Environment.NewLine &
                      "         a.TypPrel," & Environment.NewLine &
                      "         a.NatPrel," & Environment.NewLine &
                      "         a.CodIDPr," & Environment.NewLine &
                      "         a.CpChsPR," & Environment.NewLine &
                      "         a.NumChsPr," & Environment.NewLine &
                      "         a.NuRefGen," & Environment.NewLine &
                      "         a.DatRecDemAn" & Environment.NewLine &
                      "  FROM belterex.ANRG a" & Environment.NewLine &
                      "  LEFT JOIN belterex.TMP_ANRG_NONVALIDE nv" & Environment.NewLine &
                      "  ON ((a.CpBovin=nv.CpBovin) AND (a.Bovin=nv.NumBovin) AND(a.NuRefGen=nv.NuRefGen))" & Environment.NewLine &
                      "  WHERE nv.NumBovin IS NULL;")
      ' Modifie la procédure pour N98
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_BOVIDE_ANRG" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "  UPDATE belterex.BOVIDE" & Environment.NewLine &
                      "  SET DernRefGen=NULL," & Environment.NewLine &
                      "      DernDateRefGen=NULL;" & Environment.NewLine &
                      Environment.NewLine &
                      "  -- Rempli la dernière référence génétique sur BOVIDE si connue" & Environment.NewLine &
                      "  UPDATE b" & Environment.NewLine &
                      "  SET b.DernRefGen = a.NuRefGen," & Environment.NewLine &
                      "      b.DernDateRefGen = a.DatRecDemAn" & Environment.NewLine &
                      "  FROM  ((SELECT CpBovin," & Environment.NewLine &
                      "                 Bovin," & Environment.NewLine &
                      "                 Max(DatRecDemAn) AS MaxDeDatRecDemAn" & Environment.NewLine &
                      "          FROM belterex.V_ANRG" & Environment.NewLine &
                      "          GROUP BY CpBovin, Bovin" & Environment.NewLine &
                      "          HAVING Max(DatRecDemAn) Is Not Null" & Environment.NewLine &
                      "         ) AS MaxANRG" & Environment.NewLine &
                      "  INNER JOIN belterex.V_ANRG a ON (MaxANRG.CpBovin = a.CpBovin) AND (MaxANRG.Bovin = a.Bovin) AND (MaxANRG.MaxDeDatRecDemAn = a.DatRecDemAn))" & Environment.NewLine &
                      "  INNER JOIN belterex.BOVIDE b ON (MaxANRG.Bovin = b.NUNATI) AND (MaxANRG.CpBovin = b.COPAIP);" & Environment.NewLine &
                      Environment.NewLine &
                      "  -- Recharge la liste des taureaux potentiels" & Environment.NewLine &
                      "  EXEC stats.sp_Reload_TAUREAUX_POTENTIELS" & Environment.NewLine &
                      Environment.NewLine &
                      "END")
      ' Modifie la procédure pour vaches
      EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBAF_BOV_ANRG" & Environment.NewLine &
                      "AS" & Environment.NewLine &
                      "BEGIN" & Environment.NewLine &
                      Environment.NewLine &
                      "  UPDATE belterex.BOV" & Environment.NewLine &
                      "  SET DernRefGen=NULL," & Environment.NewLine &
                      "      DernDateRefGen=NULL;" & Environment.NewLine &
                      Environment.NewLine &
                      "  -- Rempli la dernière référence génétique sur BOV si connue" & Environment.NewLine &
                      "  UPDATE b" & Environment.NewLine &
                      "  SET b.DernRefGen = a.NuRefGen," & Environment.NewLine &
                      "      b.DernDateRefGen = a.DatRecDemAn" & Environment.NewLine &
                      "  FROM  ((SELECT CpBovin," & Environment.NewLine &
                      "                 Bovin," & Environment.NewLine &
                      "                 Max(DatRecDemAn) AS MaxDeDatRecDemAn" & Environment.NewLine &
                      "          FROM belterex.V_ANRG" & Environment.NewLine &
                      "          GROUP BY CpBovin, Bovin" & Environment.NewLine &
                      "          HAVING Max(DatRecDemAn) Is Not Null" & Environment.NewLine &
                      "         ) AS MaxANRG" & Environment.NewLine &
                      "  INNER JOIN belterex.V_ANRG a ON (MaxANRG.CpBovin = a.CpBovin) AND (MaxANRG.Bovin = a.Bovin) AND (MaxANRG.MaxDeDatRecDemAn = a.DatRecDemAn))" & Environment.NewLine &
                      "  INNER JOIN belterex.BOV b ON (MaxANRG.Bovin = b.NumBovin) AND (MaxANRG.CpBovin = b.CpBovin);" & Environment.NewLine &
                      Environment.NewLine &
                      "  -- Recharge la liste des taureaux potentiels" & Environment.NewLine &
                      "  EXEC stats.sp_Reload_TAUREAUX_POTENTIELS" & Environment.NewLine &
                      Environment.NewLine &
                      "END")
      ' Met à jour les infos sur BOVIDE et BOV
      Enqueue("EXEC belterex.sp_SPTBAF_BOVIDE_ANRG;")
      ' Runs after the BOVIDE refresh, so both tables are rebuilt from the new view straight away.
      ' Each procedure ends by calling stats.sp_Reload_TAUREAUX_POTENTIELS, so that reload runs
      ' once per EXEC.
      Enqueue("EXEC belterex.sp_SPTBAF_BOV_ANRG;")
    End Sub

  End Class

End Namespace
