' Moves the inter-services database from version 123 to 124 using only data changes, with no
' schema changes. It empties the octave tables, clears FAC_TARIF_ARTICLE.IdentifiantTechnique and
' runs dbo.sp_Reload_TIERS. It then removes the Muse tracking rows for the CAI and CAR accounting
' codes and resets their FAC_MUSE_TITRE rows.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0123To0124Updater
   Inherits BaseSqlServerUpdater

   Public Sub New()
      ' The version pair 123 and 124 makes this step follow Version0122To0123Updater.
      MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 123, 124)
   End Sub

   Protected Overrides Sub FillSqlCommands()

      ' ========================================================================
      ' Vidage des tables octave
      ' ========================================================================
      Me.EnqueueTruncateTable("octave.ACTOR")
      ' Every octave table is emptied outright rather than filtered. TRUNCATE TABLE fails on a
      ' table that a foreign key references.
      Me.EnqueueTruncateTable("octave.ENTERPRISE")
      Me.EnqueueTruncateTable("octave.ENTERPRISE_ADRESSE")
      Me.EnqueueTruncateTable("octave.HISTORY")
      Me.EnqueueTruncateTable("octave.PRODUCT")
      Me.EnqueueTruncateTable("octave.SUIVI_MAJ")
      Me.EnqueueTruncateTable("octave.TARIF_PRODUIT")

      ' ========================================================================
      ' Vidage de l'IdentifiantTechnique de FAC_TARIF_ARTICLE
      ' ========================================================================
      Me.Enqueue("UPDATE dbo.FAC_TARIF_ARTICLE SET IdentifiantTechnique=NULL;")

      ' ========================================================================
      ' Rechargement des TIERS.
      ' ========================================================================
      Me.Enqueue("EXEC dbo.sp_Reload_TIERS;")

      ' ========================================================================
      ' Suppression de la traçabilité Muse pour la comptabilité CAI
      ' ========================================================================
      Me.Enqueue("DELETE FROM muse.MS_ENL WHERE CdComptabilite='CAI';")
      ' For each code, one DELETE runs per muse table, SUIVI_MAJ_MUSE included, and the CAR block
      ' below repeats the same list.
      Me.Enqueue("DELETE FROM muse.MS_PRD WHERE CdComptabilite='CAI';")
      Me.Enqueue("DELETE FROM muse.MS_PVE WHERE CdComptabilite='CAI';")
      Me.Enqueue("DELETE FROM muse.MS_RIB WHERE CdComptabilite='CAI';")
      Me.Enqueue("DELETE FROM muse.MS_TIE WHERE CdComptabilite='CAI';")
      Me.Enqueue("DELETE FROM muse.MS_TRG WHERE CdComptabilite='CAI';")
      Me.Enqueue("DELETE FROM muse.SUIVI_MAJ_MUSE WHERE CdComptabilite='CAI';")

      ' ========================================================================
      ' Suppression de la traçabilité Muse pour la comptabilité CAR
      ' ========================================================================
      Me.Enqueue("DELETE FROM muse.MS_ENL WHERE CdComptabilite='CAR';")
      Me.Enqueue("DELETE FROM muse.MS_PRD WHERE CdComptabilite='CAR';")
      Me.Enqueue("DELETE FROM muse.MS_PVE WHERE CdComptabilite='CAR';")
      Me.Enqueue("DELETE FROM muse.MS_RIB WHERE CdComptabilite='CAR';")
      Me.Enqueue("DELETE FROM muse.MS_TIE WHERE CdComptabilite='CAR';")
      Me.Enqueue("DELETE FROM muse.MS_TRG WHERE CdComptabilite='CAR';")
      Me.Enqueue("DELETE FROM muse.SUIVI_MAJ_MUSE WHERE CdComptabilite='CAR';")

      ' ========================================================================
      ' Correction de FAC_MUSE_TITRE
      ' ========================================================================
      Me.Enqueue("UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0, NATIER=NULL, COTIER=NULL WHERE CdComptabilite='CAI';")
      ' Sets IndicateurSynchroMuse back to 0 and clears NATIER and COTIER for CAR titles, as the
      ' previous line does for CAI. This matches the Muse tracking rows deleted above.
      Me.Enqueue("UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0, NATIER=NULL, COTIER=NULL WHERE CdComptabilite='CAR';")
   End Sub

End Class
End Namespace
