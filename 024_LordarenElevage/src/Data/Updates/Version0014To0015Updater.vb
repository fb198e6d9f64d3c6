' Moves the schema from version 14 to 15. It queues, in order: a recreated procedure that lists
' herds to bill for milk recording over a period, two complement types for organisme CRAEL, and a
' transfer of open FACL_BAXCO complements from EDE67 to CRAEL. The transfer is a copy followed by
' a close. The copy must run first: both steps select on DtFinValidite IS NULL and the UPDATE
' fills that column, so swapping them would copy nothing.
Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Prend les éleveurs Ballman Quarelia en facturation CL
    ''' </summary>
    Friend NotInheritable Class Version0014To0015Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Instanciation d'un objet de mise à jour depuis la version 14 vers la version 15 de la base de données
        ''' </summary>
        Public Sub New()
            ' Version pair 14 and 15, with the same worker and checker setup as the other updaters
            ' in this namespace.
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 14, 15)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' The drop is queued ahead of the CREATE because CREATE PROCEDURE fails when a
            ' procedure of that name already exists.
            EnqueueDropProcedure("ede.sp_extract_cheptel_for_Controle_Laitier_Quarelia", False)
            ' A zero or NULL @MaxElev becomes 100000, so a missing limit does not turn TOP into
            ' zero rows; the semicolon after that IF is needed before WITH. An ULTYCO line
            ' qualifies when DACOCL is on or before @DtFinPeriode and DAFICL is NULL or later than
            ' @DtDebPeriode, so a line closed on or before the period start is left out. COSU must
            ' be 0 and Cheptel must match the LIKE pattern @Departement. Herds already holding a
            ' FAC_CDE_COMMANDE for @CdAnnee, @CdPrestation and @Periode are removed, and the rest
            ' are sorted by Cheptel then DACOCL.
            EnqueueWithInfo("CREATE PROCEDURE ede.sp_extract_cheptel_for_Controle_Laitier_Quarelia" & System.Environment.NewLine &
                            "       @CdAnnee Char(2)," & System.Environment.NewLine &
                            "       @CdPrestation int," & System.Environment.NewLine &
                            "       @Departement varchar(3)," & System.Environment.NewLine &
                            "       @MaxElev int," & System.Environment.NewLine &
                            "       @Periode char(6)," & System.Environment.NewLine &
                            "       @DtDebPeriode datetime," & System.Environment.NewLine &
                            "       @DtFinPeriode datetime" & System.Environment.NewLine &
                            "AS" & System.Environment.NewLine &
                            "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                            "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & System.Environment.NewLine & System.Environment.NewLine &
                            "     WITH" & System.Environment.NewLine &
                            "     tmp_Eleveurs /* Table temporaire des éleveurs actif en fin de mois à facturer */" & System.Environment.NewLine &
                            "     AS (" & System.Environment.NewLine &
                            "         SELECT *" & System.Environment.NewLine &
                            "         FROM belterex.ULTYCO" & System.Environment.NewLine &
                            "         WHERE (((DACOCL<=@DtFinPeriode) AND (DAFICL Is Null))" & System.Environment.NewLine &
                            "             OR ((DACOCL<=@DtFinPeriode) AND (DAFICL>@DtDebPeriode)))" & System.Environment.NewLine &
                            "            AND (Cheptel like @Departement) AND (COSU=0)" & System.Environment.NewLine &
                            "        )," & System.Environment.NewLine &
                            "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & System.Environment.NewLine &
                            "     AS (" & System.Environment.NewLine &
                            "         SELECT tmp_Eleveurs.*" & System.Environment.NewLine &
                            "         FROM (SELECT c.IDCommande," & System.Environment.NewLine &
                            "                      c.NumTiers" & System.Environment.NewLine &
                            "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & System.Environment.NewLine &
                            "               WHERE ((c.CdAnnee=@CdAnnee)" & System.Environment.NewLine &
                            "                  AND (c.CdPrestation=@CdPrestation)" & System.Environment.NewLine &
                            "                  AND (c.MoisCL=@Periode))" & System.Environment.NewLine &
                            "              ) AS Commandes" & System.Environment.NewLine &
                            "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumTiers = tmp_Eleveurs.Cheptel" & System.Environment.NewLine &
                            "         WHERE Commandes.IDCommande Is Null" & System.Environment.NewLine &
                            "        )" & System.Environment.NewLine & System.Environment.NewLine &
                            "     /* Renvoi des données */" & System.Environment.NewLine &
                            "     SELECT TOP (@MaxElev)" & System.Environment.NewLine &
                            "            tmp_Restant.*" & System.Environment.NewLine &
                            "     FROM tmp_Restant" & System.Environment.NewLine &
                            "     ORDER BY Cheptel, DACOCL;" & System.Environment.NewLine & System.Environment.NewLine &
                            "END")
            ' Registers FACL_BAXCO for CRAEL, the type code that the complements copied below
            ' keep.
            EnqueueWithInfo("INSERT INTO [ref].[CHEP_TYPE_COMPLEMENT] ([IdTypeComplement], [CdOrganisme], [LibTypeComplement])" & System.Environment.NewLine &
                            "VALUES ('FACL_BAXCO', 'CRAEL', 'Facturation CL - Cheptel Ballman exempt de cotisation de base');")
            ' Adds FACL_PRXLO for CRAEL; no herd is given this type in this update.
            EnqueueWithInfo("INSERT INTO [ref].[CHEP_TYPE_COMPLEMENT] ([IdTypeComplement], [CdOrganisme], [LibTypeComplement])" & System.Environment.NewLine &
                            "VALUES ('FACL_PRXLO', 'CRAEL', 'Facturation CL - Pas de location de préleveur Robot');")
            ' Each open EDE67 FACL_BAXCO row yields a CRAEL row with the same herd and type, a
            ' fixed start date, and no end date or observations. There is no column list, so the
            ' selected values fill the table's columns by position and must follow its column
            ' order.
            EnqueueWithInfo("INSERT INTO ede.CHEP_COMPLEMENTS" & System.Environment.NewLine &
                            "SELECT c.Cheptel," & System.Environment.NewLine &
                            "       'CRAEL' AS CdOrganisme," & System.Environment.NewLine &
                            "       c.CdTypeComplement," & System.Environment.NewLine &
                            "       '01/01/2009' AS DtDebutValidite," & System.Environment.NewLine &
                            "       NULL AS DtFinValidite," & System.Environment.NewLine &
                            "       NULL AS Observations" & System.Environment.NewLine &
                            "FROM (SELECT * FROM ede.CHEP_COMPLEMENTS" & System.Environment.NewLine &
                            "      WHERE CdTypeComplement='FACL_BAXCO' AND CdOrganisme='EDE67' AND DtFinValidite IS NULL" & System.Environment.NewLine &
                            "     ) AS c")
            ' Ends the EDE67 rows on the day just before the start date given to their CRAEL
            ' copies, so the two validity periods meet without overlap. The unseparated yyyymmdd
            ' literal is read the same under any language setting.
            EnqueueWithInfo("UPDATE ede.CHEP_COMPLEMENTS SET DtFinValidite='20081231'" & System.Environment.NewLine &
                            "WHERE CdTypeComplement='FACL_BAXCO' AND CdOrganisme='EDE67' AND DtFinValidite IS NULL;")
        End Sub

    End Class
End Namespace
