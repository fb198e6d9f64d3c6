' Adds two read procedures over dbo.FAC_FACTURE for the step numbered 21 to 22.
' sp_getcol_FAC_FACTURE_Annee returns every column of the rows whose Annee equals the
' two-character @Annee. sp_getcol_FAC_FACTURE_All returns the whole table. Both use CREATE rather
' than ALTER, so the step fails if either name already exists.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0021To0022Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 21, 22)
        End Sub
#End Region

#Region "Traitement"
        Protected Overrides Sub FillSqlCommands()

            '***********************************************************
            ' Création de sp_getcol_FAC_FACTURE_Annee
            ' Création de sp_getcol_FAC_FACTURE_All
            '***********************************************************
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_Annee" & Environment.NewLine &
                            "       @Annee char(2)" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_FACTURE" & Environment.NewLine &
                            "     WHERE Annee=@Annee;" & Environment.NewLine &
                            "END")
            ' Each CREATE PROCEDURE is its own string because it must open its batch. This one
            ' takes no parameter and applies no filter, so its result grows with the table.
            EnqueueWithInfo("CREATE PROCEDURE dbo.sp_getcol_FAC_FACTURE_All" & Environment.NewLine &
                            "AS" & Environment.NewLine &
                            "BEGIN" & Environment.NewLine &
                            "     SELECT *" & Environment.NewLine &
                            "     FROM dbo.FAC_FACTURE;" & Environment.NewLine &
                            "END")

        End Sub
#End Region

    End Class
End Namespace
