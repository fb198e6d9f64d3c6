' Moves the database from schema 72 to 73 in three independent parts: the stats objects around
' ANO_CHEP_BELLEMEX, a new body for stats.Action_CALCUL_UBE, and the STANCH list in
' ref.REF_DIVERS. The anomaly objects form one flow. Rows of a new load carry Synchro 2 beside the
' previous load's rows at 1. sp_Finalize_ANO_CHEP_BELLEMEX then carries statuses across and keeps
' only the new rows, now renumbered to 1. The two sp_get procedures read the rows through a view
' joined to belterex.ADR.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates

    Friend NotInheritable Class Version0072To0073Updater
        Inherits BaseSqlServerUpdater

#Region "Constructors"

        Public Sub New()
            ' 72 and 73 must stay in step with the updater before this one, which ends at 72.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 72, 73)
        End Sub

#End Region

#Region "BaseSqlServerUpdater implementation"

        ''' <summary>
        ''' The three calls touch separate objects, so their order here only fixes the order of the
        ''' queued commands.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Queues twelve commands: six drops, then the table, the action procedure, the view,
            ' the two readers and sp_Finalize. Each create depends on the table, and the readers
            ' also depend on the view, so this order must be kept.
            Create_ANO_CHEP_BELLEMEX()
            ' ALTER replaces the body in place instead of dropping it, so permissions on the
            ' procedure are kept, but it requires the procedure to exist already.
            Correction_CALCUL_UBE()
            ' Changes only data in ref.REF_DIVERS and does not depend on the two calls before it.
            Maj_References()
        End Sub

        ''' <summary>
        ''' Ajout des objets BDD concernant les anomalies CHEP / Bellemex : 
        ''' table, view et procedure.
        ''' </summary>
        Private Sub Create_ANO_CHEP_BELLEMEX()
            ' Dropping first means that each later CREATE does not meet an existing object of the
            ' same name. The drops run from the most dependent objects down to the table.
            EnqueueDropProcedure("stats.sp_Finalize_ANO_CHEP_BELLEMEX", True)
            EnqueueDropProcedure("stats.sp_getcol_V_ANO_CHEP_BELLEMEX", True)
            EnqueueDropProcedure("stats.sp_get_V_ANO_CHEP_BELLEMEX", True)
            EnqueueDropProcedure("stats.Action_ANO_CHEP_BELLEMEX", True)
            ' The view must go before the table: while a SCHEMABINDING view refers to it, SQL
            ' Server refuses to drop the table.
            EnqueueDropView("stats.V_ANO_CHEP_BELLEMEX", True)
            ' Dropping the table discards every stored anomaly, including statuses already set.
            ' The table is recreated empty and is refilled only by later loads.
            EnqueueDropTable("stats.ANO_CHEP_BELLEMEX", True)

            ' The key (Cheptel, CodeEntBellemex, Synchro) allows one row per herd and code for each
            ' Synchro value. sp_Finalize relies on this to pair at most one previous row with each
            ' current row. With IGNORE_DUP_KEY OFF, a duplicate insert raises an error instead of
            ' being skipped.
            EnqueueWithInfo("CREATE TABLE stats.ANO_CHEP_BELLEMEX (" & Environment.NewLine &
                "  Cheptel char(8) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  CodeEntBellemex char(10) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  IdEntBellemex varchar(16) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  Synchro tinyint NOT NULL," & Environment.NewLine &
                "  CodeAnomalie int NOT NULL," & Environment.NewLine &
                "  LibelleAnomalie varchar(250) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  DtAnomalie datetime NOT NULL," & Environment.NewLine &
                "  Statut char(1) COLLATE French_CI_AS NOT NULL," & Environment.NewLine &
                "  EstBovins bit NOT NULL," & Environment.NewLine &
                "  EstOvins bit NOT NULL," & Environment.NewLine &
                "  EstCaprins bit NOT NULL," & Environment.NewLine &
                "  EstPorcins bit NOT NULL," & Environment.NewLine &
                "  EstVolailles bit NOT NULL," & Environment.NewLine &
                "  Categorie varchar(4) COLLATE French_CI_AS NULL," & Environment.NewLine &
                "  CONSTRAINT ANO_CHEP_BELLEMEX_pk PRIMARY KEY CLUSTERED (Cheptel, CodeEntBellemex, Synchro)" & Environment.NewLine &
                "    WITH (" & Environment.NewLine &
                "      PAD_INDEX = OFF, IGNORE_DUP_KEY = OFF, STATISTICS_NORECOMPUTE = OFF," & Environment.NewLine &
                "      ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON)" & Environment.NewLine &
                ")" & Environment.NewLine &
                "ON [PRIMARY]")

            EnqueueWithInfo("CREATE PROCEDURE stats.Action_ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @Cheptel char(8)," & Environment.NewLine &
                "       @CodeEntBellemex char(10)," & Environment.NewLine &
                "       @IdEntBellemex varchar(16)," & Environment.NewLine &
                "       @Synchro tinyint," & Environment.NewLine &
                "       @CodeAnomalie int," & Environment.NewLine &
                "       @LibelleAnomalie varchar(250)," & Environment.NewLine &
                "       @DtAnomalie datetime," & Environment.NewLine &
                "       @Statut char(1)," & Environment.NewLine &
                "       @EstBovins bit," & Environment.NewLine &
                "       @EstOvins bit," & Environment.NewLine &
                "       @EstCaprins bit," & Environment.NewLine &
                "       @EstPorcins bit," & Environment.NewLine &
                "       @EstVolailles bit," & Environment.NewLine &
                "       @Categorie varchar(4)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            INSERT INTO stats.ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "                   (Cheptel," & Environment.NewLine &
                "                    CodeEntBellemex," & Environment.NewLine &
                "                    IdEntBellemex," & Environment.NewLine &
                "                    Synchro," & Environment.NewLine &
                "                    CodeAnomalie," & Environment.NewLine &
                "                    LibelleAnomalie," & Environment.NewLine &
                "                    DtAnomalie," & Environment.NewLine &
                "                    Statut," & Environment.NewLine &
                "                    EstBovins," & Environment.NewLine &
                "                    EstOvins," & Environment.NewLine &
                "                    EstCaprins," & Environment.NewLine &
                "                    EstPorcins," & Environment.NewLine &
                "                    EstVolailles," & Environment.NewLine &
                "                    Categorie)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@Cheptel," & Environment.NewLine &
                "                    @CodeEntBellemex," & Environment.NewLine &
                "                    @IdEntBellemex," & Environment.NewLine &
                "                    @Synchro," & Environment.NewLine &
                "                    @CodeAnomalie," & Environment.NewLine &
                "                    @LibelleAnomalie," & Environment.NewLine &
                "                    @DtAnomalie," & Environment.NewLine &
                "                    @Statut," & Environment.NewLine &
                "                    @EstBovins," & Environment.NewLine &
                "                    @EstOvins," & Environment.NewLine &
                "                    @EstCaprins," & Environment.NewLine &
                "                    @EstPorcins," & Environment.NewLine &
                "                    @EstVolailles," & Environment.NewLine &
                "                    @Categorie);" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE stats.ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "            SET IdEntBellemex=@IdEntBellemex," & Environment.NewLine &
                "                CodeAnomalie=@CodeAnomalie," & Environment.NewLine &
                "                LibelleAnomalie=@LibelleAnomalie," & Environment.NewLine &
                "                DtAnomalie=@DtAnomalie," & Environment.NewLine &
                "                Statut=@Statut," & Environment.NewLine &
                "                EstBovins=@EstBovins," & Environment.NewLine &
                "                EstOvins=@EstOvins," & Environment.NewLine &
                "                EstCaprins=@EstCaprins," & Environment.NewLine &
                "                EstPorcins=@EstPorcins," & Environment.NewLine &
                "                EstVolailles=@EstVolailles," & Environment.NewLine &
                "                Categorie=@Categorie" & Environment.NewLine &
                "            WHERE ((Cheptel=@Cheptel) AND (CodeEntBellemex=@CodeEntBellemex) AND (Synchro=@Synchro));" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM stats.ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "            WHERE ((Cheptel=@Cheptel) AND (CodeEntBellemex=@CodeEntBellemex) AND (Synchro=@Synchro));" & Environment.NewLine & Environment.NewLine &
                "END")

            ' SCHEMABINDING stops the table and belterex.ADR from being altered in ways that affect
            ' these columns while the view exists. The INNER JOIN hides anomalies whose Cheptel
            ' has no ADR row, so sp_get and sp_getcol cannot return them. ISNULL on Civil stops a
            ' missing title from making the whole name NULL: with Civil NULL, ' ' + Nom is trimmed
            ' back to Nom. A NULL Nom still gives a NULL NomEleveur.
            EnqueueWithInfo("CREATE VIEW stats.V_ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "WITH SCHEMABINDING" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "  SELECT ano.Cheptel," & Environment.NewLine &
                "         ano.CodeEntBellemex," & Environment.NewLine &
                "         ano.IdEntBellemex," & Environment.NewLine &
                "         ano.Synchro," & Environment.NewLine &
                "         ano.CodeAnomalie," & Environment.NewLine &
                "         ano.LibelleAnomalie," & Environment.NewLine &
                "         ano.DtAnomalie," & Environment.NewLine &
                "         ano.Statut," & Environment.NewLine &
                "         ano.EstBovins," & Environment.NewLine &
                "         ano.EstOvins," & Environment.NewLine &
                "         ano.EstCaprins," & Environment.NewLine &
                "         ano.EstPorcins," & Environment.NewLine &
                "         ano.EstVolailles," & Environment.NewLine &
                "         ano.Categorie," & Environment.NewLine &
                "         RTRIM(LTRIM(ISNULL(ad.Civil,'') + ' ' + ad.Nom)) AS NomEleveur," & Environment.NewLine &
                "         ad.Commune" & Environment.NewLine &
                "  FROM stats.ANO_CHEP_BELLEMEX ano" & Environment.NewLine &
                "  INNER JOIN belterex.ADR ad ON (ano.Cheptel=ad.Cheptel);")

            ' Looks up one full key, so it returns at most one row, with every view column
            ' including NomEleveur and Commune. The result is empty both when the anomaly is
            ' absent and when its Cheptel has no belterex.ADR row. After sp_Finalize has run,
            ' every row has Synchro 1, so callers pass 1.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_get_V_ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "       @Cheptel char(8)," & Environment.NewLine &
                "       @CodeEntBellemex char(10)," & Environment.NewLine &
                "       @Synchro tinyint" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "  SELECT * FROM stats.V_ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "  WHERE ((Cheptel=@Cheptel) AND (CodeEntBellemex=@CodeEntBellemex) AND (Synchro=@Synchro));" & Environment.NewLine & Environment.NewLine &
                "END")

            ' Three conditions must all hold. @Departement is a LIKE pattern on Cheptel, so the
            ' caller supplies any wildcard: '35%' keeps herds starting with 35.
            ' @OnlyWithoutStatut=1 keeps only Statut '-', while 0 keeps every status. A row passes
            ' the species test if any enabled flag matches one it has, or if @AvecAucuns=1 and it
            ' has none. With only @AvecOvins=1, a row with EstOvins and EstBovins set passes, but
            ' one with only EstBovins set does not. All species flags at 0, or a NULL @Departement
            ' or @OnlyWithoutStatut, returns nothing.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_getcol_V_ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "       @Departement varchar(3)," & Environment.NewLine &
                "       @OnlyWithoutStatut bit," & Environment.NewLine &
                "       @AvecBovins bit," & Environment.NewLine &
                "       @AvecOvins bit," & Environment.NewLine &
                "       @AvecCaprins bit," & Environment.NewLine &
                "       @AvecPorcins bit," & Environment.NewLine &
                "       @AvecVolailles bit," & Environment.NewLine &
                "       @AvecAucuns bit" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                "  SELECT *" & Environment.NewLine &
                "  FROM stats.V_ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "  WHERE ((Cheptel like @Departement)" & Environment.NewLine &
                "     AND (((@OnlyWithoutStatut=1) AND (Statut='-')) OR (@OnlyWithoutStatut=0))" & Environment.NewLine &
                "     AND (((@AvecBovins=1) AND (EstBovins=1))" & Environment.NewLine &
                "       OR ((@AvecOvins=1) AND (EstOvins=1))" & Environment.NewLine &
                "       OR ((@AvecCaprins=1) AND (EstCaprins=1))" & Environment.NewLine &
                "       OR ((@AvecPorcins=1) AND (EstPorcins=1))" & Environment.NewLine &
                "       OR ((@AvecVolailles=1) AND (EstVolailles=1))" & Environment.NewLine &
                "       OR ((@AvecAucuns=1) AND (EstBovins=0) AND (EstOvins=0) AND (EstCaprins=0) AND (EstPorcins=0) AND (EstVolailles=0))" & Environment.NewLine &
                "         )" & Environment.NewLine &
                "        );" & Environment.NewLine & Environment.NewLine &
                "END")

            ' The three statements must run in this order, since deleting first would lose every
            ' status to carry over. Example: previous rows (C1,E1,1,'T',d1) and (C3,E3,1,'X',d4),
            ' new rows (C1,E1,2,'-',d2) and (C2,E2,2,'-',d3). The first UPDATE gives the C1 new
            ' row 'T' and d1. The DELETE removes both Synchro 1 rows, so the C3 anomaly missing
            ' from the new load disappears. The last UPDATE has no WHERE and sets every remaining
            ' row to 1. Called with no Synchro 2 rows, it empties the table.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_Finalize_ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine & Environment.NewLine &
                vbTab & "/* Conservation des champs Statut et DtAnomalie" & Environment.NewLine &
                "       lorsque l'enregistrement courant (Synchro=2) trouve déjà une correspondance" & Environment.NewLine &
                "       avec les enregistrements du chargement précédent (Synchro=1) en lien par" & Environment.NewLine &
                "       la clé 'Cheptel+CodeEntBellemex' */" & Environment.NewLine &
                vbTab & "UPDATE stats.ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "    SET Statut=previous.Statut," & Environment.NewLine &
                "        DtAnomalie=previous.DtAnomalie" & Environment.NewLine &
                "    FROM stats.ANO_CHEP_BELLEMEX cur" & Environment.NewLine &
                "    INNER JOIN (SELECT *" & Environment.NewLine &
                "               FROM stats.ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "               WHERE (Synchro=1)) AS previous" & Environment.NewLine &
                "    ON ((cur.Cheptel=previous.Cheptel) AND (cur.CodeEntBellemex=Previous.CodeEntBellemex))" & Environment.NewLine &
                "    WHERE (cur.Synchro=2);" & Environment.NewLine & Environment.NewLine &
                "    /* Suppression des enregistrements du chargement précédent */" & Environment.NewLine &
                "    DELETE FROM stats.ANO_CHEP_BELLEMEX WHERE (Synchro=1);" & Environment.NewLine & Environment.NewLine &
                "    /* Changement de l'indicateur de synchronisation de 2 en 1 pour les enregistrements" & Environment.NewLine &
                "       dernièrement chargés */" & Environment.NewLine &
                "    UPDATE stats.ANO_CHEP_BELLEMEX" & Environment.NewLine &
                "    SET Synchro=1;" & Environment.NewLine & Environment.NewLine &
                "END")
        End Sub

        ''' <summary>
        ''' Correction de la procédure stats.Action_CALCUL_UBE.
        ''' </summary>
        Private Sub Correction_CALCUL_UBE()
            EnqueueWithInfo("ALTER PROCEDURE stats.Action_CALCUL_UBE" & Environment.NewLine &
                "       @MODE char(1)," & Environment.NewLine &
                "       @CpCheptel char(2)," & Environment.NewLine &
                "       @NumCheptel char(8)," & Environment.NewLine &
                "       @CdAnnee char(2)," & Environment.NewLine &
                "       @CotisationBovine decimal(8, 2)," & Environment.NewLine &
                "       @CotisationOvine decimal(8, 2)," & Environment.NewLine &
                "       @CotisationCaprine decimal(8, 2)," & Environment.NewLine &
                "       @NbJoursVache int," & Environment.NewLine &
                "       @NbJoursMale int," & Environment.NewLine &
                "       @NbJoursGenisse int," & Environment.NewLine &
                "       @UbeVache decimal(6, 2)," & Environment.NewLine &
                "       @UbeAutresBovins decimal(6, 2)," & Environment.NewLine &
                "       @NbOvinsLait int," & Environment.NewLine &
                "       @NbOvinsViande int," & Environment.NewLine &
                "       @NbOvinsEngrais int," & Environment.NewLine &
                "       @UbeOvinsRepro decimal(6, 2)," & Environment.NewLine &
                "       @UbeOvinsEngrais decimal(6, 2)," & Environment.NewLine &
                "       @NbCaprinsLait int," & Environment.NewLine &
                "       @NbCaprinsViande int," & Environment.NewLine &
                "       @NbCaprinsEngrais int," & Environment.NewLine &
                "       @UbeCaprinsRepro decimal(6, 2)," & Environment.NewLine &
                "       @UbeCaprinsEngrais decimal(6, 2)," & Environment.NewLine &
                "       @Departement char(2)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                "     IF (@MODE='I')" & Environment.NewLine &
                "            INSERT INTO stats.CALCUL_UBE" & Environment.NewLine &
                "                   (CpCheptel," & Environment.NewLine &
                "                    NumCheptel," & Environment.NewLine &
                "                    CdAnnee," & Environment.NewLine &
                "                    CotisationBovine," & Environment.NewLine &
                "                    CotisationOvine," & Environment.NewLine &
                "                    CotisationCaprine," & Environment.NewLine &
                "                    NbJoursVache," & Environment.NewLine &
                "                    NbJoursMale," & Environment.NewLine &
                "                    NbJoursGenisse," & Environment.NewLine &
                "                    UbeVache," & Environment.NewLine &
                "                    UbeAutresBovins," & Environment.NewLine &
                "                    NbOvinsLait," & Environment.NewLine &
                "                    NbOvinsViande," & Environment.NewLine &
                "                    NbOvinsEngrais," & Environment.NewLine &
                "                    UbeOvinsRepro," & Environment.NewLine &
                "                    UbeOvinsEngrais," & Environment.NewLine &
                "                    NbCaprinsLait," & Environment.NewLine &
                "                    NbCaprinsViande," & Environment.NewLine &
                "                    NbCaprinsEngrais," & Environment.NewLine &
                "                    UbeCaprinsRepro," & Environment.NewLine &
                "                    UbeCaprinsEngrais," & Environment.NewLine &
                "                    Departement)" & Environment.NewLine &
                "            VALUES" & Environment.NewLine &
                "                   (@CpCheptel," & Environment.NewLine &
                "                    @NumCheptel," & Environment.NewLine &
                "                    @CdAnnee," & Environment.NewLine &
                "                    @CotisationBovine," & Environment.NewLine &
                "                    @CotisationOvine," & Environment.NewLine &
                "                    @CotisationCaprine," & Environment.NewLine &
                "                    @NbJoursVache," & Environment.NewLine &
                "                    @NbJoursMale," & Environment.NewLine &
                "                    @NbJoursGenisse," & Environment.NewLine &
                "                    @UbeVache," & Environment.NewLine &
                "                    @UbeAutresBovins," & Environment.NewLine &
                "                    @NbOvinsLait," & Environment.NewLine &
                "                    @NbOvinsViande," & Environment.NewLine &
                "                    @NbOvinsEngrais," & Environment.NewLine &
                "                    @UbeOvinsRepro," & Environment.NewLine &
                "                    @UbeOvinsEngrais," & Environment.NewLine &
                "                    @NbCaprinsLait," & Environment.NewLine &
                "                    @NbCaprinsViande," & Environment.NewLine &
                "                    @NbCaprinsEngrais," & Environment.NewLine &
                "                    @UbeCaprinsRepro," & Environment.NewLine &
                "                    @UbeCaprinsEngrais," & Environment.NewLine &
                "                    @Departement);" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='U')" & Environment.NewLine &
                "            UPDATE stats.CALCUL_UBE" & Environment.NewLine &
                "            SET CotisationBovine=@CotisationBovine," & Environment.NewLine &
                "                CotisationOvine=@CotisationOvine," & Environment.NewLine &
                "                CotisationCaprine=@CotisationCaprine," & Environment.NewLine &
                "                NbJoursVache=@NbJoursVache," & Environment.NewLine &
                "                NbJoursMale=@NbJoursMale," & Environment.NewLine &
                "                NbJoursGenisse=@NbJoursGenisse," & Environment.NewLine &
                "                UbeVache=@UbeVache," & Environment.NewLine &
                "                UbeAutresBovins=@UbeAutresBovins," & Environment.NewLine &
                "                NbOvinsLait=@NbOvinsLait," & Environment.NewLine &
                "                NbOvinsViande=@NbOvinsViande," & Environment.NewLine &
                "                NbOvinsEngrais=@NbOvinsEngrais," & Environment.NewLine &
                "                UbeOvinsRepro=@UbeOvinsRepro," & Environment.NewLine &
                "                UbeOvinsEngrais=@UbeOvinsEngrais," & Environment.NewLine &
                "                NbCaprinsLait=@NbCaprinsLait," & Environment.NewLine &
                "                NbCaprinsViande=@NbCaprinsViande," & Environment.NewLine &
                "                NbCaprinsEngrais=@NbCaprinsEngrais," & Environment.NewLine &
                "                UbeCaprinsRepro=@UbeCaprinsRepro," & Environment.NewLine &
                "                UbeCaprinsEngrais=@UbeCaprinsEngrais," & Environment.NewLine &
                "                Departement=@Departement" & Environment.NewLine &
                "            WHERE ((CpCheptel=@CpCheptel) AND (NumCheptel=@NumCheptel) AND (CdAnnee=@CdAnnee));" & Environment.NewLine & Environment.NewLine &
                "     IF (@MODE='D')" & Environment.NewLine &
                "            DELETE FROM stats.CALCUL_UBE" & Environment.NewLine &
                "            WHERE ((CpCheptel=@CpCheptel) AND (NumCheptel=@NumCheptel) AND (CdAnnee=@CdAnnee));" & Environment.NewLine & Environment.NewLine &
                "END")
        End Sub

        ''' <summary>
        ''' Ajout des références STANCH.
        ''' </summary>
        Private Sub Maj_References()
            ' Deleting every STANCH row first makes the six inserts below the complete list, with
            ' no duplicates or leftover codes, whether or not STANCH rows existed before the step.
            Enqueue("DELETE FROM ref.REF_DIVERS WHERE CodeRef='STANCH';")
            ' Each ValRef is a single character so it fits ANO_CHEP_BELLEMEX.Statut char(1). '-' is
            ' the value sp_getcol_V_ANO_CHEP_BELLEMEX treats as not yet handled. Ordre is left NULL
            ' for all six rows.
            Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('STANCH','-','Non traité',NULL);")
            ' Nothing in stats.ANO_CHEP_BELLEMEX checks Statut against this list, so the column
            ' accepts any single character. The list pairs each code with its label in LibRef.
            Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('STANCH','T','Traité',NULL);")
            Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('STANCH','D','Dossier envoyé',NULL);")
            Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('STANCH','X','A expertiser',NULL);")
            Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('STANCH','C','A contacter',NULL);")
            Enqueue("INSERT INTO ref.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('STANCH','I','A voir en interne (Service Exemple)',NULL);")
        End Sub

#End Region

    End Class

End Namespace
