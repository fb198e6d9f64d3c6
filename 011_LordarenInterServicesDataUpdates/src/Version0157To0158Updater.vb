' Versions the InterServices SQL Server database from 157 to 158, building on BaseSqlServerUpdater
' and requiring the neighbouring EDE belterex database at version 107. FillSqlCommands hands SQL
' text to the base class in a fixed order: row corrections on billing tables, then a redefinition
' of dbo.sp_Reload_TIERS, then an execution of that procedure. The procedure empties dbo.TIERS and
' rebuilds it from EDE holdings and from enterprises not yet linked. Because the EXEC comes after
' the ALTER, the reload always runs the new procedure body.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports Lordaren.Core.Data

Namespace Lordaren.InterServices.Data.Updates
Friend NotInheritable Class Version0157To0158Updater
    Inherits BaseSqlServerUpdater

    Public Sub New()
        ' The last two arguments are the source and target versions, so this step moves the
        ' database from 157 to 158.
        MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 157, 158)

        ' The reload procedure reads tables in the EDE belterex schema, so this step is tied to that
        ' neighbouring database being at version 107.
        AddNeighborDbRequirement(LordarenDatabases.EdeSchemaBelterex, New DBVersion(107))
    End Sub

    ''' <summary>
    ''' Order matters: MajTiers must be queued before the EXEC, or the reload would run the previous
    ''' body of dbo.sp_Reload_TIERS.
    ''' </summary>
    Protected Overrides Sub FillSqlCommands()
        CorrectionTitreComplementaire()

        MajTiers()

        '' Rechargement de la table dbo.TIERS
        Enqueue("EXEC dbo.sp_Reload_TIERS;")
    End Sub

    ''' <summary>
    ''' Each statement targets one row by its fixed key; if that row is absent, the DELETE or UPDATE
    ''' affects zero rows and raises no error.
    ''' </summary>
    Private Sub CorrectionTitreComplementaire()
        Enqueue("DELETE FROM dbo.FAC_DIMINUTION WHERE IdDiminution=11;")
        Enqueue("UPDATE dbo.FAC_DIMINUTION SET MontantHT=0.01, MontantTTC=0.01 WHERE IdDiminution=12;")
        Enqueue("DELETE FROM dbo.FAC_PAIEMENT WHERE IdPaiement=160733;")

        Enqueue("UPDATE dbo.FAC_MUSE_TITRE SET IndicateurSynchroMuse=0 WHERE IdMuseTitre=40015;")
    End Sub

    Private Sub MajTiers()
        ' The procedure is built as a single text because ALTER PROCEDURE has to be the first
        ' statement of its own SQL Server batch, so it cannot share a command with other
        ' statements.
        Dim sb As New System.Text.StringBuilder
        With sb
            .AppendLine("ALTER PROCEDURE dbo.sp_Reload_TIERS")
            .AppendLine("AS")
            .AppendLine("BEGIN")
            .AppendLine()
            .AppendLine("     /* Desactivation du comptage */")
            .AppendLine("     SET NOCOUNT ON;")
            ' With XACT_ABORT ON, any runtime error rolls back the whole transaction, so an error
            ' after the TRUNCATE leaves dbo.TIERS as it was.
            .AppendLine("     SET XACT_ABORT ON;")
            .AppendLine()
            .AppendLine("     BEGIN TRANSACTION;")
            .AppendLine()
            .AppendLine("     /* Effacement complet de la table dbo.TIERS */")
            .AppendLine("     TRUNCATE TABLE dbo.TIERS;")
            .AppendLine()
            .AppendLine("     /* Remplissage de la table avec les Cheptels issus de la base EDE */")
            ' INSERT without a column list fills columns by position, so the order of this SELECT
            ' list must match the column order of dbo.TIERS.
            .AppendLine("     INSERT INTO dbo.TIERS")
            .AppendLine("     SELECT 1 AS TypeTiers,")
            .AppendLine("     " & vbTab & vbTab & "DetEde.Cheptel AS NumeroTiers,")
            .AppendLine("            OctaveEnt.EntId AS ExternalTableId,")
            ' Civil NULL with Nom 'DUPONT' gives '' + ' ' + 'DUPONT', and LTRIM drops the leading
            ' space to give 'DUPONT'.
            .AppendLine("            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS Denomination,")
            .AppendLine("            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS DenominationCourte,")
            .AppendLine("            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS Destinataire1,")
            .AppendLine("            NULL AS Destinataire2,")
            .AppendLine("            NULL AS ComplAdresse,")
            .AppendLine("            DetEde.Adresse AS AdresseVoie,")
            .AppendLine("            DetEde.Adresse2 AS DistribSpeciale,")
            .AppendLine("            DetEde.CPostal AS CPostal,")
            .AppendLine("            DetEde.Commune AS Commune,")
            .AppendLine("            'FRANCE' AS Pays,")
            .AppendLine("            DetEde.Tel1 AS Tel1,")
            .AppendLine("            DetEde.Tel2 AS Tel2,")
            .AppendLine("            DetEde.Fax AS Fax,")
            .AppendLine("            Det.Courriel AS Mail,")
            .AppendLine("            Det.NumDetenteur AS NumDetenteur,")
            .AppendLine("            OctaveEnt.EntCodeId AS CodeOctave,")
            .AppendLine("            Num.NumSiren AS Siren,")
            .AppendLine("            Num.Numagrin AS Numagrin,")
            .AppendLine("            DetEde.TDDebut AS DtDebActivite,")
            .AppendLine("            DetEde.TDFin AS DtFinActivite,")
            .AppendLine("            InfoCheptelEde.Categorie AS CategorieCheptelBovin,")
            .AppendLine("            Num.NumSiret AS Siret,")
            .AppendLine("            Num.NumAgrit AS NumAgrit")
            .AppendLine("     FROM EDE.belterex.PCO DetEde")
            ' The two inner joins keep only holdings that have both a matching holder row and a
            ' CHS row; others never reach dbo.TIERS.
            .AppendLine("     INNER JOIN EDE.belterex.DETENTEUR Det ON DetEde.Detenteur = det.NumDetenteur")
            .AppendLine("     INNER JOIN EDE.belterex.CHS InfoCheptelEde ON DetEde.Cheptel = InfoCheptelEde.Cheptel")
            ' The left joins keep a holding without a V_NUMRAT or ENTERPRISE match, leaving those
            ' columns NULL, for example CodeOctave.
            .AppendLine("     LEFT JOIN EDE.belterex.V_NUMRAT Num ON DetEde.Cheptel = Num.Cheptel")
            .AppendLine("     LEFT JOIN octave.ENTERPRISE OctaveEnt ON DetEde.Detenteur = OctaveEnt.EntNumDet;")
            .AppendLine()
            .AppendLine("     /* Remplissage de la table avec les enregistrements de 'octave.ENTERPRISE' non utilisé par des lignes déjà exisantes dans dbo.TIERS */")
            ' RIGHT JOIN filtered on ti.TypeTiers IS NULL keeps only enterprise rows whose
            ' NumeroTiers matches no CodeOctave already in dbo.TIERS. The first insert sets
            ' TypeTiers to 1 on every row, so NULL there means no match.
            .AppendLine("     SELECT ent.*")
            .AppendLine("     INTO #tmp_EntrepToInsert")
            .AppendLine("     FROM dbo.TIERS ti")
            .AppendLine("     RIGHT JOIN octave.V_ENTERPRISE_As_Tiers ent")
            .AppendLine("     ON ti.CodeOctave = ent.NumeroTiers")
            .AppendLine("     WHERE ti.TypeTiers Is Null;")
            .AppendLine()
            ' Enterprise rows without a start date get a fixed default before insertion.
            .AppendLine("     UPDATE #tmp_EntrepToInsert")
            .AppendLine("     SET DtDebActivite='01/01/1950'")
            .AppendLine("     WHERE DtDebActivite Is Null")
            .AppendLine()
            .AppendLine("     INSERT INTO dbo.TIERS")
            .AppendLine("     SELECT TypeTiers,")
            .AppendLine("     " & vbTab & vbTab & "NumeroTiers,")
            .AppendLine("            ExternalTableId,")
            .AppendLine("            Denomination,")
            .AppendLine("            DenominationCourte,")
            .AppendLine("            Destinataire1,")
            .AppendLine("            Destinataire2,")
            .AppendLine("            ComplAdresse,")
            .AppendLine("            AdresseVoie,")
            .AppendLine("            DistribSpeciale,")
            .AppendLine("            CPostal,")
            .AppendLine("            Commune,")
            .AppendLine("            Pays,")
            .AppendLine("            Tel1,")
            .AppendLine("            Tel2,")
            .AppendLine("            Fax,")
            .AppendLine("            Mail,")
            .AppendLine("            NumDetenteur,")
            .AppendLine("            CodeOctave,")
            .AppendLine("            Siren,")
            .AppendLine("            Numagrin,")
            .AppendLine("            DtDebActivite,")
            .AppendLine("            DtFinActivite,")
            .AppendLine("            CategorieCheptelBovin,")
            .AppendLine("            Siret,")
            .AppendLine("            Numagrit")
            .AppendLine("     FROM #tmp_EntrepToInsert")
            ' Enterprise rows missing a postal code, first recipient or country are left out of
            ' dbo.TIERS.
            .AppendLine("     WHERE ((CPostal IS NOT NULL)")
            .AppendLine("        AND (Destinataire1 IS NOT NULL)")
            .AppendLine("        AND (Pays IS NOT NULL));")
            .AppendLine()
            ' RTRIM(x)='' matches both empty and all-space values, so '   ' becomes NULL. Rows
            ' that are already NULL are untouched, because NULL='' is not true.
            .AppendLine("     UPDATE dbo.TIERS")
            .AppendLine("     SET NumDetenteur=NULL")
            .AppendLine("     WHERE RTRIM(NumDetenteur)=''")
            .AppendLine()
            .AppendLine("     UPDATE dbo.TIERS")
            .AppendLine("     SET Siren=NULL")
            .AppendLine("     WHERE RTRIM(Siren)=''")
            .AppendLine()
            .AppendLine("     UPDATE dbo.TIERS")
            .AppendLine("     SET Numagrin=NULL")
            .AppendLine("     WHERE RTRIM(Numagrin)=''")
            .AppendLine()
            .AppendLine("     UPDATE dbo.TIERS")
            .AppendLine("     SET CategorieCheptelBovin=NULL")
            .AppendLine("     WHERE RTRIM(CategorieCheptelBovin)=''")
            .AppendLine()
            .AppendLine("     UPDATE dbo.TIERS")
            .AppendLine("     SET Siret=NULL")
            .AppendLine("     WHERE RTRIM(Siret)=''")
            .AppendLine()
            .AppendLine("     UPDATE dbo.TIERS")
            .AppendLine("     SET Numagrit=NULL")
            .AppendLine("     WHERE RTRIM(Numagrit)=''")
            .AppendLine()
            .AppendLine("     COMMIT TRANSACTION;")
            .AppendLine()
            .AppendLine("     /* Activation du comptage */")
            .AppendLine("     SET NOCOUNT OFF;")
            .AppendLine()
            ' Append rather than AppendLine, so the text ends on END with no trailing line break.
            .Append("END")
        End With

        EnqueueWithInfo(sb.ToString())
    End Sub

End Class
End Namespace
