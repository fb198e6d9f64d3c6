Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' This step changes no columns, only the body of dbo.sp_Reload_TIERS. dbo.TIERS must therefore
    ''' already hold the columns both INSERTs fill, in the order they fill them.
    ''' </summary>
    Friend NotInheritable Class Version0121To0122Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Starts at 121, where the previous step ends.
        ''' </summary>
        Public Sub New()
            ' This step passes the same worker and checker types as the previous step. The two
            ' steps therefore differ only in their numbers and in the statements each one queues,
            ' and 122 is the number this step ends at.
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker,
                       121,
                       122)
        End Sub

        ''' <summary>
        ''' Queues one ALTER whose body runs in a single transaction with XACT_ABORT ON, so a
        ''' runtime error rolls back the whole reload, TRUNCATE included, instead of leaving TIERS
        ''' half empty. EDE rows are inserted first: the inner joins drop any PCO row with no
        ''' matching holder or CHS row, and the LEFT JOIN leaves CodeOctave NULL where no enterprise
        ''' matches. View rows are then added only where no existing row has their NumeroTiers as
        ''' its CodeOctave. TypeTiers Is Null detects this, because every EDE row has TypeTiers 1.
        ''' Example: Civil NULL and Nom 'ABC' give ' ABC', which is trimmed to 'ABC'.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' TRUNCATE empties TIERS on every reload, so any row not rebuilt from the registry or
            ' the enterprise view is lost. SQL Server also refuses TRUNCATE on a table referenced
            ' by a foreign key.
            Me.EnqueueWithInfo("ALTER PROCEDURE dbo.sp_Reload_TIERS" & Environment.NewLine &
                                "AS" & Environment.NewLine &
                                "BEGIN" & Environment.NewLine &
                                Environment.NewLine &
                                "     /* Desactivation du comptage */" & Environment.NewLine &
                                "     SET NOCOUNT ON;" & Environment.NewLine &
                                "     SET XACT_ABORT ON;" & Environment.NewLine &
                                Environment.NewLine &
                                "     BEGIN TRANSACTION;" & Environment.NewLine &
                                Environment.NewLine &
                                "     /* Effacement complet de la table dbo.TIERS */" & Environment.NewLine &
                                "     TRUNCATE TABLE dbo.TIERS;" & Environment.NewLine &
                                Environment.NewLine &
                                "     /* Remplissage de la table avec les Cheptels issus de la base EDE */" & Environment.NewLine &
                                "     INSERT INTO dbo.TIERS" & Environment.NewLine &
                                "     SELECT 1 AS TypeTiers," & Environment.NewLine &
                                "     		DetEde.Cheptel AS NumeroTiers," & Environment.NewLine &
                                "            OctaveEnt.EntId AS ExternalTableId," & Environment.NewLine &
                                "            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS Denomination," & Environment.NewLine &
                                "            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS DenominationCourte," & Environment.NewLine &
                                "            LTRIM(RTRIM(ISNULL(DetEde.Civil,'')) + ' ' + DetEde.Nom) AS Destinataire1," & Environment.NewLine &
                                "            NULL AS Destinataire2," & Environment.NewLine &
                                "            NULL AS ComplAdresse," & Environment.NewLine &
                                "            DetEde.Adresse AS AdresseVoie," & Environment.NewLine &
                                "            DetEde.Adresse2 AS DistribSpeciale," & Environment.NewLine &
                                "            DetEde.CPostal AS CPostal," & Environment.NewLine &
                                "            DetEde.Commune AS Commune," & Environment.NewLine &
                                "            'FRANCE' AS Pays," & Environment.NewLine &
                                "            DetEde.Tel1 AS Tel1," & Environment.NewLine &
                                "            DetEde.Tel2 AS Tel2," & Environment.NewLine &
                                "            DetEde.Fax AS Fax," & Environment.NewLine &
                                "            Det.Courriel AS Mail," & Environment.NewLine &
                                "            Det.NumDetenteur AS NumDetenteur," & Environment.NewLine &
                                "            OctaveEnt.EntCodeId AS CodeOctave," & Environment.NewLine &
                                "            Det.Siren AS Siren," & Environment.NewLine &
                                "            NULL AS Numagrin," & Environment.NewLine &
                                "            DetEde.TDDebut AS DtDebActivite," & Environment.NewLine &
                                "            DetEde.TDFin AS DtFinActivite," & Environment.NewLine &
                                "            InfoCheptelEde.Categorie AS CategorieCheptelBovin" & Environment.NewLine &
                                "     FROM EDE.belterex.PCO DetEde" & Environment.NewLine &
                                "     INNER JOIN EDE.belterex.DETENTEUR Det ON DetEde.Detenteur = det.NumDetenteur" & Environment.NewLine &
                                "     INNER JOIN EDE.belterex.CHS InfoCheptelEde ON DetEde.Cheptel = InfoCheptelEde.Cheptel" & Environment.NewLine &
                                "     LEFT JOIN octave.ENTERPRISE OctaveEnt ON DetEde.Detenteur = OctaveEnt.EntNumDet;" & Environment.NewLine &
                                Environment.NewLine &
                                "     /* Remplissage de la table avec les enregistrements de 'octave.ENTERPRISE' non utilisé par des lignes déjà exisantes dans dbo.TIERS */" & Environment.NewLine &
                                "     SELECT ent.*" & Environment.NewLine &
                                "     INTO #tmp_EntrepToInsert" & Environment.NewLine &
                                "     FROM dbo.TIERS ti" & Environment.NewLine &
                                "     RIGHT JOIN octave.V_ENTERPRISE_As_Tiers ent" & Environment.NewLine &
                                "     ON ti.CodeOctave = ent.NumeroTiers" & Environment.NewLine &
                                "     WHERE ti.TypeTiers Is Null;" & Environment.NewLine &
                                Environment.NewLine &
                                "     UPDATE #tmp_EntrepToInsert" & Environment.NewLine &
                                "     SET DtDebActivite='01/01/1950'" & Environment.NewLine &
                                "     WHERE DtDebActivite Is Null" & Environment.NewLine &
                                Environment.NewLine &
                                "     INSERT INTO dbo.TIERS" & Environment.NewLine &
                                "     SELECT TypeTiers," & Environment.NewLine &
                                "     		NumeroTiers," & Environment.NewLine &
                                "            ExternalTableId," & Environment.NewLine &
                                "            Denomination," & Environment.NewLine &
                                "            DenominationCourte," & Environment.NewLine &
                                "            Destinataire1," & Environment.NewLine &
                                "            Destinataire2," & Environment.NewLine &
                                "            ComplAdresse," & Environment.NewLine &
                                "            AdresseVoie," & Environment.NewLine &
                                "            DistribSpeciale," & Environment.NewLine &
                                "            CPostal," & Environment.NewLine &
                                "            Commune," & Environment.NewLine &
                                "            Pays," & Environment.NewLine &
                                "            Tel1," & Environment.NewLine &
                                "            Tel2," & Environment.NewLine &
                                "            Fax," & Environment.NewLine &
                                "            Mail," & Environment.NewLine &
                                "            NumDetenteur," & Environment.NewLine &
                                "            CodeOctave," & Environment.NewLine &
                                "            Siren," & Environment.NewLine &
                                "            Numagrin," & Environment.NewLine &
                                "            DtDebActivite," & Environment.NewLine &
                                "            DtFinActivite," & Environment.NewLine &
                                "            CategorieCheptelBovin" & Environment.NewLine &
                                "     FROM #tmp_EntrepToInsert" & Environment.NewLine &
                                "     WHERE CPostal IS NOT NULL;" & Environment.NewLine &
                                Environment.NewLine &
                                "     UPDATE dbo.TIERS" & Environment.NewLine &
                                "     SET NumDetenteur=NULL" & Environment.NewLine &
                                "     WHERE RTRIM(NumDetenteur)=''" & Environment.NewLine &
                                Environment.NewLine &
                                "     UPDATE dbo.TIERS" & Environment.NewLine &
                                "     SET Siren=NULL" & Environment.NewLine &
                                "     WHERE RTRIM(Siren)=''" & Environment.NewLine &
                                Environment.NewLine &
                                "     UPDATE dbo.TIERS" & Environment.NewLine &
                                "     SET Numagrin=NULL" & Environment.NewLine &
                                "     WHERE RTRIM(Numagrin)=''" & Environment.NewLine &
                                Environment.NewLine &
                                "     UPDATE dbo.TIERS" & Environment.NewLine &
                                "     SET CategorieCheptelBovin=NULL" & Environment.NewLine &
                                "     WHERE RTRIM(CategorieCheptelBovin)=''" & Environment.NewLine &
                                Environment.NewLine &
                                "     COMMIT TRANSACTION;" & Environment.NewLine &
                                Environment.NewLine &
                                "     /* Activation du comptage */" & Environment.NewLine &
                                "     SET NOCOUNT OFF;" & Environment.NewLine &
                                Environment.NewLine &
                                "END")
        End Sub

    End Class

End Namespace
