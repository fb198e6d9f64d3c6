' Replaces the body of an existing stored procedure as the update numbered 74 to 75. The procedure
' lists, for one organisme, two-character year and invoice type, each prestation valid at that
' year's end, together with its count of matching V_FAC_A_FACTURER rows. The constructor passes 74
' and 75 with a new worker and checker, and FillSqlCommands queues that single ALTER script.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0074To0075Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            ' The worker and checker types are the same as in the 73-to-74 updater; only the pair
            ' moves up by one.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 74, 75)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' The year end is built as the string '31/12/20' plus @Annee, so '24' gives
            ' 31/12/2024, and reading it day-first needs a session date format that puts the day
            ' first. A prestation is kept when DtDebValidite is on or before that date and
            ' DtFinValidite is null or on or after it, so one ending 30/06/2024 drops out for
            ' '24'. The RIGHT JOIN keeps prestations with no matching invoices, and their
            ' NbFactures is NULL rather than 0. The type and year parameters are echoed back as
            ' TypeFact and CdAnnee.
            EnqueueWithInfo(
                "ALTER PROCEDURE dbo.sp_ElementsAFacturerParPrestationPourAnneeOrganismeType" & Environment.NewLine &
                "       @Annee char(2)," & Environment.NewLine &
                "       @TypeFacture char(1)," & Environment.NewLine &
                "       @CdOrganisme char(5)" & Environment.NewLine &
                "AS" & Environment.NewLine &
                "BEGIN" & Environment.NewLine &
                Environment.NewLine &
                "     DECLARE @DtFinAnnee AS datetime;" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT @DtFinAnnee=('31/12/20'+@Annee);" & Environment.NewLine &
                Environment.NewLine &
                "     SELECT p.*," & Environment.NewLine &
                "            RqNb.NbFactures," & Environment.NewLine &
                "            @TypeFacture AS TypeFact," & Environment.NewLine &
                "            @Annee AS CdAnnee" & Environment.NewLine &
                "     FROM" & Environment.NewLine &
                "         (SELECT IdPrestation," & Environment.NewLine &
                "                 Count(IDFacture) AS NbFactures" & Environment.NewLine &
                "          FROM dbo.V_FAC_A_FACTURER" & Environment.NewLine &
                "          WHERE ((Annee=@Annee)" & Environment.NewLine &
                "             AND (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                "             AND (TypeFacture=@TypeFacture))" & Environment.NewLine &
                "          GROUP BY IdPrestation" & Environment.NewLine &
                "         ) AS RqNb" & Environment.NewLine &
                "     RIGHT JOIN" & Environment.NewLine &
                "         (SELECT *" & Environment.NewLine &
                "          FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                "          WHERE (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                "            AND ((DtDebValidite<=@DtFinAnnee) AND ((DtFinValidite IS NULL) OR (DtFinValidite>=@DtFinAnnee)))" & Environment.NewLine &
                "         ) AS p" & Environment.NewLine &
                "     ON RqNb.IdPrestation = p.IdPrestation" & Environment.NewLine &
                "     ORDER BY p.CdCategorie ASC, p.CodePrestation ASC;" & Environment.NewLine &
                Environment.NewLine &
                "END"
                )
        End Sub

    End Class
End Namespace
