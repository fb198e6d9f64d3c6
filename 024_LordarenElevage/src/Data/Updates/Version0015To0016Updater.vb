Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Ajoute les procédures de calcul des UBE
    ''' </summary>
    Friend NotInheritable Class Version0015To0016Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Instanciation d'un objet de mise à jour depuis la version 15 vers la version 16 de la base de données
        ''' </summary>
        Public Sub New()
            ' Starts from version 15, the end version of the previous updater, and ends at 16.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 15, 16)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' -- Fonction qui sera supprimée (aucune utilité) --
            Enqueue("DROP FUNCTION [dbo].[fn_IntToChar8]")

            ' -- Table des données --
            EnqueueWithInfo("CREATE TABLE [stats].[CALCUL_UBE] (" & System.Environment.NewLine &
                            "  [CpCheptel] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [NumCheptel] char(8) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [CdAnnee] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  [CotisationBovine] decimal(8, 2) NOT NULL," & System.Environment.NewLine &
                            "  [CotisationOvine] decimal(8, 2) NOT NULL," & System.Environment.NewLine &
                            "  [CotisationCaprine] decimal(8, 2) NOT NULL," & System.Environment.NewLine &
                            "  [NbJoursVache] int NOT NULL," & System.Environment.NewLine &
                            "  [NbJoursMale] int NOT NULL," & System.Environment.NewLine &
                            "  [NbJoursGenisse] int NOT NULL," & System.Environment.NewLine &
                            "  [UbeVache] decimal(6, 2) NOT NULL," & System.Environment.NewLine &
                            "  [UbeAutresBovins] decimal(6, 2) NOT NULL," & System.Environment.NewLine &
                            "  [NbOvinsLait] int NOT NULL," & System.Environment.NewLine &
                            "  [NbOvinsViande] int NOT NULL," & System.Environment.NewLine &
                            "  [NbOvinsEngrais] int NOT NULL," & System.Environment.NewLine &
                            "  [UbeOvinsRepro] decimal(6, 2) NOT NULL," & System.Environment.NewLine &
                            "  [UbeOvinsEngrais] decimal(6, 2) NOT NULL," & System.Environment.NewLine &
                            "  [NbCaprinsLait] int NOT NULL," & System.Environment.NewLine &
                            "  [NbCaprinsViande] int NOT NULL," & System.Environment.NewLine &
                            "  [NbCaprinsEngrais] int NOT NULL," & System.Environment.NewLine &
                            "  [UbeCaprinsRepro] decimal(6, 2) NOT NULL," & System.Environment.NewLine &
                            "  [UbeCaprinsEngrais] decimal(6, 2) NOT NULL," & System.Environment.NewLine &
                            "  [Departement] char(2) COLLATE French_CI_AS NOT NULL," & System.Environment.NewLine &
                            "  CONSTRAINT [CALCUL_UBE_pk] PRIMARY KEY CLUSTERED ([CpCheptel], [NumCheptel], [CdAnnee])" & System.Environment.NewLine &
                            ")" & System.Environment.NewLine &
                            "ON [EDE]")

            ' -- Procédures --
            EnqueueWithInfo("CREATE PROCEDURE stats.[Action_CALCUL_UBE]" & System.Environment.NewLine &
                "       @MODE char(1)," & System.Environment.NewLine &
                "       @CpCheptel char(2)," & System.Environment.NewLine &
                "       @NumCheptel char(8)," & System.Environment.NewLine &
                "       @CdAnnee char(2)," & System.Environment.NewLine &
                "       @CotisationBovine decimal(8, 2)," & System.Environment.NewLine &
                "       @CotisationOvine decimal(8, 2)," & System.Environment.NewLine &
                "       @CotisationCaprine decimal(8, 2)," & System.Environment.NewLine &
                "       @NbJoursVache int," & System.Environment.NewLine &
                "       @NbJoursMale int," & System.Environment.NewLine &
                "       @NbJoursGenisse int," & System.Environment.NewLine &
                "       @UbeVache decimal(6, 2)," & System.Environment.NewLine &
                "       @UbeAutresBovins decimal(6, 2)," & System.Environment.NewLine &
                "       @NbOvinsLait int," & System.Environment.NewLine &
                "       @NbOvinsViande int," & System.Environment.NewLine &
                "       @NbOvinsEngrais int," & System.Environment.NewLine &
                "       @UbeOvinsRepro decimal(6, 2)," & System.Environment.NewLine &
                "       @UbeOvinsEngrais decimal(6, 2)," & System.Environment.NewLine &
                "       @NbCaprinsLait int," & System.Environment.NewLine &
                "       @NbCaprinsViande int," & System.Environment.NewLine &
                "       @NbCaprinsEngrais int," & System.Environment.NewLine &
                "       @UbeCaprinsRepro decimal(6, 2)," & System.Environment.NewLine &
                "       @UbeCaprinsEngrais decimal(6, 2)," & System.Environment.NewLine &
                "       @Departement char(2)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine &
                "     IF (@MODE='I')" & System.Environment.NewLine &
                "            INSERT INTO stats.CALCUL_UBE" & System.Environment.NewLine &
                "                   (CpCheptel," & System.Environment.NewLine &
                "                    NumCheptel," & System.Environment.NewLine &
                "                    CdAnnee," & System.Environment.NewLine &
                "                    CotisationBovine," & System.Environment.NewLine &
                "                    CotisationOvine," & System.Environment.NewLine &
                "                    CotisationCaprine," & System.Environment.NewLine &
                "                    NbJoursVache," & System.Environment.NewLine &
                "                    NbJoursMale," & System.Environment.NewLine &
                "                    NbJoursGenisse," & System.Environment.NewLine &
                "                    UbeVache," & System.Environment.NewLine &
                "                    UbeAutresBovins," & System.Environment.NewLine &
                "                    NbOvinsLait," & System.Environment.NewLine &
                "                    NbOvinsViande," & System.Environment.NewLine &
                "                    NbOvinsEngrais," & System.Environment.NewLine &
                "                    UbeOvinsRepro," & System.Environment.NewLine &
                "                    UbeOvinsEngrais," & System.Environment.NewLine &
                "                    NbCaprinsLait," & System.Environment.NewLine &
                "                    NbCaprinsViande," & System.Environment.NewLine &
                "                    NbCaprinsEngrais," & System.Environment.NewLine &
                "                    UbeCaprinsRepro," & System.Environment.NewLine &
                "                    UbeCaprinsEngrais," & System.Environment.NewLine &
                "                    Departement)" & System.Environment.NewLine &
                "            VALUES" & System.Environment.NewLine &
                "                   (@CpCheptel," & System.Environment.NewLine &
                "                    @NumCheptel," & System.Environment.NewLine &
                "                    @CdAnnee," & System.Environment.NewLine &
                "                    @CotisationBovine," & System.Environment.NewLine &
                "                    @CotisationOvine," & System.Environment.NewLine &
                "                    @CotisationCaprine," & System.Environment.NewLine &
                "                    @NbJoursVache," & System.Environment.NewLine &
                "                    @NbJoursMale," & System.Environment.NewLine &
                "                    @NbJoursGenisse," & System.Environment.NewLine &
                "                    @UbeVache," & System.Environment.NewLine &
                "                    @UbeAutresBovins," & System.Environment.NewLine &
                "                    @NbOvinsLait," & System.Environment.NewLine &
                "                    @NbOvinsViande," & System.Environment.NewLine &
                "                    @NbOvinsEngrais," & System.Environment.NewLine &
                "                    @UbeOvinsRepro," & System.Environment.NewLine &
                "                    @UbeOvinsEngrais," & System.Environment.NewLine &
                "                    @NbCaprinsLait," & System.Environment.NewLine &
                "                    @NbCaprinsViande," & System.Environment.NewLine &
                "                    @NbCaprinsEngrais," & System.Environment.NewLine &
                "                    @UbeCaprinsRepro," & System.Environment.NewLine &
                "                    @UbeCaprinsEngrais," & System.Environment.NewLine &
                "                    @Departement);" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='U')" & System.Environment.NewLine &
                "            UPDATE stats.CALCUL_UBE" & System.Environment.NewLine &
                "            SET CotisationBovine=@CotisationBovine," & System.Environment.NewLine &
                "                CotisationOvine=@CotisationOvine," & System.Environment.NewLine &
                "                CotisationCaprine=@CotisationCaprine," & System.Environment.NewLine &
                "                NbJoursVache=@NbJoursVache," & System.Environment.NewLine &
                "                NbJoursMale=@NbJoursMale," & System.Environment.NewLine &
                "                NbJoursGenisse=@NbJoursGenisse," & System.Environment.NewLine &
                "                UbeVache=@UbeVache," & System.Environment.NewLine &
                "                UbeAutresBovins=@UbeAutresBovins," & System.Environment.NewLine &
                "                NbOvinsLait=@NbOvinsLait," & System.Environment.NewLine &
                "                NbOvinsViande=@NbOvinsViande," & System.Environment.NewLine &
                "                NbOvinsEngrais=@NbOvinsEngrais," & System.Environment.NewLine &
                "                UbeOvinsRepro=@UbeOvinsRepro," & System.Environment.NewLine &
                "                UbeOvinsEngrais=@UbeOvinsEngrais," & System.Environment.NewLine &
                "                NbCaprinsLait=@NbCaprinsLait," & System.Environment.NewLine &
                "                NbCaprinsViande=@NbCaprinsViande," & System.Environment.NewLine &
                "                NbCaprinsEngrais=@NbCaprinsEngrais," & System.Environment.NewLine &
                "                UbeCaprinsRepro=@UbeCaprinsRepro," & System.Environment.NewLine &
                "                UbeCaprinsEngrais=@UbeCaprinsEngrais," & System.Environment.NewLine &
                "                Departement=@Departement" & System.Environment.NewLine &
                "            WHERE ((CpCheptel=@CpCheptel) AND (NumCheptel=@NumCheptel) AND (CdAnnee=@CdAnnee));" & System.Environment.NewLine & System.Environment.NewLine &
                "     IF (@MODE='D')" & System.Environment.NewLine &
                "            DELETE FROM stats.CALCUL_UBE" & System.Environment.NewLine &
                "            WHERE ((CpCheptel=@CpCheptel) AND (NumCheptel=@NumCheptel) AND (CdAnnee=@CdAnnee));" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

            ' Reads by the full primary key, so it returns at most one row.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_get_CALCUL_UBE" & System.Environment.NewLine &
                "       @CpCheptel char(2)," & System.Environment.NewLine &
                "       @NumCheptel char(8)," & System.Environment.NewLine &
                "       @CdAnnee char(2)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT * FROM stats.CALCUL_UBE" & System.Environment.NewLine &
                "  WHERE ((CpCheptel=@CpCheptel) AND (NumCheptel=@NumCheptel) AND (CdAnnee=@CdAnnee));" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

            ' Reads the CALCUL_UBE table. @Departement is compared with
            ' LIKE, so it may be a pattern of at most two characters. Rows are sorted by herd.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_CALCUL_UBE_Annee" & System.Environment.NewLine &
                "       @CdAnnee char(2)," & System.Environment.NewLine &
                "       @Departement varchar(2)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT * FROM stats.CALCUL_UBE" & System.Environment.NewLine &
                "  WHERE ((CdAnnee=@CdAnnee) AND (Departement LIKE @Departement))" & System.Environment.NewLine &
                "  ORDER BY CpCheptel ASC, NumCheptel ASC" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

            ' Returns every year for one herd, latest first. CdAnnee is two-character text, so the
            ' order is textual: '10' comes before '09'.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_CALCUL_UBE_Cheptel" & System.Environment.NewLine &
                "       @CpCheptel char(2)," & System.Environment.NewLine &
                "       @NumCheptel char(8)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT * FROM stats.CALCUL_UBE" & System.Environment.NewLine &
                "  WHERE ((CpCheptel=@CpCheptel) AND (NumCheptel=@NumCheptel))" & System.Environment.NewLine &
                "  ORDER BY CdAnnee DESC" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

            ' Looks up counts by IdEffectif only. There is no ORDER BY, so if several rows match,
            ' the order they come back in is not fixed. Under the default ANSI_NULLS setting, a
            ' NULL @IdEffectif matches no row. This method does not create
            ' stats.EFF_PAR_CATEGORIE, which this procedure and the two after it read.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_get_EFF_PAR_CATEGORIE_Id" & System.Environment.NewLine &
                "       @IdEffectif int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT * FROM stats.EFF_PAR_CATEGORIE" & System.Environment.NewLine &
                "  WHERE IdEffectif=@IdEffectif;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

            ' DtEffectif is compared with =, so the time part must match exactly; a date without a
            ' time finds only rows stored at midnight. Filters on NumCheptel alone, without the
            ' CpCheptel that CALCUL_UBE uses.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_get_EFF_PAR_CATEGORIE_CheptelDateMode" & System.Environment.NewLine &
                "       @NumCheptel char(8)," & System.Environment.NewLine &
                "       @DtEffectif datetime," & System.Environment.NewLine &
                "       @CdModeExtraction char(5)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT * FROM stats.EFF_PAR_CATEGORIE" & System.Environment.NewLine &
                "  WHERE ((NumCheptel=@NumCheptel) AND (DtEffectif=@DtEffectif) AND (CdModeExtraction=@CdModeExtraction));" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

            ' Returns all counts for one herd, oldest first, filtering on NumCheptel alone.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_EFF_PAR_CATEGORIE" & System.Environment.NewLine &
                "       @NumCheptel char(8)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT * FROM stats.EFF_PAR_CATEGORIE" & System.Environment.NewLine &
                "  WHERE NumCheptel=@NumCheptel" & System.Environment.NewLine &
                "  ORDER BY DtEffectif;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

            ' Reads one detail by IDEffectifDetail. It has no ORDER BY, unlike
            ' sp_getcol_EFF_PAR_CATEGORIE_DETAIL below, which filters on CdEffectif and sorts by
            ' CpBovin, then NumBovin. A NULL argument matches no row under the default ANSI_NULLS
            ' setting.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_get_EFF_PAR_CATEGORIE_DETAIL" & System.Environment.NewLine &
                "       @IDEffectifDetail int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT * FROM stats.EFF_PAR_CATEGORIE_DETAIL" & System.Environment.NewLine &
                "  WHERE IDEffectifDetail=@IDEffectifDetail;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

            ' Returns the detail rows for one count (CdEffectif), ordered by animal.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_EFF_PAR_CATEGORIE_DETAIL" & System.Environment.NewLine &
                "       @CdEffectif int" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "  SELECT * FROM stats.EFF_PAR_CATEGORIE_DETAIL" & System.Environment.NewLine &
                "  WHERE CdEffectif=@CdEffectif" & System.Environment.NewLine &
                "  ORDER BY CpBovin ASC, NumBovin ASC;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

        End Sub

    End Class
End Namespace
