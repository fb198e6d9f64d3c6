Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0081To0082Updater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' 81 and 82 are the source and target versions, and 81 is the target of the preceding
        ''' updater.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(),
                       New InterServicesDataChecker(),
                       81, 82)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' EnterpriseIdx4, EnterpriseIdx5 actuels invalides
            EnqueueDropIndex("octave.ENTERPRISE", "EnterpriseIdx4", True)
            ' Both indexes and the view have to be gone before the ALTER COLUMN statements below,
            ' because SQL Server refuses to alter a column that an index or a schema-bound view
            ' references.
            EnqueueDropIndex("octave.ENTERPRISE", "EnterpriseIdx5", True)

            ' views : V_ENTERPRISE_As_Tiers
            EnqueueDropView("octave.V_ENTERPRISE_As_Tiers", True)

            ' mise à jour des schémas des tables (si le diff concerne une seule table)
            Enqueue(
                "ALTER TABLE octave.ENTERPRISE ALTER COLUMN EntCleRDO varchar(50) NULL;")
            ' Each statement changes one column of one table. Both columns end up as nullable
            ' varchar(50), the definition the indexes and the view recreated below are built on.
            Enqueue(
                "ALTER TABLE octave.ENTERPRISE ALTER COLUMN EntCodeInt varchar(50) NULL;")
            ' renommage indexes (si le diff concerne une seule table)
            Enqueue($"EXEC sp_rename N'[octave].[ENTERPRISE].[EnterpriseIdx1]', N'ENTERPRISE_idx1', 'INDEX'")
            ' sp_rename with the 'INDEX' type changes only the name and leaves the index
            ' definition as it is. The old name must exist at version 81, or the statement fails.
            Enqueue($"EXEC sp_rename N'[octave].[ENTERPRISE].[EnterpriseIdx2]', N'ENTERPRISE_idx2', 'INDEX'")
            Enqueue($"EXEC sp_rename N'[octave].[ENTERPRISE].[EnterpriseIdx3]', N'ENTERPRISE_idx3', 'INDEX'")
            ' indexes : ENTERPRISE_idx4, ENTERPRISE_idx5
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx4", "EntCleRDO", "PRIMARY")
            ' Builds the EntCodeInt index after that column has changed, with the same form as
            ' idx4. The view queued next is created WITH SCHEMABINDING, which is why it refers to
            ' its table by the two-part name octave.ENTERPRISE. It also means any later change to
            ' the ENTERPRISE columns it selects must drop the view first, as this updater does
            ' above. Its TypeTiers and CategorieCheptelBovin columns are constants with no source
            ' column in the table.
            EnqueueCreateIndex("octave.ENTERPRISE", "ENTERPRISE_idx5", "EntCodeInt", "PRIMARY")
            ' views : V_ENTERPRISE_As_Tiers
            EnqueueWithInfo("CREATE VIEW octave.V_ENTERPRISE_As_Tiers" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT 2 AS TypeTiers," & Environment.NewLine &
                            "     " & vbTab & " e.EntId AS ExternalTableId," & Environment.NewLine &
                            "         e.EntCodeId AS NumeroTiers," & Environment.NewLine &
                            "         e.EntCodeId AS CodeOctave," & Environment.NewLine &
                            "         e.EntSiren AS Siren," & Environment.NewLine &
                            "         e.EntNumagrin AS Numagrin," & Environment.NewLine &
                            "         e.EntNumDet AS NumDetenteur," & Environment.NewLine &
                            "         e.EntPhone AS Tel1," & Environment.NewLine &
                            "         e.EntFax AS Fax," & Environment.NewLine &
                            "         e.EntMobPrinc AS Tel2," & Environment.NewLine &
                            "         e.EntAdrMailPrinc AS Mail," & Environment.NewLine &
                            "         e.EntCorpName AS Denomination," & Environment.NewLine &
                            "         e.EntShortCorpName AS DenominationCourte," & Environment.NewLine &
                            "         e.EntAdrJurDestinataire1 AS Destinataire1," & Environment.NewLine &
                            "         e.EntAdrJurDestinataire2 AS Destinataire2," & Environment.NewLine &
                            "         e.EntAdrJurCpltAdr AS ComplAdresse," & Environment.NewLine &
                            "         e.EntAdrJurNumVoie," & Environment.NewLine &
                            "         e.EntAdrJurRep," & Environment.NewLine &
                            "         e.EntAdrJurRepLibelle," & Environment.NewLine &
                            "         e.EntAdrJurTypeVoie," & Environment.NewLine &
                            "         e.EntAdrJurTypeVoieLibelle," & Environment.NewLine &
                            "         e.EntAdrJurIntituleVoie," & Environment.NewLine &
                            "         e.EntAdrJurDistSpec AS DistribSpeciale," & Environment.NewLine &
                            "         e.EntAdrJurCodeDepartement," & Environment.NewLine &
                            "         e.EntAdrJurCP AS CPostal," & Environment.NewLine &
                            "         e.EntAdrJurCommuneEtrangere," & Environment.NewLine &
                            "         e.EntAdrJurCommune," & Environment.NewLine &
                            "         e.EntAdrJurCommuneLibelle," & Environment.NewLine &
                            "         e.EntAdrJurInsee," & Environment.NewLine &
                            "         e.EntAdrJurPays," & Environment.NewLine &
                            "         e.EntAdrJurPaysLibelle AS Pays," & Environment.NewLine &
                            "         e.EntAdrJurCedex," & Environment.NewLine &
                            "         e.EntAdrJurCodeCedex," & Environment.NewLine &
                            "         e.EntAdrJurCodeCedexLibelle," & Environment.NewLine &
                            "         e.EntDateCreaEnt AS DtDebActivite," & Environment.NewLine &
                            "         e.EntDateCessJur," & Environment.NewLine &
                            "         e.EntDateCessEco," & Environment.NewLine &
                            "         e.EntCleRDO," & Environment.NewLine &
                            "         e.EntCodeInt," & Environment.NewLine &
                            "         e.Adresse AS AdresseVoie," & Environment.NewLine &
                            "         e.Commune AS Commune," & Environment.NewLine &
                            "         e.DateCessation AS DtFinActivite," & Environment.NewLine &
                            "         NULL AS CategorieCheptelBovin" & Environment.NewLine &
                            "  FROM octave.ENTERPRISE e")

        End Sub

    End Class

End Namespace
