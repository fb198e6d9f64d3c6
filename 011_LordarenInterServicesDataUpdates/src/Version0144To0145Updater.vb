' Moves the database from schema version 144 to 145 in three queued stages. The first covers the
' invoice-type codes, the invoice and command rows that use them, and the pending-command
' procedure. The second is the to-bill view, and the third is the billing-request columns, their
' code list and the procedure that writes them. Like the other updaters, the class only queues SQL
' through the base class; statements run in the order FillSqlCommands calls the stages and, within
' a stage, the order they are queued. Several steps rely on that order: data is remapped under old
' column names before the renames, and a procedure is altered only after the names it uses exist.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates

    ''' <summary>
    ''' Schema step 144 to 145: replaces invoice type 'A' with the Bellemex type 'O' and makes the
    ''' pending-order procedure and the to-bill view select 'O'. It also renames the billing
    ''' request's accounting-transfer columns to transmission columns.
    ''' </summary>
    Friend NotInheritable Class Version0144To0145Updater

        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' 144 and 145 are the from and to versions in the class name.
        ''' </summary>
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 144, 145)
        End Sub

        ''' <summary>
        ''' The three stages work on different tables and code lists, so the order that matters is
        ''' the one inside each stage.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Maj_TypeFacture()
            Maj_Vues()
            Maj_DemandeFacturation()
        End Sub

        ''' <summary>
        ''' Switches invoice type 'A' to 'O' wherever it is stored. New codes are inserted first,
        ''' then the old 'A' and 'AA' codes are deleted, then existing rows are remapped. For
        ''' example, an invoice stored with TypeFacture 'A' and Statut 'AA' ends as 'O' with 'AO'.
        ''' </summary>
        Private Sub Maj_TypeFacture()
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FATYFA','O','Bellemex');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('MORGFA','NORG','Aucun regroupement');")
            ' FASTAC and FASTAL get the same two codes, 'AO' for waiting on billing and 'XO' for
            ' exported, one with a short label and one with a long label. Their 'AA' entries are
            ' removed below.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','AO','Att. fact. BELLEMEX');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','XO','Exporté vers BELLEMEX');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','AO','Attente de facturation BELLEMEX');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','XO','Exporté vers BELLEMEX');")
            ' Once these deletes run, the updates below must follow so that no invoice or command
            ' is left using a removed code.
            Enqueue("DELETE FROM dbo.REF_DIVERS WHERE CodeRef='FATYFA' AND ValRef='A';")
            Enqueue("DELETE FROM dbo.REF_DIVERS WHERE CodeRef='FASTAC' AND ValRef='AA';")
            Enqueue("DELETE FROM dbo.REF_DIVERS WHERE CodeRef='FASTAL' AND ValRef='AA';")
            Enqueue("UPDATE dbo.FAC_FACTURE SET TypeFacture='O' WHERE TypeFacture='A';")
            ' Only Statut 'AA' is remapped. Invoices in other statuses keep their Statut while
            ' their TypeFacture changes.
            Enqueue("UPDATE dbo.FAC_FACTURE SET Statut='AO' WHERE Statut='AA';")
            ' Commands carry their own TypeFacture and are remapped too, because the procedure
            ' below selects command rows by c.TypeFacture.
            Enqueue("UPDATE dbo.FAC_CDE_COMMANDE SET TypeFacture='O' WHERE TypeFacture='A';")
            Enqueue("UPDATE dbo.FAC_FACTURE SET TypeFacture='O' WHERE TypeFacture='A';")
            ' The new @AvecBellemex parameter has no default, so every caller must now pass it.
            ' The subquery picks commands that are in no command lot and are in the requested
            ' category. For a non-'R' command the invoice must not be on a billing request; for an
            ' 'R' command it must not be in a payment lot. The outer filter then keeps the given
            ' year and organism and the types switched on. For example, @AvecFacture=1 and
            ' @AvecBellemex=1 with the other flags at 0 return only 'F' and 'O' commands.
            ' @Departement is a LIKE pattern, applied only when TypeTiers=1. A command with
            ' several qualifying invoices is returned once per invoice, because no step removes
            ' duplicates.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotCde" & Environment.NewLine &
                            "       @CdCategorie varchar(5)," & Environment.NewLine &
                            "       @CdAnnee char(2)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @AvecFacture bit," & Environment.NewLine &
                            "       @AvecRecu bit," & Environment.NewLine &
                            "       @AvecPrelevement bit," & Environment.NewLine &
                            "       @AvecGratuit bit," & Environment.NewLine &
                            "       @AvecBellemex bit," & Environment.NewLine &
                            "       @Departement varchar(3)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT c.*" & Environment.NewLine &
                            "     FROM dbo.FAC_CDE_COMMANDE c" & Environment.NewLine &
                            "     INNER JOIN" & Environment.NewLine &
                            "     (SELECT dbo.FAC_CDE_COMMANDE.IdCommande" & Environment.NewLine &
                            "      FROM (dbo.FAC_FACTURE INNER JOIN dbo.FAC_CDE_COMMANDE ON dbo.FAC_FACTURE.CdCommande = dbo.FAC_CDE_COMMANDE.IdCommande)" & Environment.NewLine &
                            "      INNER JOIN dbo.FAC_PRESTATIONS ON dbo.FAC_CDE_COMMANDE.CdPrestation = dbo.FAC_PRESTATIONS.IdPrestation" & Environment.NewLine &
                            "      WHERE ((dbo.FAC_FACTURE.CdDemandeFact Is Null)" & Environment.NewLine &
                            "         AND (dbo.FAC_CDE_COMMANDE.TypeFacture<>'R')" & Environment.NewLine &
                            "         AND (dbo.FAC_CDE_COMMANDE.CdLotCommandes Is Null)" & Environment.NewLine &
                            "         AND (dbo.FAC_PRESTATIONS.CdCategorie=@CdCategorie)" & Environment.NewLine &
                            "            )" & Environment.NewLine &
                            "         OR" & Environment.NewLine &
                            "            (" & Environment.NewLine &
                            "             (dbo.FAC_CDE_COMMANDE.TypeFacture='R')" & Environment.NewLine &
                            "         AND (dbo.FAC_FACTURE.CdLotPaiements Is Null)" & Environment.NewLine &
                            "         AND (dbo.FAC_CDE_COMMANDE.CdLotCommandes Is Null)" & Environment.NewLine &
                            "         AND (dbo.FAC_PRESTATIONS.CdCategorie=@CdCategorie)" & Environment.NewLine &
                            "            )" & Environment.NewLine &
                            "     ) AS CdeEnCours" & Environment.NewLine &
                            "     ON c.IdCommande = CdeEnCours.IdCommande" & Environment.NewLine &
                            "     WHERE ((c.CdAnnee=@CdAnnee) AND (c.CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                            "        AND (((@AvecFacture<>0) AND (c.TypeFacture='F'))" & Environment.NewLine &
                            "          OR ((@AvecRecu<>0) AND (c.TypeFacture='R'))" & Environment.NewLine &
                            "          OR ((@AvecPrelevement<>0) AND (c.TypeFacture='P'))" & Environment.NewLine &
                            "          OR ((@AvecGratuit<>0) AND (c.TypeFacture='G'))" & Environment.NewLine &
                            "          OR ((@AvecBellemex<>0) AND (c.TypeFacture='O')))" & Environment.NewLine &
                            "        AND (((c.TypeTiers=1) AND (c.NumeroTiers LIKE @Departement))" & Environment.NewLine &
                            "          OR (c.TypeTiers<>1))" & Environment.NewLine &
                            "           )" & Environment.NewLine &
                            "END")
        End Sub

        ''' <summary>
        ''' Redefines the to-bill view so it accepts type 'O' beside 'F' and 'P'; 'R' and 'G'
        ''' invoices never appear. An invoice qualifies when it is not cancelled, nothing has been
        ''' paid and it is on no billing request. An invoice without a complement contribution must
        ''' also have no DtMiseEnFact, while one with a complement must instead have no CdMuseTitre.
        ''' SCHEMABINDING ties the view to the listed columns, so those columns cannot be altered
        ''' while the view exists.
        ''' </summary>
        Private Sub Maj_Vues()
            EnqueueWithInfo("ALTER VIEW dbo.V_FAC_A_FACTURER" & Environment.NewLine &
                            "WITH SCHEMABINDING" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "  SELECT p.IdPrestation," & Environment.NewLine &
                            "         p.CodePrestation," & Environment.NewLine &
                            "         p.CdOrganisme AS CdOrganismePrest," & Environment.NewLine &
                            "         p.CdCategorie," & Environment.NewLine &
                            "         p.LibPrestation," & Environment.NewLine &
                            "         f.Annee," & Environment.NewLine &
                            "         f.TypeFacture," & Environment.NewLine &
                            "         f.IDFacture," & Environment.NewLine &
                            "         f.CdOrganisme AS CdOrganismeFact" & Environment.NewLine &
                            "  FROM dbo.FAC_PRESTATIONS p" & Environment.NewLine &
                            "  INNER JOIN dbo.FAC_FACTURE f ON p.IdPrestation = f.CdPrestation" & Environment.NewLine &
                            "  WHERE ((f.CdComplCotisation Is Null)" & Environment.NewLine &
                            "     AND (f.TypeFacture IN ('F','P','O'))" & Environment.NewLine &
                            "     AND (f.DtMiseEnFact Is Null)" & Environment.NewLine &
                            "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
                            "     AND (f.Annule=0)" & Environment.NewLine &
                            "     AND (f.TotalPaye=0))" & Environment.NewLine &
                            "  OR ((f.CdComplCotisation Is Not Null)" & Environment.NewLine &
                            "     AND (f.TypeFacture IN ('F','P','O'))" & Environment.NewLine &
                            "     AND (f.CdDemandeFact Is Null)" & Environment.NewLine &
                            "     AND (f.CdMuseTitre Is Null)" & Environment.NewLine &
                            "     AND (f.Annule=0)" & Environment.NewLine &
                            "     AND (f.TotalPaye=0))")
        End Sub

        Private Sub Maj_DemandeFacturation()
            ' MODTRA replaces MOTRCO as the code list for how a billing request is sent: on paper,
            ' or as an export file for MUSE, BELLEMEX or GEREMIE.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('MODTRA','P','Transmission papier');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('MODTRA','M','Fichier Export MUSE');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('MODTRA','O','Fichier Export BELLEMEX');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('MODTRA','G','Fichier Export GEREMIE');")
            ' MOTRCO is deleted as a whole list, so any code not carried over into MODTRA above is
            ' gone after this step.
            Enqueue("DELETE FROM dbo.REF_DIVERS WHERE CodeRef='MOTRCO';")
            ' Existing requests stored with mode 'F' move to 'M', the MUSE export code. This has
            ' to run before the renames below, because it uses the old column name
            ' ModeTransCompta.
            Enqueue("UPDATE dbo.FAC_DEMANDE_FACTURATION SET ModeTransCompta='M' WHERE ModeTransCompta='F';")
            ' The four renames are queued before the ALTER PROCEDURE below, whose column lists
            ' already use DtValidation, DtTransmission, ModeTransmission and UserTransmission.
            EnqueueRenameField("dbo.FAC_DEMANDE_FACTURATION.DtCompta", "DtValidation")
            EnqueueRenameField("dbo.FAC_DEMANDE_FACTURATION.DtTransCompta", "DtTransmission")
            EnqueueRenameField("dbo.FAC_DEMANDE_FACTURATION.ModeTransCompta", "ModeTransmission")
            EnqueueRenameField("dbo.FAC_DEMANDE_FACTURATION.UserTransCompta", "UserTransmission")
            ' Rewrites the insert, update and delete procedure with the renamed columns and
            ' parameters. For @MODE 'I', the new request is numbered after the highest NumDemande
            ' for the same Annee across all organisms that share @CdComptabilite, not per
            ' organism. With a current maximum of 7 the new request gets 8; with no match the NULL
            ' becomes 0 and the first request gets 1. @NextNum is a smallint, so going past 32767
            ' raises an overflow. The new identity comes back in @IdDemFact. 'U' rewrites every
            ' column except NumDemande for @IdDemFact, 'D' deletes that row, and any other mode
            ' changes nothing.
            EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "       @MODE char(1)," & Environment.NewLine &
                            "       @CdComptabilite varchar(3)," & Environment.NewLine &
                            "       @IdDemFact int OUTPUT," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @Annee char(2)," & Environment.NewLine &
                            "       @DtCreation datetime," & Environment.NewLine &
                            "       @DtValidation datetime," & Environment.NewLine &
                            "       @TypeFacture char(1)," & Environment.NewLine &
                            "       @DtEcheance datetime," & Environment.NewLine &
                            "       @DtReglement datetime," & Environment.NewLine &
                            "       @LibelleObjet varchar(100)," & Environment.NewLine &
                            "       @Observations varchar(255)," & Environment.NewLine &
                            "       @DtTransmission datetime," & Environment.NewLine &
                            "       @ModeTransmission varchar(1)," & Environment.NewLine &
                            "       @UserTransmission varchar(50)," & Environment.NewLine &
                            "       @ModeRegroupementFact varchar(4)," & Environment.NewLine &
                            "       @NbFactures int," & Environment.NewLine &
                            "       @NbTitresRenseignes int," & Environment.NewLine &
                            "       @TitresCompletes bit" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     IF (@MODE='I')" & Environment.NewLine &
                            "            BEGIN" & Environment.NewLine &
                            "     		DECLARE @NextNum smallint;" & Environment.NewLine &
                            "     		SELECT @NextNum =(SELECT Max(df.NumDemande)" & Environment.NewLine &
                            "     	        	   		  FROM dbo.FAC_DEMANDE_FACTURATION df" & Environment.NewLine &
                            "     				   		  INNER JOIN dbo.REF_ORGANISME o ON df.CdOrganisme=o.IdOrganisme" & Environment.NewLine &
                            "     			              WHERE ((df.Annee=@Annee) AND (o.CodeComptabilite=@CdComptabilite))" & Environment.NewLine &
                            "               	             )" & Environment.NewLine &
                            "            IF (@NextNum IS NULL) SELECT @NextNum=0;" & Environment.NewLine &
                            "            INSERT INTO dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "                   (CdOrganisme," & Environment.NewLine &
                            "                    Annee," & Environment.NewLine &
                            "                    NumDemande," & Environment.NewLine &
                            "                    DtCreation," & Environment.NewLine &
                            "                    DtValidation," & Environment.NewLine &
                            "                    TypeFacture," & Environment.NewLine &
                            "                    DtEcheance," & Environment.NewLine &
                            "                    DtReglement," & Environment.NewLine &
                            "                    LibelleObjet," & Environment.NewLine &
                            "                    Observations," & Environment.NewLine &
                            "                    DtTransmission," & Environment.NewLine &
                            "                    ModeTransmission," & Environment.NewLine &
                            "                    UserTransmission," & Environment.NewLine &
                            "                    ModeRegroupementFact," & Environment.NewLine &
                            "                    NbFactures," & Environment.NewLine &
                            "                    NbTitresRenseignes," & Environment.NewLine &
                            "                    TitresCompletes)" & Environment.NewLine &
                            "            VALUES" & Environment.NewLine &
                            "                   (@CdOrganisme," & Environment.NewLine &
                            "                    @Annee," & Environment.NewLine &
                            "                    @NextNum + 1," & Environment.NewLine &
                            "                    @DtCreation," & Environment.NewLine &
                            "                    @DtValidation," & Environment.NewLine &
                            "                    @TypeFacture," & Environment.NewLine &
                            "                    @DtEcheance," & Environment.NewLine &
                            "                    @DtReglement," & Environment.NewLine &
                            "                    @LibelleObjet," & Environment.NewLine &
                            "                    @Observations," & Environment.NewLine &
                            "                    @DtTransmission," & Environment.NewLine &
                            "                    @ModeTransmission," & Environment.NewLine &
                            "                    @UserTransmission," & Environment.NewLine &
                            "                    @ModeRegroupementFact," & Environment.NewLine &
                            "                    @NbFactures," & Environment.NewLine &
                            "                    @NbTitresRenseignes," & Environment.NewLine &
                            "                    @TitresCompletes)" & Environment.NewLine &
                            "            SET @IdDemFact = SCOPE_IDENTITY();" & Environment.NewLine &
                            "            END" & Environment.NewLine &
                            "     IF (@MODE='U')" & Environment.NewLine &
                            "            UPDATE dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "            SET CdOrganisme=@CdOrganisme," & Environment.NewLine &
                            "                Annee=@Annee," & Environment.NewLine &
                            "                DtCreation=@DtCreation," & Environment.NewLine &
                            "                DtValidation=@DtValidation," & Environment.NewLine &
                            "                TypeFacture=@TypeFacture," & Environment.NewLine &
                            "                DtEcheance=@DtEcheance," & Environment.NewLine &
                            "                DtReglement=@DtReglement," & Environment.NewLine &
                            "                LibelleObjet=@LibelleObjet," & Environment.NewLine &
                            "                Observations=@Observations," & Environment.NewLine &
                            "                DtTransmission=@DtTransmission," & Environment.NewLine &
                            "                ModeTransmission=@ModeTransmission," & Environment.NewLine &
                            "                UserTransmission=@UserTransmission," & Environment.NewLine &
                            "                ModeRegroupementFact=@ModeRegroupementFact," & Environment.NewLine &
                            "                NbFactures=@NbFactures," & Environment.NewLine &
                            "                NbTitresRenseignes=@NbTitresRenseignes," & Environment.NewLine &
                            "                TitresCompletes=@TitresCompletes" & Environment.NewLine &
                            "            WHERE IdDemFact=@IdDemFact;" & Environment.NewLine &
                            "     IF (@MODE='D')" & Environment.NewLine &
                            "            DELETE FROM dbo.FAC_DEMANDE_FACTURATION" & Environment.NewLine &
                            "            WHERE IdDemFact = @IdDemFact;" & Environment.NewLine &
                            "END")
        End Sub

    End Class

End Namespace
