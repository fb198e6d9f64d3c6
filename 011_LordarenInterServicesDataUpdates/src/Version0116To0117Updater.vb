' Rewrites two procedures that list prestations with pending invoice lines and the procedure that
' fills FAC_TARIF_ARTICLE.IdentifiantTechnique from octave.PRODUCT, then runs that refresh for two
' accounting codes. FillSqlCommands passes the statements to the base class in order. Both EXEC
' lines must come after the ALTER of the refresh procedure so that they run its new body.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions

Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Mises à jour due 0116 au 0117
''' </summary>
Friend NotInheritable Class Version0116To0117Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
        ' Same pattern as the other updaters, here for the step from 116 to 117.
        MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 116, 117)
    End Sub
    Protected Overrides Sub FillSqlCommands()
        ' Lists every prestation of the organisme that is valid at @DtFinAnnee: started on or
        ' before it, with no end date or an end on or after it. Each comes with its count of
        ' pending lines for that year and invoice type. The RIGHT JOIN keeps prestations with
        ' nothing to invoice, where NbFactures is NULL, and TypeFact and CdAnnee only echo the
        ' parameters. Example: with @DtFinAnnee 2016-12-31, a prestation valid from 2015-03-01
        ' with no end is listed, while one ending 2016-06-30 is not.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_ElementsAFacturerParPrestationPourAnneeOrganismeType" & Environment.NewLine &
                        "       @Annee char(2)," & Environment.NewLine &
                        "       @TypeFacture char(1)," & Environment.NewLine &
                        "       @CdOrganisme char(5)," & Environment.NewLine &
                        "       @DtFinAnnee datetime" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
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
                        "             AND (CdOrganismeFact=@CdOrganisme)" & Environment.NewLine &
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
                        "END")

        ' Finds pending lines from years before @AnneeActuelle, giving one row per prestation,
        ' year and invoice type, newest year first. Annee is compared as char(2) text, so '15' <
        ' '16'. @TypeFacture goes through LIKE, so a pattern such as '%' covers every type. The
        ' outer WHERE NbFactures IS NOT NULL drops prestations with no such lines, which makes the
        ' RIGHT JOIN act as an inner join.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_ElementsAFacturerFindOld" & Environment.NewLine &
                        "       @AnneeActuelle char(2)," & Environment.NewLine &
                        "       @TypeFacture varchar(1)," & Environment.NewLine &
                        "       @CdOrganisme char(5)," & Environment.NewLine &
                        "       @DtFinAnneeAvant datetime" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "     SELECT p.*," & Environment.NewLine &
                        "            RqNb.NbFactures," & Environment.NewLine &
                        "            RqNb.TypeFact," & Environment.NewLine &
                        "            RqNb.CdAnnee" & Environment.NewLine &
                        "     FROM" & Environment.NewLine &
                        "         (SELECT IdPrestation," & Environment.NewLine &
                        "                 Count(IDFacture) AS NbFactures," & Environment.NewLine &
                        "                 Annee AS CdAnnee," & Environment.NewLine &
                        "                 TypeFacture AS TypeFact" & Environment.NewLine &
                        "          FROM dbo.V_FAC_A_FACTURER" & Environment.NewLine &
                        "          WHERE ((Annee<@AnneeActuelle)" & Environment.NewLine &
                        "             AND (CdOrganismeFact=@CdOrganisme)" & Environment.NewLine &
                        "             AND (TypeFacture like @TypeFacture))" & Environment.NewLine &
                        "          GROUP BY IdPrestation, Annee, TypeFacture" & Environment.NewLine &
                        "         ) AS RqNb" & Environment.NewLine &
                        "     RIGHT JOIN" & Environment.NewLine &
                        "         (SELECT *" & Environment.NewLine &
                        "          FROM dbo.FAC_PRESTATIONS" & Environment.NewLine &
                        "          WHERE (CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                        "            AND (DtDebValidite<=@DtFinAnneeAvant)" & Environment.NewLine &
                        "         ) AS p" & Environment.NewLine &
                        "     ON RqNb.IdPrestation = p.IdPrestation" & Environment.NewLine &
                        "     WHERE NbFactures IS NOT NULL" & Environment.NewLine &
                        "     ORDER BY CdAnnee DESC, p.CdCategorie ASC, p.CodePrestation ASC, TypeFact ASC;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

        ' Works in two passes for one accounting code. First, every tariff of an organisme with
        ' that CodeComptabilite loses its IdentifiantTechnique. Then tariffs that are open or end
        ' on or after @DtDebOctave take PrdIdentifiantTechnique from the product with the matching
        ' code, so older tariffs and those with no matching product stay NULL. The product code is
        ' the category, right-trimmed, padded with underscores and cut to 5 characters, followed
        ' by CdReference: 'AB' with 'X12' gives 'AB___X12'.
        EnqueueWithInfo("ALTER PROCEDURE dbo.sp_Refresh_TARIF_IdentifiantTechnique" & Environment.NewLine &
                        "    @CdComptabilite CHAR(3)," & Environment.NewLine &
                        "    @DtDebOctave datetime" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "    /* Desactivation du comptage */" & Environment.NewLine &
                        "    SET NOCOUNT ON;" & Environment.NewLine &
                        Environment.NewLine &
                        vbTab & "/* Effacement du champ pour les éléments liés à la comptabilité en cours */" & Environment.NewLine &
                        vbTab & "UPDATE dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                        "    SET IdentifiantTechnique=NULL" & Environment.NewLine &
                        "    FROM dbo.FAC_TARIF_ARTICLE tar" & Environment.NewLine &
                        "    INNER JOIN dbo.REF_ORGANISME org" & Environment.NewLine &
                        "    ON (tar.CdOrganisme=org.IdOrganisme)" & Environment.NewLine &
                        "    WHERE (org.CodeComptabilite=@CdComptabilite);" & Environment.NewLine &
                        Environment.NewLine &
                        vbTab & "/* Execution de la requête de mise à jour */" & Environment.NewLine &
                        vbTab & "UPDATE dbo.FAC_TARIF_ARTICLE" & Environment.NewLine &
                        "    SET IdentifiantTechnique=rq.PrdIdentifiantTechnique" & Environment.NewLine &
                        "    FROM dbo.FAC_TARIF_ARTICLE ta" & Environment.NewLine &
                        "    INNER JOIN (SELECT tar.IdTarifArticle," & Environment.NewLine &
                        "                       tar.CodeProduit," & Environment.NewLine &
                        "                       prd.PrdIdentifiantTechnique" & Environment.NewLine &
                        vbTab & "            FROM (SELECT t.IdTarifArticle," & Environment.NewLine &
                        vbTab & "                         o.CodeComptabilite," & Environment.NewLine &
                        "                             t.DtDebValidite," & Environment.NewLine &
                        "                             t.DtFinValidite," & Environment.NewLine &
                        "                " & vbTab & vbTab & "     (LEFT((RTRIM(t.CdCategorie)+'_____'), 5) + t.CdReference) AS CodeProduit" & Environment.NewLine &
                        "          " & vbTab & vbTab & vbTab & "  FROM dbo.FAC_TARIF_ARTICLE t" & Environment.NewLine &
                        "          " & vbTab & vbTab & vbTab & "  INNER JOIN dbo.REF_ORGANISME o ON (t.CdOrganisme=o.IdOrganisme)) AS tar" & Environment.NewLine &
                        "          " & vbTab & vbTab & "INNER JOIN octave.PRODUCT prd ON (tar.CodeProduit=prd.PrdCodeProduit)" & Environment.NewLine &
                        "         " & vbTab & vbTab & "WHERE tar.CodeComptabilite=@CdComptabilite AND ((tar.DtFinValidite>=@DtDebOctave) OR (tar.DtFinValidite IS NULL))" & Environment.NewLine &
                        "         " & vbTab & "   ) AS rq" & Environment.NewLine &
                        vbTab & "ON (ta.IdTarifArticle=rq.IdTarifArticle);" & Environment.NewLine &
                        Environment.NewLine &
                        "     /* Activation du comptage */" & Environment.NewLine &
                        "     SET NOCOUNT OFF;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")

        ' The date is passed as text and read by SQL Server under the session date format. With
        ' day and month both 01, a day-first or a month-first reading gives 1 January either way.
        ' Because the clearing pass runs first, repeating the call on unchanged data gives the
        ' same result.
        Enqueue("EXEC dbo.sp_Refresh_TARIF_IdentifiantTechnique @CdComptabilite='{0}', @DtDebOctave='{1}';".ToFormatInvariant("CAR", "01/01/2014"))
        ' A different CodeComptabilite selects different organismes, so this call neither clears
        ' nor overwrites the tariffs handled by the previous one.
        Enqueue("EXEC dbo.sp_Refresh_TARIF_IdentifiantTechnique @CdComptabilite='{0}', @DtDebOctave='{1}';".ToFormatInvariant("CAI", "01/01/2016"))

    End Sub

End Class
End Namespace
