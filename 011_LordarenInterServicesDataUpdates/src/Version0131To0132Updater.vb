' Adds the invoice display view dbo.V_FAC_VISU_FACTURE and three procedures that read it, for
' version 131 to 132. The view is passed first, so when the statements run in the order given it
' exists before any procedure selects from it. Each procedure returns all view columns, filtered
' by invoice id, by third party, or by order number, year and organisation.
Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0131To0132Updater
  Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

  Public Sub New()
    MyBase.New(InterServicesDataWorker.NewInstance,
               New InterServicesDataChecker,
               131, 132)
  End Sub

  Protected Overrides Sub FillSqlCommands()
    Dim Sql As String

    ' WITH SCHEMABINDING requires the two-part names used here and blocks changes to FAC_FACTURE
    ' or FAC_MUSE_TITRE that would affect this view while it exists. It also forbids SELECT * in
    ' the view, hence the explicit column list. The LEFT JOIN keeps invoices that have no matching
    ' title, leaving NumTitre and DtTitre NULL for them.
    Sql = "CREATE VIEW dbo.V_FAC_VISU_FACTURE" & Environment.NewLine _
    & "WITH SCHEMABINDING" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "  SELECT fa.IdFacture," & Environment.NewLine _
    & "         fa.DtCreation," & Environment.NewLine _
    & "         fa.DtValeur," & Environment.NewLine _
    & "  " & vbTab & "     fa.CdCommande," & Environment.NewLine _
    & "         fa.CdComplCotisation," & Environment.NewLine _
    & "  " & vbTab & vbTab & " fa.TypeTiers," & Environment.NewLine _
    & "         fa.NumeroTiers," & Environment.NewLine _
    & "         fa.NumDetenteur," & Environment.NewLine _
    & "  " & vbTab & vbTab & " fa.CdOrganisme," & Environment.NewLine _
    & "         fa.TypeFacture," & Environment.NewLine _
    & "         fa.NumOrdre," & Environment.NewLine _
    & "         fa.Annee," & Environment.NewLine _
    & "         fa.CdPrestation," & Environment.NewLine _
    & "         fa.Statut," & Environment.NewLine _
    & "         fa.TotalTTC," & Environment.NewLine _
    & "         fa.TotalPaye," & Environment.NewLine _
    & "         fa.ResteAPayer," & Environment.NewLine _
    & "         fa.DtMiseEnFact," & Environment.NewLine _
    & "         fa.CdDemandeFact," & Environment.NewLine _
    & "         fa.DtLimitePaiement," & Environment.NewLine _
    & "         fa.Annule," & Environment.NewLine _
    & "         fa.MoisCL," & Environment.NewLine _
    & "         ti.NumTitre," & Environment.NewLine _
    & "         ti.DtTitre" & Environment.NewLine _
    & "  FROM dbo.FAC_FACTURE fa" & Environment.NewLine _
    & "  LEFT JOIN dbo.FAC_MUSE_TITRE ti ON fa.CdMuseTitre=ti.IdMuseTitre"
    Me.EnqueueWithInfo(Sql)

    ' Returns every view row with that IdFacture, or an empty result when the id is unknown.
    Sql = "CREATE PROCEDURE dbo.sp_get_V_FAC_VISU_FACTURE" & Environment.NewLine _
    & "       @IdFacture int" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & "     SELECT *" & Environment.NewLine _
    & "     FROM dbo.V_FAC_VISU_FACTURE" & Environment.NewLine _
    & "     WHERE IdFacture=@IdFacture" & Environment.NewLine _
    & "END"
    Me.EnqueueWithInfo(Sql)

    ' Annee is char(2), so the ORDER BY sorts years as text, for example '24' before '23'. Within
    ' a year, rows are ordered by DtCreation, newest first.
    Sql = "CREATE PROCEDURE dbo.sp_getcol_V_FAC_VISU_FACTURE_Tiers" & Environment.NewLine _
    & "       @TypeTiers int," & Environment.NewLine _
    & "       @NumeroTiers varchar(16)" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & "     SELECT *" & Environment.NewLine _
    & "     FROM dbo.V_FAC_VISU_FACTURE" & Environment.NewLine _
    & "     WHERE (TypeTiers=@TypeTiers) AND (NumeroTiers=@NumeroTiers)" & Environment.NewLine _
    & "     ORDER BY Annee DESC, DtCreation DESC" & Environment.NewLine _
    & "END"
    Me.EnqueueWithInfo(Sql)

    ' Nothing here limits the result to one row: if several invoices share NumOrdre, Annee and
    ' CdOrganisme, all of them are returned.
    Sql = "CREATE PROCEDURE dbo.sp_get_V_FAC_VISU_FACTURE_NumAnneeOrganisme" & Environment.NewLine _
    & "       @NumOrdre smallint," & Environment.NewLine _
    & "       @Annee char(2)," & Environment.NewLine _
    & "       @CdOrganisme char(5)" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & "BEGIN" & Environment.NewLine _
    & "     SELECT *" & Environment.NewLine _
    & "     FROM dbo.V_FAC_VISU_FACTURE" & Environment.NewLine _
    & "     WHERE ((NumOrdre=@NumOrdre) AND (Annee=@Annee) AND (CdOrganisme=@CdOrganisme))" & Environment.NewLine _
    & "END"
    Me.EnqueueWithInfo(Sql)

  End Sub

End Class
End Namespace
