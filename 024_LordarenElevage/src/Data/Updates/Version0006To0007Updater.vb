' Supplies the SQL for the step numbered 6 to 7: a single ALTER PROCEDURE that replaces the body
' of ede.sp_extract_cheptel_for_cotisation_ECB. The constructor passes a worker, a checker and the
' pair 6 and 7 to BaseSqlServerUpdater. FillSqlCommands hands the whole procedure text to
' EnqueueWithInfo as one string, since T-SQL needs ALTER PROCEDURE alone in its batch. The
' parameter list matches the one set by Version0005To0006Updater, so the procedure keeps the same
' names, types and order of arguments.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Sealed and visible only inside its assembly. Its ALTER PROCEDURE fails in SQL Server if the
    ''' procedure does not exist, so the procedure must already be present when the statement
    ''' executes, just as for the matching statement in Version0005To0006Updater.
    ''' </summary>
    Friend NotInheritable Class Version0006To0007Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Needs no arguments; every setting is fixed in the base constructor call.
        ''' </summary>
        Public Sub New()
            ' Uses the same kinds of worker and checker as Version0005To0006Updater, with 6 and 7
            ' in place of 5 and 6, so the first number here equals that updater's second.
            MyBase.New(EdeDataWorker.NewInstance(), New EdeDataChecker(), 6, 7)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' The text matches the version 5 to 6 body of this procedure except for its source of
            ' the milk-recording dates. These now come from belterex.CL_UL, matched on Cheptel, using
            ' TDaCrea and TDaCes. The output column names DtDebCL and DtFinCL are kept, so the
            ' result has the same shape as before. The rules are unchanged: the ECB contract must
            ' have no end date, and the CL_UL row must be missing, have no creation date, or have
            ' a cessation date. Rows are kept only for a selected category among the four, with a
            ' null flag selecting nothing. @MaxElev of 0 or null becomes 100000. TOP applies after
            ' the department pattern and the ORDER BY on NumCheptel.
            Me.EnqueueWithInfo("ALTER PROCEDURE ede.sp_extract_cheptel_for_cotisation_ECB" & Environment.NewLine &
                                   "       @CdAnnee Char(2)," & Environment.NewLine &
                                   "       @AdhCPL bit," & Environment.NewLine &
                                   "       @AdhCPV bit," & Environment.NewLine &
                                   "       @AdhHCP bit," & Environment.NewLine &
                                   "       @AdhCPLV bit," & Environment.NewLine &
                                   "       @CdPrestation int," & Environment.NewLine &
                                   "       @Departement varchar(3)," & Environment.NewLine &
                                   "       @MaxElev int" & Environment.NewLine &
                                   "AS" & Environment.NewLine &
                                   "BEGIN" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     WITH" & Environment.NewLine &
                                   "     tmp_Eleveurs /* Table temporaire des éleveurs à facturer */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel AS NumCheptel," & Environment.NewLine &
                                   "                belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.NbBovin," & Environment.NewLine &
                                   "                belterex.ECB.TDDebCon AS DtDebECB," & Environment.NewLine &
                                   "                belterex.ECB.TDFinCon AS DtFinECB," & Environment.NewLine &
                                   "                belterex.CL_UL.TDaCrea AS DtDebCL," & Environment.NewLine &
                                   "                belterex.CL_UL.TDaCes AS DtFinCL," & Environment.NewLine &
                                   "                belterex.CHS.AdhFil," & Environment.NewLine &
                                   "                belterex.CHS.AdhCCBV," & Environment.NewLine &
                                   "                belterex.CHS.AdhCL," & Environment.NewLine &
                                   "                belterex.CHS.Categorie" & Environment.NewLine &
                                   "        FROM belterex.V_MVT_ELEVEUR_BOVIN_ACTIF" & Environment.NewLine &
                                   "        INNER JOIN ((belterex.ECB LEFT JOIN belterex.CL_UL ON belterex.ECB.Cheptel = belterex.CL_UL.Cheptel)" & Environment.NewLine &
                                   "        INNER JOIN belterex.CHS ON belterex.ECB.Cheptel = belterex.CHS.Cheptel) ON belterex.V_MVT_ELEVEUR_BOVIN_ACTIF.Cheptel = belterex.CHS.Cheptel" & Environment.NewLine &
                                   "        WHERE ((belterex.ECB.TDFinCon Is Null)" & Environment.NewLine &
                                   "           AND (belterex.CL_UL.TDaCrea Is Null))" & Environment.NewLine &
                                   "           OR ((belterex.ECB.TDFinCon Is Null)" & Environment.NewLine &
                                   "           AND (belterex.CL_UL.TDaCes Is Not Null))" & Environment.NewLine &
                                   "        )," & Environment.NewLine &
                                   "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT tmp_Eleveurs.*," & Environment.NewLine &
                                   "                Commandes.IDCommande" & Environment.NewLine &
                                   "         FROM (SELECT c.IDCommande," & Environment.NewLine &
                                   "                      c.NumTiers" & Environment.NewLine &
                                   "               FROM INTER_SERVICES.dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                                   "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
                                   "                  AND (c.CdPrestation=@CdPrestation))" & Environment.NewLine &
                                   "              ) AS Commandes" & Environment.NewLine &
                                   "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumTiers = tmp_Eleveurs.NumCheptel" & Environment.NewLine &
                                   "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
                                   "        )," & Environment.NewLine &
                                   "     tmp_FiltreCategorie /* Filtrage des catégories */" & Environment.NewLine &
                                   "     AS (" & Environment.NewLine &
                                   "         SELECT *" & Environment.NewLine &
                                   "         FROM tmp_Restant" & Environment.NewLine &
                                   "         WHERE (((Categorie='CPL') AND (@AdhCPL=1))" & Environment.NewLine &
                                   "               OR" & Environment.NewLine &
                                   "               ((Categorie='CPV') AND (@AdhCPV=1))" & Environment.NewLine &
                                   "               OR" & Environment.NewLine &
                                   "               ((Categorie='HCP') AND (@AdhHCP=1))" & Environment.NewLine &
                                   "               OR" & Environment.NewLine &
                                   "               ((Categorie='CPLV') AND (@AdhCPLV=1)))" & Environment.NewLine &
                                   "        )" & Environment.NewLine &
                                   Environment.NewLine &
                                   "     /* Renvoi des données */" & Environment.NewLine &
                                   "     SELECT TOP (@MaxElev)" & Environment.NewLine &
                                   "            tmp_FiltreCategorie.*" & Environment.NewLine &
                                   "     FROM tmp_FiltreCategorie" & Environment.NewLine &
                                   "     WHERE (NumCheptel LIKE @Departement)" & Environment.NewLine &
                                   "     ORDER BY NumCheptel;" & Environment.NewLine &
                                   Environment.NewLine &
                                   "END")

        End Sub

    End Class
End Namespace
