' Recreates two procedures that list the slips and the invoices still available for an account
' slip, filtered by a special-type pattern matched with LIKE against the article references. Each
' one is dropped first and then created again. Both work the same way: a grouped subquery finds
' distinct slip or invoice ids that have at least one article whose reference type matches. That
' subquery is joined back to the base table, which is filtered and ordered.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0042To0043Updater
    Inherits BaseSqlServerUpdater
    Public Sub New()
        ' Version pair 42 to 43, with the same worker and checker setup as the other steps.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 42, 43)
    End Sub

    Protected Overrides Sub FillSqlCommands()
        ' The procedure is dropped before it is created, because CREATE PROCEDURE fails when the
        ' name is already taken.
        Me.EnqueueDropProcedure("dbo.sp_getcol_FAC_BORDEREAU_DisponibleATM", True)
        ' The subquery chains payment, article, tariff and reference rows (the reference through a
        ' three-column key) and keeps only references whose TypeSpecial matches the pattern. GROUP
        ' BY turns a slip with several matching payments into a single id, and HAVING removes
        ' payments with no slip. The outer filter then keeps slips not yet attached to an account
        ' slip, for the given organisme and year, validated on or before @DtMaxBordereau. A NULL
        ' DtValidation fails that comparison, so unvalidated slips are excluded. @TypeSpecial is
        ' varchar(6), which leaves room for wildcards; for example, 'CVO%' matches all four CVO
        ' codes and 'CVOB' matches one.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_BORDEREAU_DisponibleATM" & System.Environment.NewLine & _
                           "       @CdOrganisme char(5)," & System.Environment.NewLine & _
                           "       @AnneeCompta char(2)," & System.Environment.NewLine & _
                           "       @DtMaxBordereau datetime," & System.Environment.NewLine & _
                           "       @TypeSpecial varchar(6)" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     SELECT bo.*" & System.Environment.NewLine & _
                           "     FROM dbo.FAC_BORDEREAU bo" & System.Environment.NewLine & _
                           "     INNER JOIN (SELECT p.CdBordereau" & System.Environment.NewLine & _
                           "                 FROM ((dbo.FAC_PAIEMENT p" & System.Environment.NewLine & _
                           "                 INNER JOIN dbo.FAC_ARTICLE a" & System.Environment.NewLine & _
                           "                 ON p.CdFacture = a.CdFacture)" & System.Environment.NewLine & _
                           "                 INNER JOIN dbo.FAC_TARIF_ARTICLE t" & System.Environment.NewLine & _
                           "                 ON a.CdTarifArticle = t.IdTarifArticle)" & System.Environment.NewLine & _
                           "                 INNER JOIN dbo.FAC_REFERENCE_ARTICLES r" & System.Environment.NewLine & _
                           "                 ON ((t.CdReference = r.IdReference) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdCategorie = r.CdCategorie))" & System.Environment.NewLine & _
                           "                 WHERE ((r.TypeSpecial LIKE @TypeSpecial))" & System.Environment.NewLine & _
                           "                 GROUP BY p.CdBordereau" & System.Environment.NewLine & _
                           "                 HAVING ((p.CdBordereau IS NOT NULL))) AS BordDispo" & System.Environment.NewLine & _
                           "     ON bo.IdBordereau = BordDispo.CdBordereau" & System.Environment.NewLine & _
                           "     WHERE ((bo.CdBordereauATM Is Null)" & System.Environment.NewLine & _
                           "        AND (bo.CdOrganisme=@CdOrganisme)" & System.Environment.NewLine & _
                           "        AND (bo.AnneeCompta=@AnneeCompta)" & System.Environment.NewLine & _
                           "        AND (bo.DtValidation<=@DtMaxBordereau))" & System.Environment.NewLine & _
                           "     ORDER BY bo.NumOrdre ASC;" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "END")


        ' Same drop-then-create sequence as above, under this procedure's own name, which callers
        ' must use exactly as written.
        Me.EnqueueDropProcedure("dbo.sp_getcol_FAC_FACTURE_DisponilbeATM", True)
        ' Candidate invoices come from the V_FAC_FACTURE view. An invoice qualifies when it has a
        ' title number, ResteAPayer is 0, it is not attached to an account slip, Annule is 0, and
        ' at least one of its articles has a reference matching the pattern. GROUP BY keeps an
        ' invoice with several matching articles to one id. The join back to FAC_FACTURE returns
        ' the table's own columns, and only then are the title year and organisme applied. Results
        ' are ordered by NumTitre.
        Me.EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_DisponilbeATM" & System.Environment.NewLine & _
                           "       @CdOrganisme char(5)," & System.Environment.NewLine & _
                           "       @AnneeTitre char(2)," & System.Environment.NewLine & _
                           "       @TypeSpecial varchar(6)" & System.Environment.NewLine & _
                           "AS" & System.Environment.NewLine & _
                           "BEGIN" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "     SELECT fa.*" & System.Environment.NewLine & _
                           "     FROM (SELECT f.IdFacture" & System.Environment.NewLine & _
                           "           FROM dbo.V_FAC_FACTURE f" & System.Environment.NewLine & _
                           "           INNER JOIN ((dbo.FAC_ARTICLE a" & System.Environment.NewLine & _
                           "           INNER JOIN dbo.FAC_TARIF_ARTICLE t" & System.Environment.NewLine & _
                           "           ON a.CdTarifArticle = t.IdTarifArticle)" & System.Environment.NewLine & _
                           "           INNER JOIN dbo.FAC_REFERENCE_ARTICLES r" & System.Environment.NewLine & _
                           "           ON (t.CdReference = r.IdReference) AND (t.CdOrganisme = r.CdOrganisme) AND (t.CdCategorie = r.CdCategorie))" & System.Environment.NewLine & _
                           "           ON f.IdFacture = a.CdFacture" & System.Environment.NewLine & _
                           "           WHERE ((r.TypeSpecial LIKE @TypeSpecial) AND (f.NumTitre IS NOT NULL) AND (f.ResteAPayer=0) AND (f.CdBordereauATM IS NULL) AND (f.Annule=0))" & System.Environment.NewLine & _
                           "           GROUP BY f.IdFacture) AS FactDispo" & System.Environment.NewLine & _
                           "     INNER JOIN dbo.FAC_FACTURE fa" & System.Environment.NewLine & _
                           "     ON FactDispo.IdFacture = fa.IdFacture" & System.Environment.NewLine & _
                           "     WHERE ((fa.AnneeTitre=@AnneeTitre) AND (fa.CdOrganisme=@CdOrganisme))" & System.Environment.NewLine & _
                           "     ORDER BY fa.NumTitre;" & System.Environment.NewLine & _
                           System.Environment.NewLine & _
                           "END")

    End Sub
End Class
End Namespace
