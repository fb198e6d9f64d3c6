' Moves the InterServices database schema from version 156 to version 157 by handing an ordered
' series of SQL Server statements to the updater base class. The statements add two varchar
' columns, Siret and Numagrit, to dbo.TIERS, with one index each. They then carry those two
' columns through every view that exposes holder identifiers. Schema-bound views over TIERS are
' dropped and created again, while views that are not schema-bound are rewritten with ALTER VIEW.
' The order of the calls matters: dependent views are dropped before the view they bind to and
' created after it, and the ALTER statements come last because they read the recreated views.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Friend and NotInheritable, so it is visible only inside its assembly and cannot be derived
    ''' from. The only members it adds are its constructor and its override of FillSqlCommands.
    ''' </summary>
    Friend NotInheritable Class Version0156To0157Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Takes no arguments, so it can be created with a plain New. Each instance gets its own
        ''' worker from InterServicesDataWorker.NewInstance and its own new
        ''' InterServicesDataChecker.
        ''' </summary>
        Public Sub New()
            ' The numbers 156 and 157 match the from and to versions in the class name. They are
            ' the only thing in this class that ties the queued statements to a particular step of
            ' the schema history.
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 156, 157)
        End Sub

        ''' <summary>
        ''' Each call passes one statement to the base class, in sequence, and the sequence has a
        ''' reason. The chain of dependencies runs TIERS, then V_TIERS_DernierePeriode, then
        ''' V_TIERS_Cheptel_DernierDetenteur and V_TIERS_OCTAVE_DernierePeriode, then the IPA views.
        ''' Objects lower in that chain must not be dropped before the ones that bind to them, and
        ''' they must exist before anything that reads them is created or altered. Moving a
        ''' statement across that chain would make SQL Server reject it.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Siret is declared varchar(14). Every recreated or altered view selects t.Siret or
            ' det.Siret, so the column must exist before any of the view statements below.
            ' Otherwise creating the schema-bound views fails on an unknown column. The fifth
            ' argument, True, is passed the same way for both new columns.
            Me.EnqueueCreateColumn("dbo", "TIERS", "Siret", "varchar(14)", True)
            ' Numagrit is declared varchar(12). It has the same ordering requirement as Siret,
            ' because every view below selects it as well.
            Me.EnqueueCreateColumn("dbo", "TIERS", "Numagrit", "varchar(12)", True)

            ' Indexes the new Siret column under the name TIERS_idx9. Index names must be unique
            ' within a table, so any later index on TIERS needs a name not already taken by this
            ' one or TIERS_idx10. The fourth argument, "PRIMARY", matches the name of SQL Server's
            ' default filegroup.
            Me.EnqueueCreateIndex("dbo.TIERS", "TIERS_idx9", "Siret", "PRIMARY")
            ' Second index, named TIERS_idx10, on Numagrit. It is built with the same arguments as
            ' the Siret index except for its name and column.
            Me.EnqueueCreateIndex("dbo.TIERS", "TIERS_idx10", "Numagrit", "PRIMARY")

            ' V_TIERS_Cheptel_DernierDetenteur and V_TIERS_OCTAVE_DernierePeriode both read
            ' dbo.V_TIERS_DernierePeriode WITH SCHEMABINDING. SQL Server refuses to drop a view
            ' that a schema-bound view still references. For that reason both dependent views are
            ' dropped first and V_TIERS_DernierePeriode last. The second argument, True, is the
            ' same on all three drop calls.
            Me.EnqueueDropView("dbo.V_TIERS_Cheptel_DernierDetenteur", True)
            ' Second schema-bound dependent of V_TIERS_DernierePeriode. Its definition lists its
            ' columns explicitly, so it only exposes Siret and Numagrit once it is rebuilt with
            ' the new column list further down.
            Me.EnqueueDropView("dbo.V_TIERS_OCTAVE_DernierePeriode", True)
            ' Dropped last, once no schema-bound view refers to it any more. It is also the first
            ' view recreated below, because the other two bind to it.
            Me.EnqueueDropView("dbo.V_TIERS_DernierePeriode", True)

            ' For each (NumeroTiers, TypeTiers) pair, the view keeps only the TIERS rows whose
            ' DtDebActivite equals that pair's largest DtDebActivite. Example: a holder with three
            ' rows starting at D1 < D2 < D3 yields only the D3 row, and two rows sharing the
            ' maximum date both come through. Rows with a NULL DtDebActivite are ignored by MAX
            ' and fail the equality join, so a pair whose rows all have NULL start dates
            ' disappears from the view. WITH SCHEMABINDING requires the two-part name dbo.TIERS
            ' and an explicit column list, and it is what lets the next two views bind to this
            ' one.
            Me.EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_DernierePeriode" & Environment.NewLine &
                               "WITH SCHEMABINDING" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "  SELECT t.TypeTiers," & Environment.NewLine &
                               "         t.NumeroTiers," & Environment.NewLine &
                               "         t.ExternalTableId," & Environment.NewLine &
                               "         t.Denomination," & Environment.NewLine &
                               "         t.DenominationCourte," & Environment.NewLine &
                               "         t.Destinataire1," & Environment.NewLine &
                               "         t.Destinataire2," & Environment.NewLine &
                               "         t.ComplAdresse," & Environment.NewLine &
                               "         t.AdresseVoie," & Environment.NewLine &
                               "         t.DistribSpeciale," & Environment.NewLine &
                               "         t.CPostal," & Environment.NewLine &
                               "         t.Commune," & Environment.NewLine &
                               "         t.Pays," & Environment.NewLine &
                               "         t.Tel1," & Environment.NewLine &
                               "         t.Tel2," & Environment.NewLine &
                               "         t.Fax," & Environment.NewLine &
                               "         t.Mail," & Environment.NewLine &
                               "         t.NumDetenteur," & Environment.NewLine &
                               "         t.CodeOctave," & Environment.NewLine &
                               "         t.Siren," & Environment.NewLine &
                               "         t.Numagrin," & Environment.NewLine &
                               "         t.DtDebActivite," & Environment.NewLine &
                               "         t.DtFinActivite," & Environment.NewLine &
                               "         t.CategorieCheptelBovin," & Environment.NewLine &
                               "         t.Siret," & Environment.NewLine &
                               "         t.Numagrit" & Environment.NewLine &
                               "  FROM ((SELECT NumeroTiers," & Environment.NewLine &
                               "                TypeTiers," & Environment.NewLine &
                               "                Max(DtDebActivite) AS MaxDeDtDebActivite" & Environment.NewLine &
                               "         FROM dbo.TIERS" & Environment.NewLine &
                               "         GROUP BY NumeroTiers, TypeTiers" & Environment.NewLine &
                               "        ) AS MaxTiers" & Environment.NewLine &
                               "  INNER JOIN dbo.TIERS t" & Environment.NewLine &
                               "  ON (t.NumeroTiers = MaxTiers.NumeroTiers) AND (t.TypeTiers = MaxTiers.TypeTiers) AND (t.DtDebActivite = MaxTiers.MaxDeDtDebActivite));")

            ' Restricts the latest-period rows to TypeTiers = 1, renames NumeroTiers to NumCheptel
            ' and adds the constant 'FR' as PaysCheptel. Every IPA view below joins on CpCheptel =
            ' PaysCheptel and Cheptel = NumCheptel. A source row with a CpCheptel other than 'FR'
            ' therefore never finds a holder and is dropped by those inner joins. TOP(100) PERCENT
            ' is present because SQL Server accepts an ORDER BY inside a view definition only
            ' together with TOP. The view must be created after V_TIERS_DernierePeriode, since
            ' schema binding checks that the referenced view exists.
            Me.EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_Cheptel_DernierDetenteur" & Environment.NewLine &
                               "WITH SCHEMABINDING" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "  SELECT TOP(100) PERCENT" & Environment.NewLine &
                               "         t.TypeTiers," & Environment.NewLine &
                               "         'FR' AS PaysCheptel," & Environment.NewLine &
                               "         t.NumeroTiers AS NumCheptel," & Environment.NewLine &
                               "         t.ExternalTableId," & Environment.NewLine &
                               "         t.Denomination," & Environment.NewLine &
                               "         t.DenominationCourte," & Environment.NewLine &
                               "         t.Destinataire1," & Environment.NewLine &
                               "         t.Destinataire2," & Environment.NewLine &
                               "         t.ComplAdresse," & Environment.NewLine &
                               "         t.AdresseVoie," & Environment.NewLine &
                               "         t.DistribSpeciale," & Environment.NewLine &
                               "         t.CPostal," & Environment.NewLine &
                               "         t.Commune," & Environment.NewLine &
                               "         t.Pays," & Environment.NewLine &
                               "         t.Tel1," & Environment.NewLine &
                               "         t.Tel2," & Environment.NewLine &
                               "         t.Fax," & Environment.NewLine &
                               "         t.Mail," & Environment.NewLine &
                               "         t.NumDetenteur," & Environment.NewLine &
                               "         t.CodeOctave," & Environment.NewLine &
                               "         t.Siren," & Environment.NewLine &
                               "         t.Numagrin," & Environment.NewLine &
                               "         t.DtDebActivite," & Environment.NewLine &
                               "         t.DtFinActivite," & Environment.NewLine &
                               "         t.CategorieCheptelBovin," & Environment.NewLine &
                               "         t.Siret," & Environment.NewLine &
                               "         t.Numagrit" & Environment.NewLine &
                               "  FROM dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
                               "  WHERE t.TypeTiers=1" & Environment.NewLine &
                               "  ORDER BY NumeroTiers ASC")

            ' Keeps the latest-period rows that have a non-NULL CodeOctave, whatever their
            ' TypeTiers. Holders of different types can therefore appear side by side, sorted by
            ' TypeTiers and then NumeroTiers. It uses the same TOP(100) PERCENT allowance for
            ' ORDER BY and the same column list, Siret and Numagrit included, as
            ' V_TIERS_Cheptel_DernierDetenteur.
            Me.EnqueueWithInfo("CREATE VIEW dbo.V_TIERS_OCTAVE_DernierePeriode" & Environment.NewLine &
                               "WITH SCHEMABINDING" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "  SELECT TOP(100) PERCENT" & Environment.NewLine &
                               "         t.TypeTiers," & Environment.NewLine &
                               "         t.NumeroTiers," & Environment.NewLine &
                               "         t.ExternalTableId," & Environment.NewLine &
                               "         t.Denomination," & Environment.NewLine &
                               "         t.DenominationCourte," & Environment.NewLine &
                               "         t.Destinataire1," & Environment.NewLine &
                               "         t.Destinataire2," & Environment.NewLine &
                               "         t.ComplAdresse," & Environment.NewLine &
                               "         t.AdresseVoie," & Environment.NewLine &
                               "         t.DistribSpeciale," & Environment.NewLine &
                               "         t.CPostal," & Environment.NewLine &
                               "         t.Commune," & Environment.NewLine &
                               "         t.Pays," & Environment.NewLine &
                               "         t.Tel1," & Environment.NewLine &
                               "         t.Tel2," & Environment.NewLine &
                               "         t.Fax," & Environment.NewLine &
                               "         t.Mail," & Environment.NewLine &
                               "         t.NumDetenteur," & Environment.NewLine &
                               "         t.CodeOctave," & Environment.NewLine &
                               "         t.Siren," & Environment.NewLine &
                               "         t.Numagrin," & Environment.NewLine &
                               "         t.DtDebActivite," & Environment.NewLine &
                               "         t.DtFinActivite," & Environment.NewLine &
                               "         t.CategorieCheptelBovin," & Environment.NewLine &
                               "         t.Siret," & Environment.NewLine &
                               "         t.Numagrit" & Environment.NewLine &
                               "  FROM dbo.V_TIERS_DernierePeriode t" & Environment.NewLine &
                               "  WHERE t.CodeOctave IS NOT NULL" & Environment.NewLine &
                               "  ORDER BY TypeTiers ASC, NumeroTiers ASC")

            Me.EnqueueWithInfo("ALTER VIEW dbo.V_DERNIER_IPA_BOV" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               Environment.NewLine &
                               "  /* Utilisation pour import données élevage dans BELLEMEX */" & Environment.NewLine &
                               Environment.NewLine &
                               "  SELECT efm.Jour," & Environment.NewLine &
                               "         efm.Mois," & Environment.NewLine &
                               "         efm.Annee," & Environment.NewLine &
                               "         efm.Date," & Environment.NewLine &
                               "         efm.CpCheptel," & Environment.NewLine &
                               "         efm.Cheptel," & Environment.NewLine &
                               "         efm.MA_LA_0_3," & Environment.NewLine &
                               "         efm.MA_VI_0_3," & Environment.NewLine &
                               "         efm.MA_MI_0_3," & Environment.NewLine &
                               "         efm.MA_LA_3_6," & Environment.NewLine &
                               "         efm.MA_VI_3_6," & Environment.NewLine &
                               "         efm.MA_MI_3_6," & Environment.NewLine &
                               "         efm.MA_LA_6_12," & Environment.NewLine &
                               "         efm.MA_VI_6_12," & Environment.NewLine &
                               "         efm.MA_MI_6_12," & Environment.NewLine &
                               "         efm.MA_LA_12_18," & Environment.NewLine &
                               "         efm.MA_VI_12_18," & Environment.NewLine &
                               "         efm.MA_MI_12_18," & Environment.NewLine &
                               "         efm.MA_LA_18_24," & Environment.NewLine &
                               "         efm.MA_VI_18_24," & Environment.NewLine &
                               "         efm.MA_MI_18_24," & Environment.NewLine &
                               "         efm.MA_LA_24," & Environment.NewLine &
                               "         efm.MA_VI_24," & Environment.NewLine &
                               "         efm.MA_MI_24," & Environment.NewLine &
                               "         efm.GE_LA_0_3," & Environment.NewLine &
                               "         efm.GE_VI_0_3," & Environment.NewLine &
                               "         efm.GE_MI_0_3," & Environment.NewLine &
                               "         efm.GE_LA_3_6," & Environment.NewLine &
                               "         efm.GE_VI_3_6," & Environment.NewLine &
                               "         efm.GE_MI_3_6," & Environment.NewLine &
                               "         efm.GE_LA_6_12," & Environment.NewLine &
                               "         efm.GE_VI_6_12," & Environment.NewLine &
                               "         efm.GE_MI_6_12," & Environment.NewLine &
                               "         efm.GE_LA_12_18," & Environment.NewLine &
                               "         efm.GE_VI_12_18," & Environment.NewLine &
                               "         efm.GE_MI_12_18," & Environment.NewLine &
                               "         efm.GE_LA_18_24," & Environment.NewLine &
                               "         efm.GE_VI_18_24," & Environment.NewLine &
                               "         efm.GE_MI_18_24," & Environment.NewLine &
                               "         efm.GE_LA_24," & Environment.NewLine &
                               "         efm.GE_VI_24," & Environment.NewLine &
                               "         efm.GE_MI_24," & Environment.NewLine &
                               "         efm.VACHES_LA," & Environment.NewLine &
                               "         efm.VACHES_VI," & Environment.NewLine &
                               "         efm.VACHES_MI," & Environment.NewLine &
                               "         efm.GE_LA_TOT," & Environment.NewLine &
                               "         efm.MA_LA_TOT," & Environment.NewLine &
                               "         efm.GE_VI_TOT," & Environment.NewLine &
                               "         efm.MA_VI_TOT," & Environment.NewLine &
                               "         efm.GE_MI_TOT," & Environment.NewLine &
                               "         efm.MA_MI_TOT," & Environment.NewLine &
                               "         efm.GE_TOTAL," & Environment.NewLine &
                               "         efm.VA_TOTAL," & Environment.NewLine &
                               "         efm.MA_TOTAL," & Environment.NewLine &
                               "         efm.TOTAL_LA," & Environment.NewLine &
                               "         efm.TOTAL_VI," & Environment.NewLine &
                               "         efm.TOTAL_MI," & Environment.NewLine &
                               "         efm.TOTAL," & Environment.NewLine &
                               "         det.NumCheptel," & Environment.NewLine &
                               "         det.NumDetenteur," & Environment.NewLine &
                               "         det.CodeOctave," & Environment.NewLine &
                               "         det.ExternalTableId," & Environment.NewLine &
                               "         det.Siren," & Environment.NewLine &
                               "         det.Numagrin," & Environment.NewLine &
                               "         det.Siret," & Environment.NewLine &
                               "         det.Numagrit" & Environment.NewLine &
                               "  FROM EDE.stats.V_DERNIER_BOVINS_EFFECTIF_MOIS efm" & Environment.NewLine &
                               "  INNER JOIN dbo.V_TIERS_Cheptel_DernierDetenteur det" & Environment.NewLine &
                               "  ON ((efm.CpCheptel=det.PaysCheptel) AND (efm.Cheptel=det.NumCheptel));")

            ' Attaches the same eight holder columns to census figures from
            ' V_ELEVEURS_OC_DERNIER_RECENSEMENT. AnneeBDNI is exposed as Annee, and rows where it
            ' is NULL are filtered out. Herds without a matching holder are dropped by the inner
            ' join. The tab characters inside two select lines only change whitespace in the
            ' stored definition.
            Me.EnqueueWithInfo("ALTER VIEW dbo.V_DERNIER_IPA_OVICAP" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               Environment.NewLine &
                               "  /* Utilisation pour import données élevage dans BELLEMEX */" & Environment.NewLine &
                               Environment.NewLine &
                               "  SELECT roc.AnneeBDNI AS Annee," & Environment.NewLine &
                               "         roc.OvinsLaitReproducteurs," & Environment.NewLine &
                               "  " & vbTab & vbTab & " roc.OvinsViandeReproducteurs," & Environment.NewLine &
                               "         roc.OvinsReproducteurs," & Environment.NewLine &
                               "         roc.OvinsLaitAnneePassee," & Environment.NewLine &
                               "         roc.OvinsViandeAnneePassee," & Environment.NewLine &
                               "         roc.OvinsAnneePasse," & Environment.NewLine &
                               "         roc.OvinsEngraissesAnneePassee," & Environment.NewLine &
                               "         roc.CaprinsLaitReproducteurs," & Environment.NewLine &
                               "  " & vbTab & vbTab & " roc.CaprinsViandeReproducteurs," & Environment.NewLine &
                               "         roc.CaprinsReproducteurs," & Environment.NewLine &
                               "         roc.CaprinsLaitAnneePassee," & Environment.NewLine &
                               "         roc.CaprinsViandeAnneePassee," & Environment.NewLine &
                               "         roc.CaprinsAnneePasse," & Environment.NewLine &
                               "         roc.CaprinsEngraissesAnneePassee," & Environment.NewLine &
                               "         det.NumCheptel," & Environment.NewLine &
                               "         det.NumDetenteur," & Environment.NewLine &
                               "         det.CodeOctave," & Environment.NewLine &
                               "         det.ExternalTableId," & Environment.NewLine &
                               "         det.Siren," & Environment.NewLine &
                               "         det.Numagrin," & Environment.NewLine &
                               "         det.Siret," & Environment.NewLine &
                               "         det.Numagrit" & Environment.NewLine &
                               "  FROM EDE.belterex.V_ELEVEURS_OC_DERNIER_RECENSEMENT roc" & Environment.NewLine &
                               "  INNER JOIN dbo.V_TIERS_Cheptel_DernierDetenteur det" & Environment.NewLine &
                               "     ON ((roc.CpCheptel=det.PaysCheptel) AND (roc.Cheptel=det.NumCheptel))" & Environment.NewLine &
                               "  WHERE roc.AnneeBDNI IS NOT NULL;")

            ' Column list identical to V_DERNIER_IPA_BOV, but the source is the
            ' BOVINS_EFFECTIF_MOIS table instead of the V_DERNIER_BOVINS_EFFECTIF_MOIS view. Every
            ' stored count row with a matching holder yields one output row. A herd with several
            ' count rows therefore repeats the same holder identifiers on each of them.
            Me.EnqueueWithInfo("ALTER VIEW dbo.V_IPA_BOV" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               Environment.NewLine &
                               "  /* Utilisation pour import données élevage dans BELLEMEX */" & Environment.NewLine &
                               Environment.NewLine &
                               "  SELECT efm.Jour," & Environment.NewLine &
                               "         efm.Mois," & Environment.NewLine &
                               "         efm.Annee," & Environment.NewLine &
                               "         efm.Date," & Environment.NewLine &
                               "         efm.CpCheptel," & Environment.NewLine &
                               "         efm.Cheptel," & Environment.NewLine &
                               "         efm.MA_LA_0_3," & Environment.NewLine &
                               "         efm.MA_VI_0_3," & Environment.NewLine &
                               "         efm.MA_MI_0_3," & Environment.NewLine &
                               "         efm.MA_LA_3_6," & Environment.NewLine &
                               "         efm.MA_VI_3_6," & Environment.NewLine &
                               "         efm.MA_MI_3_6," & Environment.NewLine &
                               "         efm.MA_LA_6_12," & Environment.NewLine &
                               "         efm.MA_VI_6_12," & Environment.NewLine &
                               "         efm.MA_MI_6_12," & Environment.NewLine &
                               "         efm.MA_LA_12_18," & Environment.NewLine &
                               "         efm.MA_VI_12_18," & Environment.NewLine &
                               "         efm.MA_MI_12_18," & Environment.NewLine &
                               "         efm.MA_LA_18_24," & Environment.NewLine &
                               "         efm.MA_VI_18_24," & Environment.NewLine &
                               "         efm.MA_MI_18_24," & Environment.NewLine &
                               "         efm.MA_LA_24," & Environment.NewLine &
                               "         efm.MA_VI_24," & Environment.NewLine &
                               "         efm.MA_MI_24," & Environment.NewLine &
                               "         efm.GE_LA_0_3," & Environment.NewLine &
                               "         efm.GE_VI_0_3," & Environment.NewLine &
                               "         efm.GE_MI_0_3," & Environment.NewLine &
                               "         efm.GE_LA_3_6," & Environment.NewLine &
                               "         efm.GE_VI_3_6," & Environment.NewLine &
                               "         efm.GE_MI_3_6," & Environment.NewLine &
                               "         efm.GE_LA_6_12," & Environment.NewLine &
                               "         efm.GE_VI_6_12," & Environment.NewLine &
                               "         efm.GE_MI_6_12," & Environment.NewLine &
                               "         efm.GE_LA_12_18," & Environment.NewLine &
                               "         efm.GE_VI_12_18," & Environment.NewLine &
                               "         efm.GE_MI_12_18," & Environment.NewLine &
                               "         efm.GE_LA_18_24," & Environment.NewLine &
                               "         efm.GE_VI_18_24," & Environment.NewLine &
                               "         efm.GE_MI_18_24," & Environment.NewLine &
                               "         efm.GE_LA_24," & Environment.NewLine &
                               "         efm.GE_VI_24," & Environment.NewLine &
                               "         efm.GE_MI_24," & Environment.NewLine &
                               "         efm.VACHES_LA," & Environment.NewLine &
                               "         efm.VACHES_VI," & Environment.NewLine &
                               "         efm.VACHES_MI," & Environment.NewLine &
                               "         efm.GE_LA_TOT," & Environment.NewLine &
                               "         efm.MA_LA_TOT," & Environment.NewLine &
                               "         efm.GE_VI_TOT," & Environment.NewLine &
                               "         efm.MA_VI_TOT," & Environment.NewLine &
                               "         efm.GE_MI_TOT," & Environment.NewLine &
                               "         efm.MA_MI_TOT," & Environment.NewLine &
                               "         efm.GE_TOTAL," & Environment.NewLine &
                               "         efm.VA_TOTAL," & Environment.NewLine &
                               "         efm.MA_TOTAL," & Environment.NewLine &
                               "         efm.TOTAL_LA," & Environment.NewLine &
                               "         efm.TOTAL_VI," & Environment.NewLine &
                               "         efm.TOTAL_MI," & Environment.NewLine &
                               "         efm.TOTAL," & Environment.NewLine &
                               "         det.NumCheptel," & Environment.NewLine &
                               "         det.NumDetenteur," & Environment.NewLine &
                               "         det.CodeOctave," & Environment.NewLine &
                               "         det.ExternalTableId," & Environment.NewLine &
                               "         det.Siren," & Environment.NewLine &
                               "         det.Numagrin," & Environment.NewLine &
                               "         det.Siret," & Environment.NewLine &
                               "         det.Numagrit" & Environment.NewLine &
                               "  FROM EDE.stats.BOVINS_EFFECTIF_MOIS efm" & Environment.NewLine &
                               "  INNER JOIN dbo.V_TIERS_Cheptel_DernierDetenteur det" & Environment.NewLine &
                               "  ON ((efm.CpCheptel=det.PaysCheptel) AND (efm.Cheptel=det.NumCheptel));")

            ' Reads V_RECENSEMENT_OC and, unlike V_DERNIER_IPA_OVICAP, applies no AnneeBDNI
            ' filter, so rows with a NULL Annee pass through. The second inner join keeps only
            ' herds present in V_ELEVEURS_OC_ACTIFS. A herd listed k times there multiplies its
            ' rows by k. Example: 2 census rows, 1 holder and 2 active rows give 4 output rows.
            Me.EnqueueWithInfo("ALTER VIEW dbo.V_IPA_OVICAP" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               Environment.NewLine &
                               "  /* Utilisation pour import données élevage dans BELLEMEX */" & Environment.NewLine &
                               Environment.NewLine &
                               "  SELECT roc.AnneeBDNI AS Annee," & Environment.NewLine &
                               "         roc.OvinsLaitReproducteurs," & Environment.NewLine &
                               "  " & vbTab & vbTab & " roc.OvinsViandeReproducteurs," & Environment.NewLine &
                               "         roc.OvinsReproducteurs," & Environment.NewLine &
                               "         roc.OvinsLaitAnneePassee," & Environment.NewLine &
                               "         roc.OvinsViandeAnneePassee," & Environment.NewLine &
                               "         roc.OvinsAnneePasse," & Environment.NewLine &
                               "         roc.OvinsEngraissesAnneePassee," & Environment.NewLine &
                               "         roc.CaprinsLaitReproducteurs," & Environment.NewLine &
                               "  " & vbTab & vbTab & " roc.CaprinsViandeReproducteurs," & Environment.NewLine &
                               "         roc.CaprinsReproducteurs," & Environment.NewLine &
                               "         roc.CaprinsLaitAnneePassee," & Environment.NewLine &
                               "         roc.CaprinsViandeAnneePassee," & Environment.NewLine &
                               "         roc.CaprinsAnneePasse," & Environment.NewLine &
                               "         roc.CaprinsEngraissesAnneePassee," & Environment.NewLine &
                               "         det.NumCheptel," & Environment.NewLine &
                               "         det.NumDetenteur," & Environment.NewLine &
                               "         det.CodeOctave," & Environment.NewLine &
                               "         det.ExternalTableId," & Environment.NewLine &
                               "         det.Siren," & Environment.NewLine &
                               "         det.Numagrin," & Environment.NewLine &
                               "         det.Siret," & Environment.NewLine &
                               "         det.Numagrit" & Environment.NewLine &
                               "  FROM EDE.belterex.V_RECENSEMENT_OC roc" & Environment.NewLine &
                               "  INNER JOIN dbo.V_TIERS_Cheptel_DernierDetenteur det" & Environment.NewLine &
                               "    ON ((roc.CpCheptel=det.PaysCheptel) AND (roc.Cheptel=det.NumCheptel))" & Environment.NewLine &
                               "  INNER JOIN EDE.belterex.V_ELEVEURS_OC_ACTIFS act" & Environment.NewLine &
                               "    ON ((roc.CpCheptel=act.CpCheptel) AND (roc.Cheptel=act.Cheptel));")

            ' Activity periods from EDE.belterex.PRD restricted to Espece = 'P'. TDDebPr and TDFinPr
            ' are renamed to DateDebutActivite and DateFinActivite. One herd with several periods
            ' gives several rows, each carrying the same holder identifiers.
            Me.EnqueueWithInfo("ALTER VIEW dbo.V_IPA_PORC" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               Environment.NewLine &
                               "  /* Utilisation pour import données élevage dans BELLEMEX */" & Environment.NewLine &
                               Environment.NewLine &
                               "  SELECT pr.TDDebPr AS DateDebutActivite," & Environment.NewLine &
                               "  " & vbTab & vbTab & " pr.TDFinPr AS DateFinActivite," & Environment.NewLine &
                               "  " & vbTab & vbTab & " det.NumCheptel," & Environment.NewLine &
                               "         det.NumDetenteur," & Environment.NewLine &
                               "         det.CodeOctave," & Environment.NewLine &
                               "         det.ExternalTableId," & Environment.NewLine &
                               "         det.Siren," & Environment.NewLine &
                               "         det.Numagrin," & Environment.NewLine &
                               "         det.Siret," & Environment.NewLine &
                               "         det.Numagrit" & Environment.NewLine &
                               "  FROM EDE.belterex.PRD pr" & Environment.NewLine &
                               "  INNER JOIN dbo.V_TIERS_Cheptel_DernierDetenteur det" & Environment.NewLine &
                               "  ON ((pr.CpCheptel=det.PaysCheptel) AND (pr.Cheptel=det.NumCheptel))" & Environment.NewLine &
                               "  WHERE (pr.Espece='P')")

            ' Same shape as V_IPA_PORC except for the species filter. A PRD row with Espece 'P'
            ' lands in V_IPA_PORC, one with 'V' lands here, and any other code, or NULL, lands in
            ' neither.
            Me.EnqueueWithInfo("ALTER VIEW dbo.V_IPA_VOLAILLE" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               Environment.NewLine &
                               "  /* Utilisation pour import données élevage dans BELLEMEX */" & Environment.NewLine &
                               Environment.NewLine &
                               "  SELECT pr.TDDebPr AS DateDebutActivite," & Environment.NewLine &
                               "  " & vbTab & vbTab & " pr.TDFinPr AS DateFinActivite," & Environment.NewLine &
                               "  " & vbTab & vbTab & " det.NumCheptel," & Environment.NewLine &
                               "         det.NumDetenteur," & Environment.NewLine &
                               "         det.CodeOctave," & Environment.NewLine &
                               "         det.ExternalTableId," & Environment.NewLine &
                               "         det.Siren," & Environment.NewLine &
                               "         det.Numagrin," & Environment.NewLine &
                               "         det.Siret," & Environment.NewLine &
                               "         det.Numagrit" & Environment.NewLine &
                               "  FROM EDE.belterex.PRD pr" & Environment.NewLine &
                               "  INNER JOIN dbo.V_TIERS_Cheptel_DernierDetenteur det" & Environment.NewLine &
                               "  ON ((pr.CpCheptel=det.PaysCheptel) AND (pr.Cheptel=det.NumCheptel))" & Environment.NewLine &
                               "  WHERE (pr.Espece='V')")

            ' Presents ENTERPRISE rows under TIERS column names, with TypeTiers fixed at 2 and
            ' EntCodeId filling both NumeroTiers and CodeOctave. Siret and Numagrit are NULL
            ' constants, so this view now offers the same identifier columns as TIERS. Only the
            ' address row with TypeTable = 1 and TypeAdresse = 1 is joined. An enterprise without
            ' such a row is left out, and one with two such rows appears twice. The trailing "--"
            ' SQL comment runs to the end of its line and no newline follows it. Any clause
            ' appended to this string must therefore start on a new line, or the comment will
            ' swallow it.
            Me.EnqueueWithInfo("ALTER VIEW octave.V_ENTERPRISE_As_Tiers" & Environment.NewLine &
                               "WITH SCHEMABINDING" & Environment.NewLine &
                               "AS" & Environment.NewLine &
                               "  SELECT 2 AS TypeTiers," & Environment.NewLine &
                               "     " & vbTab & " e.EntId AS ExternalTableId," & Environment.NewLine &
                               "         e.EntCodeId AS NumeroTiers," & Environment.NewLine &
                               "         e.EntCodeId AS CodeOctave," & Environment.NewLine &
                               "         e.EntSiren AS Siren," & Environment.NewLine &
                               "         e.EntNumagrin AS Numagrin," & Environment.NewLine &
                               "         NULL AS Siret," & Environment.NewLine &
                               "         NULL AS Numagrit," & Environment.NewLine &
                               "         e.EntNumDet AS NumDetenteur," & Environment.NewLine &
                               "         e.EntCleRDO," & Environment.NewLine &
                               "         e.EntCodeInt," & Environment.NewLine &
                               "         e.EntPhone AS Tel1," & Environment.NewLine &
                               "         e.EntFax AS Fax," & Environment.NewLine &
                               "         e.EntMobPrinc AS Tel2," & Environment.NewLine &
                               "         e.EntAdrMailPrinc AS Mail," & Environment.NewLine &
                               "         e.EntCorpName AS Denomination," & Environment.NewLine &
                               "         e.EntShortCorpName AS DenominationCourte," & Environment.NewLine &
                               "         adr.OctDestinataire1 AS Destinataire1," & Environment.NewLine &
                               "         adr.OctDestinataire2 AS Destinataire2," & Environment.NewLine &
                               "         adr.OctCpltAdr AS ComplAdresse," & Environment.NewLine &
                               "         adr.Adresse AS AdresseVoie," & Environment.NewLine &
                               "         adr.OctDistSpec AS DistribSpeciale," & Environment.NewLine &
                               "         adr.OctCP AS CPostal," & Environment.NewLine &
                               "         adr.Commune AS Commune," & Environment.NewLine &
                               "         adr.OctPaysLibelle AS Pays," & Environment.NewLine &
                               "         e.EntFormeJur," & Environment.NewLine &
                               "         e.EntFormeJurLibelle," & Environment.NewLine &
                               "         e.EntDateCreaEnt AS DtDebActivite," & Environment.NewLine &
                               "         e.EntDateCessJur," & Environment.NewLine &
                               "         e.EntDateCessEco," & Environment.NewLine &
                               "         e.DateCessation AS DtFinActivite," & Environment.NewLine &
                               "         NULL AS CategorieCheptelBovin," & Environment.NewLine &
                               "         e.EntStatFiche," & Environment.NewLine &
                               "         e.EntStatFicheLibelle," & Environment.NewLine &
                               "         e.Actif," & Environment.NewLine &
                               "         e.EntCrDt," & Environment.NewLine &
                               "         e.EntCreId," & Environment.NewLine &
                               "         e.EntUpD," & Environment.NewLine &
                               "         e.EntModId," & Environment.NewLine &
                               "         e.EntPrelAutoR44," & Environment.NewLine &
                               "         e.EntPrelAutoR44Libelle," & Environment.NewLine &
                               "         e.PrelAutoR44," & Environment.NewLine &
                               "         e.EntPrelAutoCaraR44," & Environment.NewLine &
                               "         e.EntPrelAutoCaraR44Libelle," & Environment.NewLine &
                               "         e.PrelAutoCaraR44" & Environment.NewLine &
                               "  FROM octave.ENTERPRISE e" & Environment.NewLine &
                               "  INNER JOIN octave.ADRESSE adr" & Environment.NewLine &
                               "  ON ((e.EntId=adr.OctParentId) AND (adr.TypeTable=1) AND (adr.TypeAdresse=1)) --On prend l'adresse juridique")
        End Sub

    End Class
End Namespace
