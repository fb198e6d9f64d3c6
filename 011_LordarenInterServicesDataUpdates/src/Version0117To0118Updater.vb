' Replaces the procedure that lists EDE.belterex.CL_CONTRAT contracts active during a period whose
' Cheptel has no order yet for the given year, prestation and month, capped at a maximum number of
' rows. For the step from 117 to 118, the updater hands this single ALTER to the base class.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Mises à jour due 0117 au 0118
''' </summary>
Friend NotInheritable Class Version0117To0118Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
        MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 117, 118)
    End Sub

    Protected Overrides Sub FillSqlCommands()

        ' A @MaxElev of 0 or NULL becomes 100000, so TOP always has a usable limit, and the
        ' semicolon ending that IF is required before WITH. tmp_Eleveurs keeps contracts started
        ' by @DtFinPeriode that are either open or ended after @DtDebPeriode. For a period from
        ' March 1 to 31, a contract ending March 1 is excluded and one ending March 2 is kept.
        ' Cheptel LIKE @Departement lets the caller pass a pattern. tmp_Restant's RIGHT JOIN with
        ' IDCommande IS NULL keeps only herds with no matching order, and ordering by Cheptel then
        ' AdhCLDeb decides which rows the cap keeps.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_extract_cheptel_for_Controle_Laitier_Quarelia" & Environment.NewLine &
                        "       @CdAnnee Char(2)," & Environment.NewLine &
                        "       @CdPrestation int," & Environment.NewLine &
                        "       @Departement varchar(3)," & Environment.NewLine &
                        "       @MaxElev int," & Environment.NewLine &
                        "       @Periode char(6)," & Environment.NewLine &
                        "       @DtDebPeriode datetime," & Environment.NewLine &
                        "       @DtFinPeriode datetime" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "     IF ((@MaxElev=0) OR (@MaxElev is Null)) SELECT @MaxElev=100000;" & Environment.NewLine &
                        Environment.NewLine &
                        "     WITH" & Environment.NewLine &
                        "     tmp_Eleveurs /* Table temporaire des éleveurs actif en fin de mois à facturer */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT *" & Environment.NewLine &
                        "         FROM EDE.belterex.CL_CONTRAT" & Environment.NewLine &
                        "         WHERE (((AdhCLDeb<=@DtFinPeriode) AND (AdhCLFin Is Null))" & Environment.NewLine &
                        "             OR ((AdhCLDeb<=@DtFinPeriode) AND (AdhCLFin>@DtDebPeriode)))" & Environment.NewLine &
                        "            AND (Cheptel like @Departement)" & Environment.NewLine &
                        "        )," & Environment.NewLine &
                        "     tmp_Restant /* Création de la table temporaire contenant les commandes restantes à faire */" & Environment.NewLine &
                        "     AS (" & Environment.NewLine &
                        "         SELECT tmp_Eleveurs.*" & Environment.NewLine &
                        "         FROM (SELECT c.IDCommande," & Environment.NewLine &
                        "                      c.NumeroTiers" & Environment.NewLine &
                        "               FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                        "               WHERE ((c.CdAnnee=@CdAnnee)" & Environment.NewLine &
                        "                  AND (c.CdPrestation=@CdPrestation)" & Environment.NewLine &
                        "                  AND (c.MoisCL=@Periode))" & Environment.NewLine &
                        "              ) AS Commandes" & Environment.NewLine &
                        "         RIGHT JOIN tmp_Eleveurs ON Commandes.NumeroTiers = tmp_Eleveurs.Cheptel" & Environment.NewLine &
                        "         WHERE Commandes.IDCommande Is Null" & Environment.NewLine &
                        "        )" & Environment.NewLine &
                        Environment.NewLine &
                        "     /* Renvoi des données */" & Environment.NewLine &
                        "     SELECT TOP (@MaxElev)" & Environment.NewLine &
                        "            tmp_Restant.*" & Environment.NewLine &
                        "     FROM tmp_Restant" & Environment.NewLine &
                        "     ORDER BY Cheptel, AdhCLDeb;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

    End Sub

End Class
End Namespace
