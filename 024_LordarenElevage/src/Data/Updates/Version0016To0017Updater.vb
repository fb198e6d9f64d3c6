Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Ajout de la procédure de suppression de données de calcul UBE
    ''' </summary>
    Friend NotInheritable Class Version0016To0017Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        ''' <summary>
        ''' Instanciation d'un objet de mise à jour depuis la version 16 vers la version 17 de la base de données
        ''' </summary>
        Public Sub New()
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, 16, 17)
        End Sub

        Protected Overrides Sub FillSqlCommands()

            ' Deletes every CALCUL_UBE row for one year and department. Departement is matched
            ' with =, not LIKE as in sp_getcol_CALCUL_UBE, so a wildcard is taken literally.
            EnqueueWithInfo("CREATE PROCEDURE stats.sp_Delete_CALCUL_UBE" & System.Environment.NewLine &
                "       @CdAnnee char(2)," & System.Environment.NewLine &
                "       @Departement char(2)" & System.Environment.NewLine &
                "AS" & System.Environment.NewLine &
                "BEGIN" & System.Environment.NewLine & System.Environment.NewLine &
                "     DELETE FROM stats.CALCUL_UBE" & System.Environment.NewLine &
                "     WHERE CdAnnee=@CdAnnee AND Departement=@Departement;" & System.Environment.NewLine & System.Environment.NewLine &
                "END")

        End Sub

    End Class
End Namespace
