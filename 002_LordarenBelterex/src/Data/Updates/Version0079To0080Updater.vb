' Adds belterex.FG_DERNIER_MOIS, keyed by mother and end-of-gestation date, together with two
' indexes. It also adds an insert procedure that skips rows already present and a query that
' returns a mother's latest row. The equivalent latest-row query on belterex.FG is dropped and
' recreated. The RVG_PALMARES insert procedure is altered so that missing name and address values
' get defaults. The steps are queued in order, and the table must exist before its indexes are
' created. The two new FG_DERNIER_MOIS procedures are created with no prior drop, so this update
' expects neither of them to exist at version 79.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

    ''' <summary>
    ''' Contient la mise à jour de la version 79 à 80.
    ''' </summary>
    Friend NotInheritable Class Version0079To0080Updater

        Inherits BaseSqlServerUpdater

        Public Sub New()

            ' Versions 79 and 80 match the class summary; the worker and checker are built as in
            ' the other updaters.
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 79, 80)

        End Sub

        ''' <inheritdoc />
        Protected Overrides Sub FillSqlCommands()

            ' Holds one row per mother (CpMere, NumMere) and DtFinGestation. A second row for the
            ' same mother and date is rejected with an error because IGNORE_DUP_KEY is OFF, and
            ' under French_CI_AS, keys that differ only in letter case count as the same key. The
            ' herd columns CpCheptel and NumCheptel have the same widths as the mother pair,
            ' char(2) and varchar(12). CodeMultiple and RangVelage are the only nullable columns,
            ' and RangVelage is a tinyint that holds 0 to 255. The table goes on the BELTEREX
            ' filegroup, which must already exist.
            Me.EnqueueWithInfo("CREATE TABLE belterex.FG_DERNIER_MOIS (" & System.Environment.NewLine &
                               "  CpMere char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  NumMere varchar(12) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  DtFinGestation datetime NOT NULL," & System.Environment.NewLine &
                               "  ConditionsFinGestation char(1) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  CpCheptel char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  NumCheptel varchar(12) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  CodeMultiple char(1) COLLATE French_CI_AS NULL," & System.Environment.NewLine &
                               "  CodeFinGestation char(1) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                               "  RangVelage tinyint NULL," & System.Environment.NewLine &
                               "  CONSTRAINT FG_DERNIER_MOIS_pk PRIMARY KEY CLUSTERED (CpMere, NumMere, DtFinGestation)" & System.Environment.NewLine &
                               "    WITH (" & System.Environment.NewLine &
                               "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & System.Environment.NewLine &
                               "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & System.Environment.NewLine &
                               ")" & System.Environment.NewLine &
                               "ON BELTEREX")

            ' Non-key index on the herd pair, in that column order. Queries that filter on
            ' CpCheptel, or on both herd columns, can use it instead of scanning the clustered
            ' key.
            Me.EnqueueCreateIndex("belterex.FG_DERNIER_MOIS", "FG_DERNIER_MOIS_idx", "CpCheptel, NumCheptel", "INDEX")
            ' A separate index on CodeFinGestation alone, so filtering on that code does not
            ' depend on the clustered key.
            Me.EnqueueCreateIndex("belterex.FG_DERNIER_MOIS", "FG_DERNIER_MOIS_idx2", "CodeFinGestation", "INDEX")

            ' Converts @TDafige once with style 102 and reuses that value for both the existence
            ' check and the insert, so the two compare the same date. If a row already exists for
            ' the same mother and date, the procedure inserts nothing and raises no error.
            ' Resending a row therefore leaves the table unchanged. A resend with different codes
            ' keeps the first row's values, because only the key columns are checked. A NULL
            ' @TDafige makes the check find nothing, and the insert then fails on the NOT NULL
            ' column. @RangVel is declared int but the column is tinyint, so a value outside 0 to
            ' 255 fails with an overflow.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_SPTBCH_VS_FG_DERNIER_MOIS" & System.Environment.NewLine &
                               "     @PaysMer char(2)," & System.Environment.NewLine &
                               "     @NumMer varchar(12)," & System.Environment.NewLine &
                               "     @TDafige varchar(10)," & System.Environment.NewLine &
                               "     @CondFg char(1)," & System.Environment.NewLine &
                               "     @PaysCheptel char(2)," & System.Environment.NewLine &
                               "     @Cheptel varchar(12)," & System.Environment.NewLine &
                               "     @MultFg char(1)," & System.Environment.NewLine &
                               "     @CodeFg char(1)," & System.Environment.NewLine &
                               "     @RangVel int" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     DECLARE @DtFinGestation AS datetime;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     SET @DtFinGestation = CONVERT(datetime, @TDafige, 102);" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     IF NOT EXISTS(SELECT * FROM belterex.FG_DERNIER_MOIS" & System.Environment.NewLine &
                               "                   WHERE NumMere=@NumMer" & System.Environment.NewLine &
                               "                     AND CpMere=@PaysMer" & System.Environment.NewLine &
                               "                     AND DtFinGestation=@DtFinGestation)" & System.Environment.NewLine &
                               "     BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "       INSERT INTO belterex.FG_DERNIER_MOIS" & System.Environment.NewLine &
                               "         (CpMere," & System.Environment.NewLine &
                               "          NumMere," & System.Environment.NewLine &
                               "          DtFinGestation," & System.Environment.NewLine &
                               "          ConditionsFinGestation," & System.Environment.NewLine &
                               "          CpCheptel," & System.Environment.NewLine &
                               "          NumCheptel," & System.Environment.NewLine &
                               "          CodeMultiple," & System.Environment.NewLine &
                               "          CodeFinGestation," & System.Environment.NewLine &
                               "          RangVelage" & System.Environment.NewLine &
                               "         )" & System.Environment.NewLine &
                               "       VALUES" & System.Environment.NewLine &
                               "         (@PaysMer," & System.Environment.NewLine &
                               "          @NumMer," & System.Environment.NewLine &
                               "          @DtFinGestation," & System.Environment.NewLine &
                               "          @CondFg," & System.Environment.NewLine &
                               "          @PaysCheptel," & System.Environment.NewLine &
                               "          @Cheptel," & System.Environment.NewLine &
                               "          @MultFg," & System.Environment.NewLine &
                               "          @CodeFg," & System.Environment.NewLine &
                               "          @RangVel);" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     END" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

            ' Dropped and recreated in this step. The procedure returns every belterex.FG row of
            ' the mother dated at her latest DtFinGestation. For a mother with no rows, MAX yields
            ' NULL, the join matches nothing, and the result is empty rather than an error.
            Me.EnqueueDropProcedure("belterex.sp_get_FG_DerniereFg", True)

            ' The mother filter appears both inside the derived table and in the ON clause.
            ' Without the outer filter, rows of other mothers that share the same latest date
            ' would also be returned.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_FG_DerniereFg" & System.Environment.NewLine &
                               "       @CpMere char(2)," & System.Environment.NewLine &
                               "       @NumMere varchar(12)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               vbTab & "SELECT f.*" & System.Environment.NewLine &
                               "    FROM belterex.FG f" & System.Environment.NewLine &
                               "    INNER JOIN (SELECT MAX(DtFinGestation) AS MaxDtFg FROM belterex.FG" & System.Environment.NewLine &
                               "                WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere))" & System.Environment.NewLine &
                               "               ) As rqMaxFg" & System.Environment.NewLine &
                               "    ON ((f.CpMere=@CpMere) AND (f.NumMere=@NumMere) AND (f.DtFinGestation=rqMaxFg.MaxDtFg));" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

            ' Same query shape against FG_DERNIER_MOIS. Its key includes DtFinGestation, so at
            ' most one row comes back here. Unlike sp_get_FG_DerniereFg, it is created without a
            ' prior drop, so this step fails if the name already exists.
            Me.EnqueueWithInfo("CREATE PROCEDURE belterex.sp_get_FG_DERNIER_MOIS_DerniereFg" & System.Environment.NewLine &
                               "       @CpMere char(2)," & System.Environment.NewLine &
                               "       @NumMere varchar(12)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               vbTab & "SELECT f.*" & System.Environment.NewLine &
                               "    FROM belterex.FG_DERNIER_MOIS f" & System.Environment.NewLine &
                               "    INNER JOIN (SELECT MAX(DtFinGestation) AS MaxDtFg FROM belterex.FG_DERNIER_MOIS" & System.Environment.NewLine &
                               "                WHERE ((CpMere=@CpMere) AND (NumMere=@NumMere))" & System.Environment.NewLine &
                               "               ) As rqMaxFg" & System.Environment.NewLine &
                               "    ON ((f.CpMere=@CpMere) AND (f.NumMere=@NumMere) AND (f.DtFinGestation=rqMaxFg.MaxDtFg));" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

            ' Uses ALTER rather than CREATE, so the procedure must already exist. The body matches
            ' the CL_PALMARES insert from the 76 to 77 update, except for four defaults: a NULL
            ' @nom, @rue or @commune becomes 'N/A', and a NULL @cp becomes '00000', which fits the
            ' varchar(5) parameter. Only NULL triggers these substitutions; an empty or blank
            ' string is kept as given. @dsortie is different: a blank value is turned into NULL.
            ' Cheptel again comes from LEFT(@UL, 8).
            Me.EnqueueWithInfo("ALTER PROCEDURE belterex.sp_SPTBCH_V_RVG_PALMARES" & System.Environment.NewLine &
                               "       @UL varchar(13)," & System.Environment.NewLine &
                               "       @Civ varchar(4)," & System.Environment.NewLine &
                               "       @nom varchar(30)," & System.Environment.NewLine &
                               "       @rue varchar(30)," & System.Environment.NewLine &
                               "       @cp varchar(5)," & System.Environment.NewLine &
                               "       @commune varchar(30)," & System.Environment.NewLine &
                               "       @Naisseur char(8)," & System.Environment.NewLine &
                               "       @vCOPAIP varchar(2)," & System.Environment.NewLine &
                               "       @vnumero varchar(12)," & System.Environment.NewLine &
                               "       @vnom varchar(10)," & System.Environment.NewLine &
                               "       @race char(2)," & System.Environment.NewLine &
                               "       @dnais varchar(10)," & System.Environment.NewLine &
                               "       @NomPere varchar(10)," & System.Environment.NewLine &
                               "       @DuLact smallint," & System.Environment.NewLine &
                               "       @nblact tinyint," & System.Environment.NewLine &
                               "       @laittotal int," & System.Environment.NewLine &
                               "       @mgtotal decimal(10, 2)," & System.Environment.NewLine &
                               "       @mptotal decimal(10, 2)," & System.Environment.NewLine &
                               "       @mu decimal(10, 1)," & System.Environment.NewLine &
                               "       @dsortie varchar(10)," & System.Environment.NewLine &
                               "       @dentree varchar(10)," & System.Environment.NewLine &
                               "       @dsortie_crit datetime" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     IF (RTRIM(LTRIM(@dsortie))='') SET @dsortie=NULL;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     IF (@nom IS NULL) SET @nom='N/A';" & System.Environment.NewLine &
                               "     IF (@rue IS NULL) SET @rue='N/A';" & System.Environment.NewLine &
                               "     IF (@cp IS NULL) SET @cp='00000';" & System.Environment.NewLine &
                               "     IF (@commune IS NULL) SET @commune='N/A';" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     INSERT INTO belterex.RVG_PALMARES" & System.Environment.NewLine &
                               "           (UL," & System.Environment.NewLine &
                               "            Civ," & System.Environment.NewLine &
                               "            nom," & System.Environment.NewLine &
                               "            rue," & System.Environment.NewLine &
                               "            cp," & System.Environment.NewLine &
                               "            commune," & System.Environment.NewLine &
                               "            Naisseur," & System.Environment.NewLine &
                               "            vCOPAIP," & System.Environment.NewLine &
                               "            vnumero," & System.Environment.NewLine &
                               "            vnom," & System.Environment.NewLine &
                               "            race," & System.Environment.NewLine &
                               "            dnais," & System.Environment.NewLine &
                               "            NomPere," & System.Environment.NewLine &
                               "            DuLact," & System.Environment.NewLine &
                               "            nblact," & System.Environment.NewLine &
                               "            laittotal," & System.Environment.NewLine &
                               "            mgtotal," & System.Environment.NewLine &
                               "            mptotal," & System.Environment.NewLine &
                               "            mu," & System.Environment.NewLine &
                               "            dsortie," & System.Environment.NewLine &
                               "            dentree," & System.Environment.NewLine &
                               "            dsortie_crit," & System.Environment.NewLine &
                               "            Cheptel)" & System.Environment.NewLine &
                               "     VALUES" & System.Environment.NewLine &
                               "           (@UL," & System.Environment.NewLine &
                               "            @Civ," & System.Environment.NewLine &
                               "            @nom," & System.Environment.NewLine &
                               "            @rue," & System.Environment.NewLine &
                               "            @cp," & System.Environment.NewLine &
                               "            @commune," & System.Environment.NewLine &
                               "            LEFT(@Naisseur, 8)," & System.Environment.NewLine &
                               "            @vCOPAIP," & System.Environment.NewLine &
                               "            @vnumero," & System.Environment.NewLine &
                               "            @vnom," & System.Environment.NewLine &
                               "            @race," & System.Environment.NewLine &
                               "            CONVERT(datetime, @dnais, 102)," & System.Environment.NewLine &
                               "            @NomPere," & System.Environment.NewLine &
                               "            @DuLact," & System.Environment.NewLine &
                               "            @nblact," & System.Environment.NewLine &
                               "            @laittotal," & System.Environment.NewLine &
                               "            @mgtotal," & System.Environment.NewLine &
                               "            @mptotal," & System.Environment.NewLine &
                               "            @mu," & System.Environment.NewLine &
                               "            CONVERT(datetime, @dsortie, 102)," & System.Environment.NewLine &
                               "            CONVERT(datetime, @dentree, 102)," & System.Environment.NewLine &
                               "            @dsortie_crit," & System.Environment.NewLine &
                               "            LEFT(@UL, 8));" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        End Sub

    End Class

End Namespace
