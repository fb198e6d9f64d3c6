' Adds four nullable int columns to belterex.CL_LAITERIE and rewrites the insert procedure for
' that table so it also accepts and stores them. It also rebuilds the schema-bound view
' gds.V_NAISSANCES_MOIS. The constructor ties the class to the version step 90 → 91, and
' FillSqlCommands supplies the SQL through the base class's Enqueue helpers. The order of those
' calls matters: the columns are added before the procedure that names them, and the view is
' dropped before it is created again.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0090To0091Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Passes a BelterexDataWorker instance, a new BelterexDataChecker and the version pair 90
        ''' and 91 to the base updater; every updater in this namespace follows this pattern with
        ''' its own pair.
        ''' </summary>
        Public Sub New()
            MyBase.New(
                BelterexDataWorker.NewInstance(),
                New BelterexDataChecker(),
                90, 91)
        End Sub

        ''' <summary>
        ''' Column creation is enqueued before the ALTER PROCEDURE, because SQL Server rejects a
        ''' procedure whose INSERT names columns that the existing CL_LAITERIE table does not yet
        ''' have.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Me.EnqueueCreateColumn("belterex", "CL_LAITERIE", "LaitTrans", "int", True)
            Me.EnqueueCreateColumn("belterex", "CL_LAITERIE", "VenteDir", "int", True)
            Me.EnqueueCreateColumn("belterex", "CL_LAITERIE", "AutoConso", "int", True)
            Me.EnqueueCreateColumn("belterex", "CL_LAITERIE", "LaitVeaux", "int", True)
            ' Every parameter arrives as varchar(255), and SQL Server converts each one implicitly
            ' to the type of its target column, so a non-numeric string for one of the new int
            ' columns makes the insert fail. Cheptel and Departement are not parameters; both are
            ' cut from @UL. For example, a @UL of 'ABCDEFGHIJKLM' stores Cheptel 'ABCDEFGH' and
            ' Departement 'AB'.
            Me.EnqueueWithInfo(
                "ALTER PROCEDURE belterex.sp_SPTBCH_V_CL_LAITERIE" & Environment.NewLine &
                "     @Buty varchar(255)," & Environment.NewLine &
                "     @Cell varchar(255)," & Environment.NewLine &
                "     @CodeLaiterie varchar(255)," & Environment.NewLine &
                "     @LaiTot varchar(255)," & Environment.NewLine &
                "     @UL varchar(255)," & Environment.NewLine &
                "     @NumMois varchar(255)," & Environment.NewLine &
                "     @PxBase varchar(255)," & Environment.NewLine &
                "     @PxReel varchar(255)," & Environment.NewLine &
                "     @SectCL varchar(255)," & Environment.NewLine &
                "     @TB varchar(255)," & Environment.NewLine &
                "     @TOTAL varchar(255)," & Environment.NewLine &
                "     @TP varchar(255)," & Environment.NewLine &
                "     @LaitTrans varchar(255)," & Environment.NewLine &
                "     @VenteDir varchar(255)," & Environment.NewLine &
                "     @AutoConso varchar(255)," & Environment.NewLine &
                "     @LaitVeaux varchar(255)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     INSERT INTO belterex.CL_LAITERIE" & Environment.NewLine &
                "     " & vbTab & "(Buty," & Environment.NewLine &
                "    " & vbTab & " Cell," & Environment.NewLine &
                "    " & vbTab & " CodeLaiterie," & Environment.NewLine &
                "    " & vbTab & " LaiTot," & Environment.NewLine &
                "    " & vbTab & " UL," & Environment.NewLine &
                "    " & vbTab & " NumMois," & Environment.NewLine &
                "    " & vbTab & " PxBase," & Environment.NewLine &
                "         PxReel," & Environment.NewLine &
                "    " & vbTab & " SectCL," & Environment.NewLine &
                "    " & vbTab & " TB," & Environment.NewLine &
                "    " & vbTab & " TOTAL," & Environment.NewLine &
                "    " & vbTab & " TP," & Environment.NewLine &
                "    " & vbTab & " Cheptel," & Environment.NewLine &
                "    " & vbTab & " Departement," & Environment.NewLine &
                "         LaitTrans," & Environment.NewLine &
                "         VenteDir," & Environment.NewLine &
                "         AutoConso," & Environment.NewLine &
                "         LaitVeaux)" & Environment.NewLine &
                "     VALUES" & Environment.NewLine &
                "     " & vbTab & "(@Buty," & Environment.NewLine &
                "    " & vbTab & " @Cell," & Environment.NewLine &
                "    " & vbTab & " @CodeLaiterie," & Environment.NewLine &
                "    " & vbTab & " @LaiTot," & Environment.NewLine &
                "    " & vbTab & " @UL," & Environment.NewLine &
                "    " & vbTab & " @NumMois," & Environment.NewLine &
                "    " & vbTab & " @PxBase," & Environment.NewLine &
                "         @PxReel," & Environment.NewLine &
                "    " & vbTab & " @SectCL," & Environment.NewLine &
                "    " & vbTab & " @TB," & Environment.NewLine &
                "    " & vbTab & " @TOTAL," & Environment.NewLine &
                "    " & vbTab & " @TP," & Environment.NewLine &
                "    " & vbTab & " LEFT(@UL, 8)," & Environment.NewLine &
                "    " & vbTab & " LEFT(@UL, 2)," & Environment.NewLine &
                "         @LaitTrans," & Environment.NewLine &
                "         @VenteDir," & Environment.NewLine &
                "         @AutoConso," & Environment.NewLine &
                "         @LaitVeaux);" & Environment.NewLine &
                Environment.NewLine &
                "END")

            ' The view is dropped first because CREATE VIEW fails when a view with that name
            ' already exists.
            Me.EnqueueDropView("gds.V_NAISSANCES_MOIS", True)
            ' SQL Server allows ORDER BY inside a view only together with TOP, so TOP(99999) is
            ' what makes the ORDER BY legal, and it also caps the result at 99999 groups. Because
            ' this is an INNER JOIN, MVT rows whose Cheptel has no ADR row are left out, and each
            ' matching ADR row counts the movement once. COUNT(mv.Bovin) skips rows where Bovin is
            ' NULL. SCHEMABINDING requires the two-part names used here.
            Me.EnqueueWithInfo(
                "CREATE VIEW gds.V_NAISSANCES_MOIS" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT TOP(99999) mv.Mois_ReelEntr AS Mois," & Environment.NewLine &
                "         ad.Departement," & Environment.NewLine &
                "         COUNT(mv.Bovin) AS NbNaissances" & Environment.NewLine &
                "  FROM belterex.MVT mv" & Environment.NewLine &
                "  INNER JOIN BELTEREX.ADR ad" & Environment.NewLine &
                "  ON (mv.Cheptel=ad.Cheptel)" & Environment.NewLine &
                "  WHERE ((mv.CauseE='N') AND (mv.TDentree >= '01/01/1999'))" & Environment.NewLine &
                "  GROUP BY ad.Departement, mv.Mois_ReelEntr" & Environment.NewLine &
                "  ORDER BY mv.Mois_ReelEntr DESC, ad.Departement ASC;")

        End Sub
    End Class
End Namespace
