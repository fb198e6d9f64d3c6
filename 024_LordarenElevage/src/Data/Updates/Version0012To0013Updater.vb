Namespace Lordaren.Elevage.Data.Updates

    ''' <summary>
    ''' Schema step that replaces the milk-recording billing extraction with one that takes a
    ''' month-end date.
    ''' </summary>
    Friend NotInheritable Class Version0012To0013Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Built the same way as the 9-to-10 updater's constructor: a new EdeDataChecker and the
        ''' EdeDataWorker.NewInstance() result go to the base class with a fixed version pair.
        ''' </summary>
        Public Sub New()
            ' The versions 12 and 13 are the same pair as in the class name.
            MyBase.New(EdeDataWorker.NewInstance(), _
                       New EdeDataChecker(), _
                       12, 13)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            'Drop de la PS Sp_extract_cheptel_for_Controle_Laitier
            MyBase.EnqueueDropProcedure("ede.sp_extract_cheptel_for_Controle_Laitier", True)

            'Création de la PS Sp_extract_cheptel_for_Controle_Laitier_2008
            MyBase.EnqueueWithInfo("CREATE PROCEDURE ede.sp_extract_cheptel_for_Controle_Laitier_2008" & Environment.NewLine & _
                                   "       @CdAnnee Char(2)," & Environment.NewLine & _
                                   "       @CdPrestation int," & Environment.NewLine & _
                                   "       @Departement varchar(3)," & Environment.NewLine & _
                                   "       @MaxElev int," & Environment.NewLine & _
                                   "       @MoisCl char(6)," & Environment.NewLine & _
                                   "       @DtFinMois datetime" & Environment.NewLine & _
                                   "AS" & Environment.NewLine & _
                                   "BEGIN" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "     WITH" & Environment.NewLine & _
                                   "     tmp_Eleveurs /* Table temporaire des éleveurs actif en fin de mois à facturer */" & Environment.NewLine & _
                                   "     AS (" & Environment.NewLine & _
                                   "         SELECT Cheptel," & Environment.NewLine & _
                                   "                NACOCL AS NatureControle," & Environment.NewLine & _
                                   "                REMESU AS ResponsableMesure," & Environment.NewLine & _
                                   "                TROBCL AS NbTraiteObserve," & Environment.NewLine & _
                                   "                FRPACL AS FrequencePassage," & Environment.NewLine & _
                                   "                SECHCL AS SecteurCl," & Environment.NewLine & _
                                   "                PRROTR AS PresenceRobot" & Environment.NewLine & _
                                   "         FROM belterex.ULTYCO" & Environment.NewLine & _
                                   "         WHERE ((DACOCL<=@DtFinMois)" & Environment.NewLine & _
                                   "            AND (DAFICL Is Null))" & Environment.NewLine & _
                                   "            OR ((DACOCL<=@DtFinMois)" & Environment.NewLine & _
                                   "            AND (DAFICL>=@DtFinMois))" & Environment.NewLine & _
                                   "        )," & Environment.NewLine & _
                                   "     tmp_Controle /* Création de la table temporaire complétée du dernier contrôle */" & Environment.NewLine & _
                                   "     AS (" & Environment.NewLine & _
                                   "         SELECT tmp_Eleveurs.*," & Environment.NewLine & _
                                   "                DernierControle.DatCtle," & Environment.NewLine & _
                                   "                DernierControle.TroupNbVP" & Environment.NewLine & _
                                   "         FROM tmp_Eleveurs" & Environment.NewLine & _
                                   "              LEFT JOIN (SELECT r.NumCheptel," & Environment.NewLine & _
                                   "                                r.DatCtle," & Environment.NewLine & _
                                   "                                r.TroupNbVP" & Environment.NewLine & _
                                   "                         FROM (SELECT NumCheptel," & Environment.NewLine & _
                                   "                                      Max(DatCtle) AS MaxDeDatCtle" & Environment.NewLine & _
                                   "                               FROM belterex.V_REFLETS" & Environment.NewLine & _
                                   "                               WHERE DatCtle<=@DtFinMois" & Environment.NewLine & _
                                   "                               GROUP BY NumCheptel) AS MaxControle" & Environment.NewLine & _
                                   "                         INNER JOIN belterex.V_REFLETS r" & Environment.NewLine & _
                                   "                         ON (MaxControle.MaxDeDatCtle = r.DatCtle) AND (MaxControle.NumCheptel = r.NumCheptel)) AS DernierControle" & Environment.NewLine & _
                                   "              ON tmp_Eleveurs.Cheptel = DernierControle.NumCheptel" & Environment.NewLine & _
                                   "        )," & Environment.NewLine & _
                                   "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine & _
                                   "     AS (" & Environment.NewLine & _
                                   "         SELECT tmp_Controle.*," & Environment.NewLine & _
                                   "                @MoisCl AS MoisCl," & Environment.NewLine & _
                                   "                @DtFinMois AS DtFinMois," & Environment.NewLine & _
                                   "                Commandes.IDCommande" & Environment.NewLine & _
                                   "         FROM (SELECT c.IDCommande," & Environment.NewLine & _
                                   "                      c.NumTiers" & Environment.NewLine & _
                                   "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine & _
                                   "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine & _
                                   "                  AND (c.CdPrestation=@CdPrestation)" & Environment.NewLine & _
                                   "                  AND (c.MoisCL=@MoisCl))" & Environment.NewLine & _
                                   "              ) AS Commandes" & Environment.NewLine & _
                                   "         RIGHT JOIN tmp_Controle ON Commandes.NumTiers = tmp_Controle.Cheptel" & Environment.NewLine & _
                                   "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine & _
                                   "        )" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "     /* Renvoi des données */" & Environment.NewLine & _
                                   "     SELECT TOP (@MaxElev)" & Environment.NewLine & _
                                   "            tmp_Restant.*" & Environment.NewLine & _
                                   "     FROM tmp_Restant" & Environment.NewLine & _
                                   "     WHERE (Cheptel LIKE @Departement)" & Environment.NewLine & _
                                   "     ORDER BY Cheptel;" & Environment.NewLine & _
                                   Environment.NewLine & _
                                   "END")
        End Sub

    End Class

End Namespace
