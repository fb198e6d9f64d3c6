' Moves the InterServices database from schema version 140 to 141 by queuing SQL for the shared
' updater base class to run. The constructor hands the base the data worker, the checker and the
' version pair. FillSqlCommands then queues four new COMODE reference codes, followed by a new
' definition of the octave.V_ENTERPRISE_As_Tiers view. Nothing runs here: each method only adds
' statements through the base class's Enqueue methods, in the order the methods are called.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0140To0141Updater

        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' The two numbers are the from and to versions in the class name, as the other updaters
        ''' here do with their own pair.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 140, 141)
        End Sub

        ''' <summary>
        ''' The reference rows and the view do not touch the same objects, so this order only sets
        ''' the sequence in which the statements are queued.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Maj_TB_REF()
            Maj_V_ENTERPRISE_As_Tiers()
        End Sub

        ''' <summary>
        ''' Adds four codes to the COMODE list, an HDX and an FDX entry for each of N10 and R2,
        ''' labelled as previous-year figures. The inserts do not check for existing rows, so the
        ''' step relies on being applied once per database.
        ''' </summary>
        Private Sub Maj_TB_REF()
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','N10H','Boucles N10 HDX (Année N-1)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','N10F','Boucles N10 FDX (Année N-1)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','R2EH','Boucles R2 HDX (Année N-1)');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('COMODE','R2EF','Boucles R2 FDX (Année N-1)');")
        End Sub

        ''' <summary>
        ''' Redefines the enterprise view so each enterprise row shows under the common tiers column
        ''' names. TypeTiers is the constant 2, EntCodeId is copied into both NumeroTiers and
        ''' CodeOctave, and CategorieCheptelBovin is always NULL.
        ''' </summary>
        Private Sub Maj_V_ENTERPRISE_As_Tiers()
            ' SCHEMABINDING requires the two-part octave.* names and blocks changes to the bound
            ' columns of ENTERPRISE and ADRESSE while the view exists. The INNER JOIN keeps only
            ' enterprises that have an address row with TypeTable=1 and TypeAdresse=1. An
            ' enterprise without one drops out of the view, and one with two such rows appears
            ' twice. The pieces are joined with Environment.NewLine, so the trailing -- comment
            ' ends at the end of the string, and nothing may be appended after it on that line.
            EnqueueWithInfo("ALTER VIEW octave.V_ENTERPRISE_As_Tiers" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT 2 AS TypeTiers," & Environment.NewLine &
                            "     	 e.EntId AS ExternalTableId," & Environment.NewLine &
                            "         e.EntCodeId AS NumeroTiers," & Environment.NewLine &
                            "         e.EntCodeId AS CodeOctave," & Environment.NewLine &
                            "         e.EntSiren AS Siren," & Environment.NewLine &
                            "         e.EntNumagrin AS Numagrin," & Environment.NewLine &
                            "         e.EntNumDet AS NumDetenteur," & Environment.NewLine &
                            "         e.EntCleRDO," & Environment.NewLine &
                            "         e.EntCodeInt," & Environment.NewLine &
                            "         e.EntPhone AS Tel1," & Environment.NewLine &
                            "         e.EntFax AS Fax," & Environment.NewLine &
                            "         e.EntMobPrinc AS Tel2," & Environment.NewLine &
                            "         e.EntAdrMailPrinc AS Mail," & Environment.NewLine &
                            "         e.EntCorpName AS Denomination," & Environment.NewLine &
                            "         e.EntShortCorpName AS DenominationCourte," & Environment.NewLine &
                            "         adr.OctDestinataire1 AS Destinataire1," & Environment.NewLine &
                            "         adr.OctDestinataire2 AS Destinataire2," & Environment.NewLine &
                            "         adr.OctCpltAdr AS ComplAdresse," & Environment.NewLine &
                            "         adr.Adresse AS AdresseVoie," & Environment.NewLine &
                            "         adr.OctDistSpec AS DistribSpeciale," & Environment.NewLine &
                            "         adr.OctCP AS CPostal," & Environment.NewLine &
                            "         adr.Commune AS Commune," & Environment.NewLine &
                            "         adr.OctPaysLibelle AS Pays," & Environment.NewLine &
                            "         e.EntFormeJur," & Environment.NewLine &
                            "         e.EntFormeJurLibelle," & Environment.NewLine &
                            "         e.EntDateCreaEnt AS DtDebActivite," & Environment.NewLine &
                            "         e.EntDateCessJur," & Environment.NewLine &
                            "         e.EntDateCessEco," & Environment.NewLine &
                            "         e.DateCessation AS DtFinActivite," & Environment.NewLine &
                            "         NULL AS CategorieCheptelBovin," & Environment.NewLine &
                            "         e.EntStatFiche," & Environment.NewLine &
                            "         e.EntStatFicheLibelle," & Environment.NewLine &
                            "         e.Actif," & Environment.NewLine &
                            "         e.EntCrDt," & Environment.NewLine &
                            "         e.EntCreId," & Environment.NewLine &
                            "         e.EntUpD," & Environment.NewLine &
                            "         e.EntModId," & Environment.NewLine &
                            "         e.EntPrelAutoR44," & Environment.NewLine &
                            "         e.EntPrelAutoR44Libelle," & Environment.NewLine &
                            "         e.PrelAutoR44," & Environment.NewLine &
                            "         e.EntPrelAutoCaraR44," & Environment.NewLine &
                            "         e.EntPrelAutoCaraR44Libelle," & Environment.NewLine &
                            "         e.PrelAutoCaraR44" & Environment.NewLine &
                            "  FROM octave.ENTERPRISE e" & Environment.NewLine &
                            "  INNER JOIN octave.ADRESSE adr" & Environment.NewLine &
                            "  ON ((e.EntId=adr.OctParentId) AND (adr.TypeTable=1) AND (adr.TypeAdresse=1)) --On prend l'adresse juridique"
            )
        End Sub

    End Class

End Namespace
