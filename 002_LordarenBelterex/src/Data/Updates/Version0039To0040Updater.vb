' Moves the belterex schema from level 39 to 40 by queuing SQL for the base updater. It redefines
' the CL_LACT lookup procedure, then rebuilds RVG_CHESTU from scratch. The old insert procedure
' and table are dropped, the table is created again with a four-column clustered key, and a new
' insert procedure is created last. That last step comes after the table, so the procedure's
' column list is checked against the new definition.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0039To0040Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Starts at 39, the level the previous updater ends on. Like that updater, it keeps no
        ''' state beyond the base-class arguments.
        ''' </summary>
        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance, New BelterexDataChecker, 39, 40)
        End Sub

        ''' <summary>
        ''' Each drop is queued ahead of the create for the same name, because CREATE TABLE and
        ''' CREATE PROCEDURE fail when the object already exists.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()

            ' Returns all columns of the CL_LACT rows for one @Pays and @Bovin pair, lowest NuLact
            ' first, so callers read them in sequence. No match gives an empty result set rather
            ' than an error. A NULL argument also matches nothing, because = is never true against
            ' NULL.
            EnqueueWithInfo("ALTER PROCEDURE belterex.sp_getcol_CL_LACT" & Environment.NewLine &
                            "       @Pays char(2)," & Environment.NewLine &
                            "       @Bovin varchar(12)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "  SELECT *" & Environment.NewLine &
                            "  FROM belterex.CL_LACT" & Environment.NewLine &
                            "  WHERE ((Pays=@Pays) AND (Bovin=@Bovin)) ORDER BY NuLact ASC" & Environment.NewLine &
                            "END")

            ' The procedure is dropped here because the CREATE PROCEDURE queued at the end would
            ' fail while a procedure of this name still exists.
            EnqueueDropProcedure("belterex.sp_SPTBCH_V_RVG_CHESTU", True)
            ' Dropping the table discards every row it held, and nothing here copies the rows
            ' back, so RVG_CHESTU is empty after this update.
            EnqueueDropTable("belterex.RVG_CHESTU", True)
            ' The key is COPACH, NUCHEP, CORAUP and DADEST, so a second row with the same four
            ' values is rejected. Under French_CI_AS, text comparison ignores case, so 'ab' and
            ' 'AB' count as the same key value. The BELTEREX filegroup must exist.
            EnqueueWithInfo("CREATE TABLE [belterex].[RVG_CHESTU] (" & Environment.NewLine &
                            "  [COPACH] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [NUCHEP] varchar(12) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [CORAUP] char(2) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [DADEST] datetime NOT NULL," & Environment.NewLine &
                            "  [STADUP] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COORGA] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSTAD] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DAFIST] datetime NULL," & Environment.NewLine &
                            "  [CAFIST] varchar(1) COLLATE French_CI_AS NULL," & Environment.NewLine &
                            "  [DCRE] datetime NOT NULL," & Environment.NewLine &
                            "  [DMAJ] datetime NOT NULL," & Environment.NewLine &
                            "  [COOC] char(4) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSI] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  [COSU] char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                            "  CONSTRAINT [RVG_CHESTU_pk] PRIMARY KEY CLUSTERED ([COPACH], [NUCHEP], [CORAUP], [DADEST])" & Environment.NewLine &
                            ")" & Environment.NewLine &
                            "ON [BELTEREX]")
            ' Inserts one row exactly as given, with no existence check, so a repeated key makes
            ' the call fail. @NUCHEP is char(8) while the column is varchar(12), so a value longer
            ' than eight characters is cut to eight when passed in. Only COSTAD, DAFIST and CAFIST
            ' accept NULL; NULL in any other parameter makes the insert fail.
            EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_V_RVG_CHESTU" & Environment.NewLine &
                            "       @COPACH char(2)," & Environment.NewLine &
                            "       @NUCHEP char(8)," & Environment.NewLine &
                            "       @CORAUP char(2)," & Environment.NewLine &
                            "       @DADEST datetime," & Environment.NewLine &
                            "       @STADUP char(1)," & Environment.NewLine &
                            "       @COORGA char(4)," & Environment.NewLine &
                            "       @COSTAD varchar(1)," & Environment.NewLine &
                            "       @DAFIST datetime," & Environment.NewLine &
                            "       @CAFIST varchar(1)," & Environment.NewLine &
                            "       @DCRE datetime," & Environment.NewLine &
                            "       @DMAJ datetime," & Environment.NewLine &
                            "       @COOC char(4)," & Environment.NewLine &
                            "       @COSI char(1)," & Environment.NewLine &
                            "       @COSU char(1)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            Environment.NewLine &
                            "     INSERT INTO belterex.RVG_CHESTU" & Environment.NewLine &
                            "           (COPACH," & Environment.NewLine &
                            "            NUCHEP," & Environment.NewLine &
                            "            CORAUP," & Environment.NewLine &
                            "            DADEST," & Environment.NewLine &
                            "            STADUP," & Environment.NewLine &
                            "            COORGA," & Environment.NewLine &
                            "            COSTAD," & Environment.NewLine &
                            "            DAFIST," & Environment.NewLine &
                            "            CAFIST," & Environment.NewLine &
                            "            DCRE," & Environment.NewLine &
                            "            DMAJ," & Environment.NewLine &
                            "            COOC," & Environment.NewLine &
                            "            COSI," & Environment.NewLine &
                            "            COSU)" & Environment.NewLine &
                            "     VALUES" & Environment.NewLine &
                            "           (@COPACH," & Environment.NewLine &
                            "            @NUCHEP," & Environment.NewLine &
                            "            @CORAUP," & Environment.NewLine &
                            "            @DADEST," & Environment.NewLine &
                            "            @STADUP," & Environment.NewLine &
                            "            @COORGA," & Environment.NewLine &
                            "            @COSTAD," & Environment.NewLine &
                            "            @DAFIST," & Environment.NewLine &
                            "            @CAFIST," & Environment.NewLine &
                            "            @DCRE," & Environment.NewLine &
                            "            @DMAJ," & Environment.NewLine &
                            "            @COOC," & Environment.NewLine &
                            "            @COSI," & Environment.NewLine &
                            "            @COSU);" & Environment.NewLine &
                            Environment.NewLine &
                            "END")
        End Sub

    End Class
End Namespace
