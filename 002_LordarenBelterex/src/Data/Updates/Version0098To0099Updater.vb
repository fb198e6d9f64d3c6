' Moves the database schema from version 98 to 99 by queueing SQL statements for the base updater.
' It drops V_ELEVEURS_OC_DERNIER_RECENSEMENT first, redefines the two views it reads,
' V_RECENSEMENT_OC and V_MAX_RECENSEMENT_OC, and then creates it again on top of them. All three
' views use SCHEMABINDING, so the statements only succeed in this order: drop the dependent view,
' alter the views it depends on, then recreate it.
Option Strict On
Option Explicit On
Option Infer Off

Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

  ''' <summary>
  ''' Friend, so only this assembly can use it. Its own logic is limited to the version pair passed
  ''' to the base constructor and the SQL queued by FillSqlCommands.
  ''' </summary>
  Friend NotInheritable Class Version0098To0099Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
      ' Hands the base updater a fresh worker from BelterexDataWorker.NewInstance, a new
      ' BelterexDataChecker, and 98 and 99 as the source and target versions.
      MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 98, 99)
    End Sub

    ''' <summary>
    ''' Overrides the base hook that supplies this step's statements, enqueued in dependency order:
    ''' drop the dependent view, alter the views it reads, recreate it.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
      ' Dropped before the ALTER VIEW statements because it is schema-bound to both views they
      ' change; SQL Server rejects altering a view that a schema-bound view references, so moving
      ' this line later would make those statements fail.
      EnqueueDropView("belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT", True)
      ' Redefines the per-year view. The innermost select reads belterex.ROC, and PIVOT sums
      ' Effectif into one column per listed Categorie, grouping by every other selected column,
      ' ModeNotif included. A category missing for a row comes back NULL, so ISNULL turns it into
      ' 0 and keeps the Ovins and Caprins totals from becoming NULL. The outer GROUP BY then
      ' merges rows that differ only in ModeNotif and keeps MAX(ModeNotif): EFOLAN 10 under one
      ' mode and EFOVAN 5 under another become one row with 10, 5 and OvinsAnneePasse 15.
      ' CampagneRecensement is Annee plus one, as char(4).
      EnqueueWithInfo("ALTER VIEW belterex.V_RECENSEMENT_OC" & Environment.NewLine _
                  & "WITH SCHEMABINDING" & Environment.NewLine _
                  & "AS" & Environment.NewLine _
                  & Environment.NewLine _
                  & "  SELECT Rec.CpCheptel AS CpCheptel," & Environment.NewLine _
                  & "         Rec.Cheptel AS Cheptel," & Environment.NewLine _
                  & "         Rec.Annee AS AnneeBDNI," & Environment.NewLine _
                  & "         CONVERT(char(4),(Rec.Annee + 1)) AS CampagneRecensement," & Environment.NewLine _
                  & "         MAX(Rec.ModeNotif) AS ModeNotif," & Environment.NewLine _
                  & "         SUM(Rec.OvinsLaitAnneePassee) AS OvinsLaitAnneePassee," & Environment.NewLine _
                  & "         SUM(Rec.OvinsViandeAnneePassee) AS OvinsViandeAnneePassee," & Environment.NewLine _
                  & "         SUM(Rec.OvinsAnneePasse) AS OvinsAnneePasse," & Environment.NewLine _
                  & "         SUM(Rec.OvinsLaitReproducteurs) AS OvinsLaitReproducteurs," & Environment.NewLine _
                  & "         SUM(Rec.OvinsViandeReproducteurs) AS OvinsViandeReproducteurs," & Environment.NewLine _
                  & "         SUM(Rec.OvinsReproducteurs) AS OvinsReproducteurs," & Environment.NewLine _
                  & "         SUM(Rec.OvinsEngraissesAnneePassee) AS OvinsEngraissesAnneePassee," & Environment.NewLine _
                  & "         SUM(Rec.CaprinsLaitAnneePassee) AS CaprinsLaitAnneePassee," & Environment.NewLine _
                  & "         SUM(Rec.CaprinsViandeAnneePassee) AS CaprinsViandeAnneePassee," & Environment.NewLine _
                  & "         SUM(Rec.CaprinsAnneePasse) AS CaprinsAnneePasse," & Environment.NewLine _
                  & "         SUM(Rec.CaprinsLaitReproducteurs) AS CaprinsLaitReproducteurs," & Environment.NewLine _
                  & "         SUM(Rec.CaprinsViandeReproducteurs) AS CaprinsViandeReproducteurs," & Environment.NewLine _
                  & "         SUM(Rec.CaprinsReproducteurs) AS CaprinsReproducteurs," & Environment.NewLine _
                  & "         SUM(Rec.CaprinsEngraissesAnneePassee) AS CaprinsEngraissesAnneePassee" & Environment.NewLine _
                  & "  FROM (" & Environment.NewLine _
                  & "    SELECT CpCheptel," & Environment.NewLine _
                  & "         Cheptel," & Environment.NewLine _
                  & "         Annee," & Environment.NewLine _
                  & "         ModeNotif," & Environment.NewLine _
                  & "         ISNULL([EFOLAN],0) AS OvinsLaitAnneePassee," & Environment.NewLine _
                  & "         ISNULL([EFOVAN],0) AS OvinsViandeAnneePassee," & Environment.NewLine _
                  & "         (ISNULL([EFOLAN],0)+ISNULL([EFOVAN],0)) AS OvinsAnneePasse," & Environment.NewLine _
                  & "         ISNULL([REOLAN],0) AS OvinsLaitReproducteurs," & Environment.NewLine _
                  & "         ISNULL([REOVAN],0) AS OvinsViandeReproducteurs," & Environment.NewLine _
                  & "         (ISNULL([REOLAN],0)+ISNULL([REOVAN],0)) AS OvinsReproducteurs," & Environment.NewLine _
                  & "         ISNULL([EFOEAP],0) AS OvinsEngraissesAnneePassee," & Environment.NewLine _
                  & "         ISNULL([EFCAAN],0) AS CaprinsLaitAnneePassee," & Environment.NewLine _
                  & "         ISNULL([EFCVAN],0) AS CaprinsViandeAnneePassee," & Environment.NewLine _
                  & "         (ISNULL([EFCAAN],0)+ISNULL([EFCVAN],0)) AS CaprinsAnneePasse," & Environment.NewLine _
                  & "         ISNULL([RECAAN],0) AS CaprinsLaitReproducteurs," & Environment.NewLine _
                  & "         ISNULL([RECVAN],0) AS CaprinsViandeReproducteurs," & Environment.NewLine _
                  & "         (ISNULL([RECAAN],0)+ISNULL([RECVAN],0)) AS CaprinsReproducteurs," & Environment.NewLine _
                  & "         ISNULL([EFCEAP],0) AS CaprinsEngraissesAnneePassee" & Environment.NewLine _
                  & "    FROM" & Environment.NewLine _
                  & "      (SELECT CpCheptel," & Environment.NewLine _
                  & "            Cheptel," & Environment.NewLine _
                  & "            Annee," & Environment.NewLine _
                  & "            ModeNotif," & Environment.NewLine _
                  & "            Categorie," & Environment.NewLine _
                  & "            Effectif" & Environment.NewLine _
                  & "       FROM belterex.ROC" & Environment.NewLine _
                  & "      ) AS Recensement" & Environment.NewLine _
                  & "    PIVOT (Sum(Effectif) FOR Categorie" & Environment.NewLine _
                  & "           IN ([EFOLAN]," & Environment.NewLine _
                  & "               [EFOVAN]," & Environment.NewLine _
                  & "               [REOLAN]," & Environment.NewLine _
                  & "               [REOVAN]," & Environment.NewLine _
                  & "               [EFOEAP]," & Environment.NewLine _
                  & "               [EFCAAN]," & Environment.NewLine _
                  & "               [EFCVAN]," & Environment.NewLine _
                  & "               [RECAAN]," & Environment.NewLine _
                  & "               [RECVAN]," & Environment.NewLine _
                  & "               [EFCEAP])" & Environment.NewLine _
                  & "          ) AS Pvt" & Environment.NewLine _
                  & "  ) AS Rec" & Environment.NewLine _
                  & "  GROUP BY Rec.Cheptel, Rec.CpCheptel, Rec.Annee")

      ' Gives the latest census year per Cheptel; CpCheptel plays no part in the grouping. Schema
      ' binding requires the two-part name belterex.ROC.
      EnqueueWithInfo("ALTER VIEW belterex.V_MAX_RECENSEMENT_OC" & Environment.NewLine _
                  & "WITH SCHEMABINDING" & Environment.NewLine _
                  & "AS" & Environment.NewLine _
                  & "  SELECT Cheptel," & Environment.NewLine _
                  & "         Max(Annee) AS MaxAnneeBDNI" & Environment.NewLine _
                  & "  FROM belterex.ROC" & Environment.NewLine _
                  & "  GROUP BY Cheptel;")

      ' Rebuilt last, once both views it reads have their new definitions. Every row of
      ' V_ELEVEURS_OC_ACTIFS is kept: the first LEFT JOIN finds the latest AnneeBDNI for its
      ' Cheptel and the second fetches that year's row, so a Cheptel with no ROC data keeps NULL
      ' figures. Both joins match on Cheptel alone. SQL Server accepts ORDER BY in a view only
      ' together with TOP, and here the TOP also caps the output at 100000 rows; callers that
      ' select from the view still need their own ORDER BY to get a guaranteed order.
      EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT" & Environment.NewLine _
                  & "WITH SCHEMABINDING" & Environment.NewLine _
                  & "AS" & Environment.NewLine _
                  & Environment.NewLine _
                  & "  SELECT TOP(100000)" & Environment.NewLine _
                  & "         el.Departement," & Environment.NewLine _
                  & "         el.CpCheptel," & Environment.NewLine _
                  & "         el.Cheptel," & Environment.NewLine _
                  & "         el.TDDebPrOvin," & Environment.NewLine _
                  & "         el.TDDebPrCaprin," & Environment.NewLine _
                  & "         el.Productions," & Environment.NewLine _
                  & "         el.CpIndic," & Environment.NewLine _
                  & "         el.Indic," & Environment.NewLine _
                  & "         el.TDDebAff," & Environment.NewLine _
                  & "         el.TDFinAff," & Environment.NewLine _
                  & "         rec.AnneeBDNI," & Environment.NewLine _
                  & "         rec.CampagneRecensement," & Environment.NewLine _
                  & "         rec.ModeNotif," & Environment.NewLine _
                  & "         rec.OvinsLaitAnneePassee," & Environment.NewLine _
                  & "         rec.OvinsViandeAnneePassee," & Environment.NewLine _
                  & "         rec.OvinsAnneePasse," & Environment.NewLine _
                  & "         rec.OvinsLaitReproducteurs," & Environment.NewLine _
                  & "         rec.OvinsViandeReproducteurs," & Environment.NewLine _
                  & "         rec.OvinsReproducteurs," & Environment.NewLine _
                  & "         rec.OvinsEngraissesAnneePassee," & Environment.NewLine _
                  & "         rec.CaprinsLaitAnneePassee," & Environment.NewLine _
                  & "         rec.CaprinsViandeAnneePassee," & Environment.NewLine _
                  & "         rec.CaprinsAnneePasse," & Environment.NewLine _
                  & "         rec.CaprinsLaitReproducteurs," & Environment.NewLine _
                  & "         rec.CaprinsViandeReproducteurs," & Environment.NewLine _
                  & "         rec.CaprinsReproducteurs," & Environment.NewLine _
                  & "         rec.CaprinsEngraissesAnneePassee" & Environment.NewLine _
                  & "   FROM (belterex.V_ELEVEURS_OC_ACTIFS el" & Environment.NewLine _
                  & "   LEFT JOIN belterex.V_MAX_RECENSEMENT_OC mr" & Environment.NewLine _
                  & "   ON el.Cheptel = mr.Cheptel)" & Environment.NewLine _
                  & "   LEFT JOIN belterex.V_RECENSEMENT_OC rec" & Environment.NewLine _
                  & "   ON (mr.MaxAnneeBDNI = rec.AnneeBDNI AND mr.Cheptel = rec.Cheptel)" & Environment.NewLine _
                  & "   ORDER BY el.Cheptel ASC;")

    End Sub

  End Class

End Namespace
