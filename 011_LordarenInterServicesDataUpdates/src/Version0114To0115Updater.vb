Namespace Lordaren.InterServices.Data.Updates
''' <summary>
''' Upgrade step from schema 114 to 115. It adds a billing rhythm to tariffs, passes it through the
''' tariff procedure, and inserts its reference values.
''' </summary>
Friend NotInheritable Class Version0114To0115Updater
    Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

    ''' <summary>
    ''' Same base arguments as the neighbouring updaters: a worker from
    ''' InterServicesDataWorker.NewInstance, a new InterServicesDataChecker, and the version pair.
    ''' </summary>
    Public Sub New()

        ' 114 and 115 must match the class name and the neighbouring updaters.
        MyBase.New(Lordaren.InterServices.Data.InterServicesDataWorker.NewInstance(),
                   New InterServicesDataChecker(),
                   114, 115)

    End Sub

    Protected Overrides Sub FillSqlCommands()

        ' On veut pouvoir gérer la récurrence des tarifs :
        MyBase.EnqueueCreateColumn("dbo", "FAC_TARIF_ARTICLE", "RythmeFacturation", "char(1)", True, False, "'P'")

        ' On met à jour la procédure stockée en conséquence :
        MyBase.EnqueueWithInfo("ALTER PROCEDURE dbo.Action_FAC_TARIF_ARTICLE" & System.Environment.NewLine &
                               "       @MODE char(1)," & System.Environment.NewLine &
                               "       @IdTarifArticle int OUTPUT," & System.Environment.NewLine &
                               "       @CdOrganisme char(5)," & System.Environment.NewLine &
                               "       @Libelle varchar(50)," & System.Environment.NewLine &
                               "       @MontantUnitHT decimal(10,4)," & System.Environment.NewLine &
                               "       @DtDebValidite datetime," & System.Environment.NewLine &
                               "       @DtFinValidite datetime," & System.Environment.NewLine &
                               "       @CdCategorie varchar(5)," & System.Environment.NewLine &
                               "       @CdReference varchar(10)," & System.Environment.NewLine &
                               "       @Remisable bit," & System.Environment.NewLine &
                               "       @CdCompteBudgetaire int," & System.Environment.NewLine &
                               "       @CdCompteAnalytique int," & System.Environment.NewLine &
                               "       @CdSecteurTVA int," & System.Environment.NewLine &
                               "       @IdentifiantTechnique varchar(15)," & System.Environment.NewLine &
                               "       @RythmeFacturation char(1)" & System.Environment.NewLine &
                               "AS" & System.Environment.NewLine &
                               "BEGIN" & System.Environment.NewLine &
                               "     IF (@MODE='I')" & System.Environment.NewLine &
                               "            BEGIN" & System.Environment.NewLine &
                               "            INSERT INTO dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
                               "                   (CdOrganisme," & System.Environment.NewLine &
                               "                    Libelle," & System.Environment.NewLine &
                               "                    MontantUnitHT," & System.Environment.NewLine &
                               "                    DtDebValidite," & System.Environment.NewLine &
                               "                    DtFinValidite," & System.Environment.NewLine &
                               "                    CdCategorie," & System.Environment.NewLine &
                               "                    CdReference," & System.Environment.NewLine &
                               "                    Remisable," & System.Environment.NewLine &
                               "                    CdCompteBudgetaire," & System.Environment.NewLine &
                               "                    CdCompteAnalytique," & System.Environment.NewLine &
                               "                    CdSecteurTVA," & System.Environment.NewLine &
                               "                    IdentifiantTechnique," & System.Environment.NewLine &
                               "                    RythmeFacturation)" & System.Environment.NewLine &
                               "            VALUES" & System.Environment.NewLine &
                               "                   (@CdOrganisme," & System.Environment.NewLine &
                               "                    @Libelle," & System.Environment.NewLine &
                               "                    @MontantUnitHT," & System.Environment.NewLine &
                               "                    @DtDebValidite," & System.Environment.NewLine &
                               "                    @DtFinValidite," & System.Environment.NewLine &
                               "                    @CdCategorie," & System.Environment.NewLine &
                               "                    @CdReference," & System.Environment.NewLine &
                               "                    @Remisable," & System.Environment.NewLine &
                               "                    @CdCompteBudgetaire," & System.Environment.NewLine &
                               "                    @CdCompteAnalytique," & System.Environment.NewLine &
                               "                    @CdSecteurTVA," & System.Environment.NewLine &
                               "                    @IdentifiantTechnique," & System.Environment.NewLine &
                               "                    @RythmeFacturation);" & System.Environment.NewLine &
                               "            SET @IdTarifArticle = SCOPE_IDENTITY();" & System.Environment.NewLine &
                               "            END" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     IF (@MODE='U')" & System.Environment.NewLine &
                               "            UPDATE dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
                               "            SET CdOrganisme=@CdOrganisme," & System.Environment.NewLine &
                               "                Libelle=@Libelle," & System.Environment.NewLine &
                               "                MontantUnitHT=@MontantUnitHT," & System.Environment.NewLine &
                               "                DtDebValidite=@DtDebValidite," & System.Environment.NewLine &
                               "                DtFinValidite=@DtFinValidite," & System.Environment.NewLine &
                               "                CdCategorie=@CdCategorie," & System.Environment.NewLine &
                               "                CdReference=@CdReference," & System.Environment.NewLine &
                               "                Remisable=@Remisable," & System.Environment.NewLine &
                               "                CdCompteBudgetaire=@CdCompteBudgetaire," & System.Environment.NewLine &
                               "                CdCompteAnalytique=@CdCompteAnalytique," & System.Environment.NewLine &
                               "                CdSecteurTVA=@CdSecteurTVA," & System.Environment.NewLine &
                               "                IdentifiantTechnique=@IdentifiantTechnique," & System.Environment.NewLine &
                               "                RythmeFacturation=@RythmeFacturation" & System.Environment.NewLine &
                               "            WHERE IdTarifArticle=@IdTarifArticle;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "     IF (@MODE='D')" & System.Environment.NewLine &
                               "            DELETE FROM dbo.FAC_TARIF_ARTICLE" & System.Environment.NewLine &
                               "            WHERE IdTarifArticle = @IdTarifArticle;" & System.Environment.NewLine &
                               System.Environment.NewLine &
                               "END")

        ' On ajoute les possibilités de rythme de facturation :
        MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TARYFA','P','Ponctuel',1);")
        ' Each ValRef must stay a single character, since RythmeFacturation is char(1). Ordre sets
        ' the listing order, from 1 for 'P' up to 6 for 'M'.
        MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TARYFA','A','Annuel',2);")
        ' All six rows share CodeRef 'TARYFA', which groups the rhythm choices. Their ValRef
        ' letters P, A, S, T, B and M are the values RythmeFacturation can hold. These are plain
        ' INSERTs, with no check for an existing row.
        MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TARYFA','S','Semestriel',3);")
        MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TARYFA','T','Trimestriel',4);")
        ' With Ordre 5, Bimensuel falls between Trimestriel (4) and Mensuel (6) when the choices
        ' are sorted by Ordre.
        MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TARYFA','B','Bimensuel',5);")
        ' Last of the six choices. Another rhythm would need a new one-letter ValRef under
        ' 'TARYFA' and the next Ordre, 7.
        MyBase.Enqueue("INSERT INTO dbo.REF_DIVERS (CodeRef, ValRef, LibRef, Ordre) VALUES ('TARYFA','M','Mensuel',6);")

    End Sub

End Class
End Namespace
