' Moves the schema from version 45 to 46 by replacing four reader procedures over the filtered
' FAC_BILAN_CVO views. Each one is dropped before it is created, because CREATE PROCEDURE fails
' when the name already exists. Two return bilan rows whose parent facture or bordereau has no
' CdBordereauATM yet, and two return those whose parent is attached to a given CdBordereauATM. All
' four test the parent row's CdBordereauATM, never the bilan's own column.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0045To0046Updater
  Inherits BaseSqlServerUpdater

  ''' <summary>
  ''' Same worker and checker as the previous step, with the version pair 45 and 46.
  ''' </summary>
  Public Sub New()
    MyBase.New(InterServicesDataWorker.NewInstance(),
               New InterServicesDataChecker(),
               45, 46)
  End Sub

  Protected Overrides Sub FillSqlCommands()

    EnqueueDropProcedure("dbo.sp_getcol_V_FAC_BILAN_CVO_Bordereau_DisponibleATM", True)
    ' Returns bilan rows for bordereaux of the organisme and AnneeCompta that have no
    ' CdBordereauATM and were validated at or before @DtMaxBordereau, ordered by NumOrdre. A
    ' bordereau with NULL DtValidation is left out, because the comparison is not true.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Bordereau_DisponibleATM" & Environment.NewLine &
                    "       @CdOrganisme char(5)," & Environment.NewLine &
                    "       @AnneeCompta char(2)," & Environment.NewLine &
                    "       @DtMaxBordereau datetime" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    Environment.NewLine &
                    "     SELECT bil.*" & Environment.NewLine &
                    "     FROM dbo.FAC_BORDEREAU bo" & Environment.NewLine &
                    "     INNER JOIN dbo.V_FAC_BILAN_CVO_Bordereau bil" & Environment.NewLine &
                    "     ON bo.IdBordereau = bil.CdBordereau" & Environment.NewLine &
                    "     WHERE ((bo.CdBordereauATM Is Null)" & Environment.NewLine &
                    "        AND (bo.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                    "        AND (bo.DtValidation<=@DtMaxBordereau)" & Environment.NewLine &
                    "        AND (bo.AnneeCompta=@AnneeCompta))" & Environment.NewLine &
                    "     ORDER BY bo.NumOrdre ASC;" & Environment.NewLine &
                    Environment.NewLine &
                    "END")

    EnqueueDropProcedure("dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM", True)
    ' Applies the same facture conditions as the 44-to-45 list (NumTitre set, ResteAPayer 0, no
    ' CdBordereauATM, Annule 0) without the TypeSpecial filter, and returns the bilan rows instead
    ' of the factures.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_DisponibleATM" & Environment.NewLine &
                    "       @CdOrganisme char(5)," & Environment.NewLine &
                    "       @AnneeTitre char(2)" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    Environment.NewLine &
                    "     SELECT bil.*" & Environment.NewLine &
                    "     FROM dbo.V_FAC_FACTURE fa" & Environment.NewLine &
                    "     INNER JOIN dbo.V_FAC_BILAN_CVO_Facture bil" & Environment.NewLine &
                    "     ON fa.IdFacture = bil.CdFacture" & Environment.NewLine &
                    "     WHERE ((fa.AnneeTitre=@AnneeTitre)" & Environment.NewLine &
                    "        AND (fa.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                    "        AND (fa.NumTitre IS NOT NULL)" & Environment.NewLine &
                    "        AND (fa.ResteAPayer=0)" & Environment.NewLine &
                    "        AND (fa.CdBordereauATM IS NULL)" & Environment.NewLine &
                    "        AND (fa.Annule=0))" & Environment.NewLine &
                    "     ORDER BY fa.NumTitre ASC;" & Environment.NewLine &
                    Environment.NewLine &
                    "END")

    EnqueueDropProcedure("dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_BordereauATM", True)
    ' V_FAC_BILAN_CVO_Facture exposes no CdBordereauATM, AnneeTitre or NumTitre, so these
    ' unqualified names resolve to fa. Rows therefore follow the facture's attachment, sorted by
    ' year and then title number.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Facture_BordereauATM" & Environment.NewLine &
                    "       @CdBordereauATM int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    Environment.NewLine &
                    "     SELECT bil.*" & Environment.NewLine &
                    "     FROM dbo.FAC_FACTURE fa" & Environment.NewLine &
                    "     INNER JOIN dbo.V_FAC_BILAN_CVO_Facture bil" & Environment.NewLine &
                    "     ON fa.IdFacture = bil.CdFacture" & Environment.NewLine &
                    "     WHERE (CdBordereauATM=@CdBordereauATM)" & Environment.NewLine &
                    "     ORDER BY AnneeTitre ASC, NumTitre ASC" & Environment.NewLine &
                    "END")

    EnqueueDropProcedure("dbo.sp_getcol_V_FAC_BILAN_CVO_Bordereau_BordereauATM", True)
    ' Same pattern for bordereaux attached to @CdBordereauATM, with AnneeCompta and NumOrdre taken
    ' from bo because the view lacks them.
    EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_V_FAC_BILAN_CVO_Bordereau_BordereauATM" & Environment.NewLine &
                    "       @CdBordereauATM int" & Environment.NewLine &
                    "AS" & Environment.NewLine &
                    "BEGIN" & Environment.NewLine &
                    Environment.NewLine &
                    "     SELECT bil.*" & Environment.NewLine &
                    "     FROM dbo.FAC_BORDEREAU bo" & Environment.NewLine &
                    "     INNER JOIN dbo.V_FAC_BILAN_CVO_Bordereau bil" & Environment.NewLine &
                    "     ON bo.IdBordereau = bil.CdBordereau" & Environment.NewLine &
                    "     WHERE (bo.CdBordereauATM=@CdBordereauATM)" & Environment.NewLine &
                    "     ORDER BY AnneeCompta ASC, NumOrdre ASC;" & Environment.NewLine &
                    Environment.NewLine &
                    "END")

  End Sub

End Class
End Namespace
