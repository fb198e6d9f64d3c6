' Redefines two existing views that combine sheep and goat census figures, read through the
' EDE.belterex names, with holder details from dbo.V_TIERS_Cheptel_DernierDetenteur. The
' constructor passes a worker, a checker and the version pair 129 to 130 to the base updater.
' FillSqlCommands then hands the base class one ALTER VIEW batch per view. Both batches build the
' same select list and differ only in their census source and in how they filter rows.
Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0129To0130Updater
  Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

  Public Sub New()
    ' The numbers 129 and 130 repeat the pair in the class name, and the next updater in this set
    ' starts from 130.
    MyBase.New(InterServicesDataWorker.NewInstance,
               New InterServicesDataChecker,
               129, 130)
  End Sub

  ''' <summary>
  ''' Each view goes in its own string because SQL Server requires ALTER VIEW to be the only
  ''' statement in its batch. The tabs, blank lines and inner comment only shape the stored view
  ''' text and have no effect on the result.
  ''' </summary>
  Protected Overrides Sub FillSqlCommands()
    Dim Sql As String

    ' ALTER VIEW needs the view to exist already and replaces its whole definition. EDE.belterex
    ' names point to another database on the same server, which must be reachable when the view is
    ' altered and queried. The join to V_ELEVEURS_OC_ACTIFS only filters, because none of its
    ' columns are selected. Herds absent from it are dropped, and a herd with several rows there
    ' appears once per row.
    Sql = "ALTER VIEW dbo.V_IPA_OVICAP" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & Environment.NewLine _
    & "  /* Utilisation pour import données élevage dans BELLEMEX */" & Environment.NewLine _
    & Environment.NewLine _
    & "  SELECT roc.AnneeBDNI AS Annee," & Environment.NewLine _
    & "         roc.OvinsLaitReproducteurs," & Environment.NewLine _
    & "  " & vbTab & vbTab & " roc.OvinsViandeReproducteurs," & Environment.NewLine _
    & "         roc.OvinsReproducteurs," & Environment.NewLine _
    & "         roc.OvinsLaitAnneePassee," & Environment.NewLine _
    & "         roc.OvinsViandeAnneePassee," & Environment.NewLine _
    & "         roc.OvinsAnneePasse," & Environment.NewLine _
    & "         roc.OvinsEngraissesAnneePassee," & Environment.NewLine _
    & "         roc.CaprinsLaitReproducteurs," & Environment.NewLine _
    & "  " & vbTab & vbTab & " roc.CaprinsViandeReproducteurs," & Environment.NewLine _
    & "         roc.CaprinsReproducteurs," & Environment.NewLine _
    & "         roc.CaprinsLaitAnneePassee," & Environment.NewLine _
    & "         roc.CaprinsViandeAnneePassee," & Environment.NewLine _
    & "         roc.CaprinsAnneePasse," & Environment.NewLine _
    & "         roc.CaprinsEngraissesAnneePassee," & Environment.NewLine _
    & "         det.NumCheptel," & Environment.NewLine _
    & "         det.NumDetenteur," & Environment.NewLine _
    & "         det.CodeOctave," & Environment.NewLine _
    & "         det.ExternalTableId," & Environment.NewLine _
    & "         det.Siren," & Environment.NewLine _
    & "         det.Numagrin" & Environment.NewLine _
    & "  FROM EDE.belterex.V_RECENSEMENT_OC roc" & Environment.NewLine _
    & "  INNER JOIN dbo.V_TIERS_Cheptel_DernierDetenteur det" & Environment.NewLine _
    & "    ON ((roc.CpCheptel=det.PaysCheptel) AND (roc.Cheptel=det.NumCheptel))" & Environment.NewLine _
    & "  INNER JOIN EDE.belterex.V_ELEVEURS_OC_ACTIFS act" & Environment.NewLine _
    & "    ON ((roc.CpCheptel=act.CpCheptel) AND (roc.Cheptel=act.Cheptel));"
    Me.EnqueueWithInfo(Sql)

    ' Unlike V_IPA_OVICAP, this view has no join to V_ELEVEURS_OC_ACTIFS, so herds missing from
    ' that view are kept. Rows whose AnneeBDNI is NULL are dropped instead, and the year is still
    ' exposed as Annee. The inner join to V_TIERS_Cheptel_DernierDetenteur still drops herds with
    ' no holder row and repeats a herd once per matching holder row.
    Sql = "ALTER VIEW dbo.V_DERNIER_IPA_OVICAP" & Environment.NewLine _
    & "AS" & Environment.NewLine _
    & Environment.NewLine _
    & "  /* Utilisation pour import données élevage dans BELLEMEX */" & Environment.NewLine _
    & Environment.NewLine _
    & "  SELECT roc.AnneeBDNI AS Annee," & Environment.NewLine _
    & "         roc.OvinsLaitReproducteurs," & Environment.NewLine _
    & "  " & vbTab & vbTab & " roc.OvinsViandeReproducteurs," & Environment.NewLine _
    & "         roc.OvinsReproducteurs," & Environment.NewLine _
    & "         roc.OvinsLaitAnneePassee," & Environment.NewLine _
    & "         roc.OvinsViandeAnneePassee," & Environment.NewLine _
    & "         roc.OvinsAnneePasse," & Environment.NewLine _
    & "         roc.OvinsEngraissesAnneePassee," & Environment.NewLine _
    & "         roc.CaprinsLaitReproducteurs," & Environment.NewLine _
    & "  " & vbTab & vbTab & " roc.CaprinsViandeReproducteurs," & Environment.NewLine _
    & "         roc.CaprinsReproducteurs," & Environment.NewLine _
    & "         roc.CaprinsLaitAnneePassee," & Environment.NewLine _
    & "         roc.CaprinsViandeAnneePassee," & Environment.NewLine _
    & "         roc.CaprinsAnneePasse," & Environment.NewLine _
    & "         roc.CaprinsEngraissesAnneePassee," & Environment.NewLine _
    & "         det.NumCheptel," & Environment.NewLine _
    & "         det.NumDetenteur," & Environment.NewLine _
    & "         det.CodeOctave," & Environment.NewLine _
    & "         det.ExternalTableId," & Environment.NewLine _
    & "         det.Siren," & Environment.NewLine _
    & "         det.Numagrin" & Environment.NewLine _
    & "  FROM EDE.belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT roc" & Environment.NewLine _
    & "  INNER JOIN dbo.V_TIERS_Cheptel_DernierDetenteur det" & Environment.NewLine _
    & "     ON ((roc.CpCheptel=det.PaysCheptel) AND (roc.Cheptel=det.NumCheptel))" & Environment.NewLine _
    & "  WHERE roc.AnneeBDNI IS NOT NULL;"
    ' The two view definitions do not read each other, so swapping the two batches would not
    ' change either view's result.
    Me.EnqueueWithInfo(Sql)

  End Sub

End Class
End Namespace
