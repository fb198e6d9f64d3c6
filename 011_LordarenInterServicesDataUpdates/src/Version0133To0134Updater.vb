' Upgrades the InterServices SQL Server database from version 133 to 134 by queuing SQL text
' through the inherited Enqueue and EnqueueWithInfo methods. The constructor hands the base
' updater a data worker, a checker and the version pair. FillSqlCommands then queues the
' reference-data inserts before the stored-procedure change. Together they add the order type 'A'
' with its status labels and let the order-selection procedure return orders of that type.
Option Strict On

Imports GallaTor.Data

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0133To0134Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater
        Public Sub New()
            ' The base class receives the version pair 133 and 134, matching the class name. Every
            ' other setting this updater needs lives in the statements that FillSqlCommands
            ' queues.
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 133, 134)
        End Sub

        ''' <summary>
        ''' Each Maj_ routine appends its statements in call order, so the queue holds the five
        ''' REF_DIVERS inserts first and the ALTER PROCEDURE last.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' The procedure never reads REF_DIVERS, so neither step depends on the other. Their
            ' order only fixes the sequence of the queued statements.
            Maj_TB_REF()
            Maj_FAC_CDE_COMMANDE()
        End Sub

        Private Sub Maj_TB_REF()
            ' The 'A' inserted under FATYFA is the same TypeFacture value the procedure matches
            ' when @AvecBelterex is nonzero. Changing one without the other leaves those orders
            ' unselectable.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FATYFA','A','BELTEREX');")
            ' FASTAC and FASTAL each get the same two codes: 'AA' for awaiting invoicing and 'XA'
            ' for exported. FASTAC holds the short labels and FASTAL the long ones. These are
            ' plain INSERTs with no existence check, so whether a rerun fails on duplicates
            ' depends on the table's constraints.
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','AA','Att. fact. BELTEREX');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAC','XA','Exporté vers BELTEREX');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','AA','Attente de facturation BELTEREX');")
            Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef) VALUES ('FASTAL','XA','Exporté vers BELTEREX');")
        End Sub


        Private Sub Maj_FAC_CDE_COMMANDE()
            ' ALTER PROCEDURE replaces the whole body, so the full parameter list is restated
            ' here. @AvecBelterex has no default, so every caller must now pass it. Callers that pass
            ' parameters by position must also account for it sitting before @Departement. Type
            ' 'A' orders fall under the non-'R' branch of the subquery: they stay open while their
            ' invoice has no CdDemandeFact and the order has no CdLotCommandes. @Departement is a
            ' LIKE pattern that applies only when TypeTiers = 1.
            EnqueueWithInfo("ALTER PROCEDURE dbo.sp_getcol_FAC_CDE_COMMANDE_EnCoursForLotCde" & Environment.NewLine &
                            "       @CdCategorie varchar(5)," & Environment.NewLine &
                            "       @CdAnnee char(2)," & Environment.NewLine &
                            "       @CdOrganisme char(5)," & Environment.NewLine &
                            "       @AvecFacture bit," & Environment.NewLine &
                            "       @AvecRecu bit," & Environment.NewLine &
                            "       @AvecPrelevement bit," & Environment.NewLine &
                            "       @AvecGratuit bit," & Environment.NewLine &
                            "       @AvecBelterex bit," & Environment.NewLine &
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
                            "          OR ((@AvecBelterex<>0) AND (c.TypeFacture='A')))" & Environment.NewLine &
                            "        AND (((c.TypeTiers=1) AND (c.NumeroTiers LIKE @Departement))" & Environment.NewLine &
                            "          OR (c.TypeTiers<>1))" & Environment.NewLine &
                            "           )" & Environment.NewLine &
                            "END")
        End Sub

    End Class

End Namespace
