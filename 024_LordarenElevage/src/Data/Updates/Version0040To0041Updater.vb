' Updates the ede and ref schemas for the step numbered 40 to 41. The constructor gives the base
' class a worker from EdeDataWorker.NewInstance, a new EdeDataChecker and the pair 40, 41.
' FillSqlCommands then passes the base class a fixed sequence of SQL: it drops nine extraction and
' checking procedures, inserts two complement types for organisme CARAE, and creates one
' date-filtered lookup procedure.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
Friend NotInheritable Class Version0040To0041Updater
    Inherits BaseSqlServerUpdater

#Region " Constructors "

    Public Sub New()
        ' The two integers go to the base class next to the worker and checker, and they match the
        ' numbers in the class name.
        MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 40, 41)
    End Sub

#End Region

#Region " Base class overrides "

    Protected Overrides Sub FillSqlCommands()
        ' suppression des procédures stockées obsolètes
        EnqueueDropProcedure("ede.sp_extract_cheptel_for_abonnement_EstElevage", False)
        ' Every drop passes the same False flag, whatever the base class does with it.
        EnqueueDropProcedure("ede.sp_extract_cheptel_for_Controle_Laitier_2008", False)
        EnqueueDropProcedure("ede.sp_extract_cheptel_for_Controle_Laitier_Quarelia", False)
        EnqueueDropProcedure("ede.sp_extract_cheptel_for_cotisation_ECB", False)
        EnqueueDropProcedure("ede.sp_extract_cheptel_for_cotisation_LivreBovins", False)
        EnqueueDropProcedure("ede.sp_extract_cheptel_for_cotisation_OC", False)
        EnqueueDropProcedure("ede.sp_extract_cheptel_for_cotisation_SuiviAPCA", False)
        EnqueueDropProcedure("ede.sp_verif_cotisation_bovine_extraite_LivreBovin", False)
        EnqueueDropProcedure("ede.sp_verif_cotisation_bovine_extraite_SuiviAPCA", False)

        ' Nothing here checks whether these rows already exist, so running these statements a
        ' second time would either add the rows again or collide with any key on IdTypeComplement.
        Enqueue("INSERT INTO ref.CHEP_TYPE_COMPLEMENT (IdTypeComplement, CdOrganisme, LibTypeComplement) VALUES ('FACL_FAM_P','CARAE','Facturation CL - Subventionnable France Agrimer Plaine');")
        Enqueue("INSERT INTO ref.CHEP_TYPE_COMPLEMENT (IdTypeComplement, CdOrganisme, LibTypeComplement) VALUES ('FACL_FAM_M','CARAE','Facturation CL - Subventionnable France Agrimer Montagne');")

        ' The procedure keeps rows that started on or before @DtRecherche and either have no end
        ' date or end on or after it. A row whose DtFinValidite equals the search date still
        ' matches, while a row starting the day after does not. Results are sorted by Cheptel.
        EnqueueWithInfo("CREATE PROCEDURE ede.sp_getcol_CHEP_COMPLEMENTS_OrgaTypeDt" & Environment.NewLine &
                        "       @CdOrganisme char(5)," & Environment.NewLine &
                        "       @CdTypeComplement varchar(10)," & Environment.NewLine &
                        "       @DtRecherche datetime" & Environment.NewLine &
                        "AS" & Environment.NewLine &
                        "BEGIN" & Environment.NewLine &
                        Environment.NewLine &
                        "     SELECT * FROM ede.CHEP_COMPLEMENTS" & Environment.NewLine &
                        "     WHERE ((CdOrganisme=@CdOrganisme)" & Environment.NewLine &
                        "        AND (CdTypeComplement=@CdTypeComplement)" & Environment.NewLine &
                        "        AND (((DtDebutValidite<=@DtRecherche) AND (DtFinValidite IS NULL))" & Environment.NewLine &
                        "          OR ((DtDebutValidite<=@DtRecherche) AND (DtFinValidite>=@DtRecherche)))" & Environment.NewLine &
                        "           )" & Environment.NewLine &
                        "     ORDER BY Cheptel ASC;" & Environment.NewLine &
                        Environment.NewLine &
                        "END")
    End Sub

#End Region

End Class
End Namespace
