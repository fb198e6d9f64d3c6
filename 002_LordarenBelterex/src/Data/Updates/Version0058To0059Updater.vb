' Moves the belterex database from step 58 to 59 by changing belterex.V_RECENSEMENT_OC, which
' turns category rows of belterex.ROC into one row of counts per Cheptel, CpCheptel and Annee.
' belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT is schema-bound and reads that view, and SQL Server
' refuses to alter a view while a schema-bound view depends on it. The dependent view is therefore
' dropped first, the pivot view altered, and the dependent view created again. The recreated view
' joins each V_ELEVEURS_OC_ACTIFS row to its V_MAX_RECENSEMENT_OC row and then to the matching
' year of V_RECENSEMENT_OC.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Built the same way as Version0057To0058Updater; only the number pair and the SQL differ.
    ''' </summary>
    Friend NotInheritable Class Version0058To0059Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Like the 57-to-58 constructor, it takes no arguments, so every instance is set up
        ''' identically.
        ''' </summary>
        Public Sub New()
            ' The first number, 58, equals the second number passed by Version0057To0058Updater,
            ' so the two updaters line up end to end.
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker(), 58, 59)
        End Sub

        ''' <summary>
        ''' The three statements must stay in this order. While the dependent view exists, ALTER
        ''' VIEW on the view it binds to is rejected, so the drop has to come first. CREATE VIEW has
        ''' to come last, because creating a schema-bound view checks every column it names, such as
        ''' ModeNotif and the count columns, against the current definition of V_RECENSEMENT_OC.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Removes the only view in this class that binds to V_RECENSEMENT_OC, which unblocks
            ' the ALTER VIEW that follows. When it is recreated below, its rec columns are
            ' resolved against the new V_RECENSEMENT_OC definition. The True argument is passed
            ' through to EnqueueDropView unchanged.
            EnqueueDropView("belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT", True)

            ' Schema binding needs the two-part name belterex.ROC. It is required here because
            ' V_ELEVEURS_OC_DERNIER_RECENSEMENT is itself schema-bound and may only reference
            ' schema-bound views. PIVOT groups by every column it does not pivot, including
            ' ModeNotif, so one herd and year can produce several pivoted rows. The outer GROUP BY
            ' folds these into one row, summing the counts and keeping the highest ModeNotif.
            ' Example: EFOLAN 10 under one ModeNotif and EFOVAN 5 under another give one row with
            ' OvinsLaitAnneePassee 10, OvinsViandeAnneePassee 5 and OvinsAnneePasse 15. ISNULL
            ' turns an absent category into 0, so a missing EFOVAN leaves the total equal to
            ' EFOLAN rather than NULL. Categories not in the IN list are not counted at all.
            EnqueueWithInfo("ALTER VIEW belterex.V_RECENSEMENT_OC" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine & Environment.NewLine &
                            "  SELECT Rec.CpCheptel AS CpCheptel," & Environment.NewLine &
                            "         Rec.Cheptel AS Cheptel," & Environment.NewLine &
                            "         Rec.Annee AS Annee," & Environment.NewLine &
                            "         MAX(Rec.ModeNotif) AS ModeNotif," & Environment.NewLine &
                            "         SUM(Rec.OvinsLaitAnneePassee) AS OvinsLaitAnneePassee," & Environment.NewLine &
                            "         SUM(Rec.OvinsViandeAnneePassee) AS OvinsViandeAnneePassee," & Environment.NewLine &
                            "         SUM(Rec.OvinsAnneePasse) AS OvinsAnneePasse," & Environment.NewLine &
                            "         SUM(Rec.OvinsLaitReproducteurs) AS OvinsLaitReproducteurs," & Environment.NewLine &
                            "         SUM(Rec.OvinsViandeReproducteurs) AS OvinsViandeReproducteurs," & Environment.NewLine &
                            "         SUM(Rec.OvinsReproducteurs) AS OvinsReproducteurs," & Environment.NewLine &
                            "         SUM(Rec.OvinsEngraissesAnneePassee) AS OvinsEngraissesAnneePassee," & Environment.NewLine &
                            "         SUM(Rec.CaprinsLaitAnneePassee) AS CaprinsLaitAnneePassee," & Environment.NewLine &
                            "         SUM(Rec.CaprinsViandeAnneePassee) AS CaprinsViandeAnneePassee," & Environment.NewLine &
                            "         SUM(Rec.CaprinsAnneePasse) AS CaprinsAnneePasse," & Environment.NewLine &
                            "         SUM(Rec.CaprinsLaitReproducteurs) AS CaprinsLaitReproducteurs," & Environment.NewLine &
                            "         SUM(Rec.CaprinsViandeReproducteurs) AS CaprinsViandeReproducteurs," & Environment.NewLine &
                            "         SUM(Rec.CaprinsReproducteurs) AS CaprinsReproducteurs," & Environment.NewLine &
                            "         SUM(Rec.CaprinsEngraissesAnneePassee) AS CaprinsEngraissesAnneePassee" & Environment.NewLine &
                            "  FROM (" & Environment.NewLine &
                            "    SELECT CpCheptel," & Environment.NewLine &
                            "         Cheptel," & Environment.NewLine &
                            "         Annee," & Environment.NewLine &
                            "         ModeNotif," & Environment.NewLine &
                            "         ISNULL([EFOLAN],0) AS OvinsLaitAnneePassee," & Environment.NewLine &
                            "         ISNULL([EFOVAN],0) AS OvinsViandeAnneePassee," & Environment.NewLine &
                            "         (ISNULL([EFOLAN],0)+ISNULL([EFOVAN],0)) AS OvinsAnneePasse," & Environment.NewLine &
                            "         ISNULL([REOLAN],0) AS OvinsLaitReproducteurs," & Environment.NewLine &
                            "         ISNULL([REOVAN],0) AS OvinsViandeReproducteurs," & Environment.NewLine &
                            "         (ISNULL([REOLAN],0)+ISNULL([REOVAN],0)) AS OvinsReproducteurs," & Environment.NewLine &
                            "         ISNULL([EFOEAP],0) AS OvinsEngraissesAnneePassee," & Environment.NewLine &
                            "         ISNULL([EFCAAN],0) AS CaprinsLaitAnneePassee," & Environment.NewLine &
                            "         ISNULL([EFCVAN],0) AS CaprinsViandeAnneePassee," & Environment.NewLine &
                            "         (ISNULL([EFCAAN],0)+ISNULL([EFCVAN],0)) AS CaprinsAnneePasse," & Environment.NewLine &
                            "         ISNULL([RECAAN],0) AS CaprinsLaitReproducteurs," & Environment.NewLine &
                            "         ISNULL([RECVAN],0) AS CaprinsViandeReproducteurs," & Environment.NewLine &
                            "         (ISNULL([RECAAN],0)+ISNULL([RECVAN],0)) AS CaprinsReproducteurs," & Environment.NewLine &
                            "         ISNULL([EFCEAP],0) AS CaprinsEngraissesAnneePassee" & Environment.NewLine &
                            "    FROM" & Environment.NewLine &
                            "      (SELECT CpCheptel," & Environment.NewLine &
                            "            Cheptel," & Environment.NewLine &
                            "            Annee," & Environment.NewLine &
                            "            ModeNotif," & Environment.NewLine &
                            "            Categorie," & Environment.NewLine &
                            "            Effectif" & Environment.NewLine &
                            "       FROM belterex.ROC" & Environment.NewLine &
                            "      ) AS Recensement" & Environment.NewLine &
                            "    PIVOT (Sum(Effectif) FOR Categorie" & Environment.NewLine &
                            "           IN ([EFOLAN]," & Environment.NewLine &
                            "               [EFOVAN]," & Environment.NewLine &
                            "               [REOLAN]," & Environment.NewLine &
                            "               [REOVAN]," & Environment.NewLine &
                            "               [EFOEAP]," & Environment.NewLine &
                            "               [EFCAAN]," & Environment.NewLine &
                            "               [EFCVAN]," & Environment.NewLine &
                            "               [RECAAN]," & Environment.NewLine &
                            "               [RECVAN]," & Environment.NewLine &
                            "               [EFCEAP])" & Environment.NewLine &
                            "          ) AS Pvt" & Environment.NewLine &
                            "  ) AS Rec" & Environment.NewLine &
                            "  GROUP BY Rec.Cheptel, Rec.CpCheptel, Rec.Annee")


            ' TOP(100000) is what lets SQL Server accept ORDER BY inside a view; it also caps the
            ' view at 100000 rows, ordered by Cheptel. Both joins are LEFT JOINs, so every
            ' V_ELEVEURS_OC_ACTIFS row stays. One with no V_MAX_RECENSEMENT_OC row, or whose
            ' MaxAnnee has no V_RECENSEMENT_OC row, comes back with Annee, ModeNotif and all
            ' counts NULL. The last join matches on Cheptel and year but not CpCheptel. Two
            ' V_RECENSEMENT_OC rows that share Cheptel and Annee but differ in CpCheptel therefore
            ' repeat the V_ELEVEURS_OC_ACTIFS row. Schema binding requires this explicit column
            ' list.
            EnqueueWithInfo("CREATE VIEW belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine & Environment.NewLine &
                            "  SELECT TOP(100000)" & Environment.NewLine &
                            "         el.Departement," & Environment.NewLine &
                            "         el.CpCheptel," & Environment.NewLine &
                            "         el.Cheptel," & Environment.NewLine &
                            "         el.TDDebPrOvin," & Environment.NewLine &
                            "         el.TDDebPrCaprin," & Environment.NewLine &
                            "         el.Productions," & Environment.NewLine &
                            "         el.CpIndic," & Environment.NewLine &
                            "         el.Indic," & Environment.NewLine &
                            "         el.TDDebAff," & Environment.NewLine &
                            "         el.TDFinAff," & Environment.NewLine &
                            "         el.BcDefType," & Environment.NewLine &
                            "         rec.Annee," & Environment.NewLine &
                            "         rec.ModeNotif," & Environment.NewLine &
                            "         rec.OvinsLaitAnneePassee," & Environment.NewLine &
                            "         rec.OvinsViandeAnneePassee," & Environment.NewLine &
                            "         rec.OvinsAnneePasse," & Environment.NewLine &
                            "         rec.OvinsLaitReproducteurs," & Environment.NewLine &
                            "         rec.OvinsViandeReproducteurs," & Environment.NewLine &
                            "         rec.OvinsReproducteurs," & Environment.NewLine &
                            "         rec.OvinsEngraissesAnneePassee," & Environment.NewLine &
                            "         rec.CaprinsLaitAnneePassee," & Environment.NewLine &
                            "         rec.CaprinsViandeAnneePassee," & Environment.NewLine &
                            "         rec.CaprinsAnneePasse," & Environment.NewLine &
                            "         rec.CaprinsLaitReproducteurs," & Environment.NewLine &
                            "         rec.CaprinsViandeReproducteurs," & Environment.NewLine &
                            "         rec.CaprinsReproducteurs," & Environment.NewLine &
                            "         rec.CaprinsEngraissesAnneePassee" & Environment.NewLine &
                            "   FROM (belterex.V_ELEVEURS_OC_ACTIFS el" & Environment.NewLine &
                            "   LEFT JOIN belterex.V_MAX_RECENSEMENT_OC mr" & Environment.NewLine &
                            "   ON el.Cheptel = mr.Cheptel)" & Environment.NewLine &
                            "   LEFT JOIN belterex.V_RECENSEMENT_OC rec" & Environment.NewLine &
                            "   ON (mr.MaxAnnee = rec.Annee AND mr.Cheptel = rec.Cheptel)" & Environment.NewLine &
                            "   ORDER BY el.Cheptel ASC;")
        End Sub

    End Class

End Namespace
