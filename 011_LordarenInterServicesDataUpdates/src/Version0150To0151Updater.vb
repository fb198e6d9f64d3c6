Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    ''' <summary>
    ''' Step 150 to 151. It indexes FAC_FACTURE on NetTTC and adds the EXP_OCT_COM_ENT_PIED flag,
    ''' off by default, so only article lines are exported. That insert names RefBoolean, so it
    ''' needs the column added by the 149 to 150 step.
    ''' </summary>
    Friend NotInheritable Class Version0150To0151Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 150, 151)
        End Sub
#End Region

#Region "Méthodes surchargées"
        ''' <summary>
        ''' Remplissage de la liste de commandes SQL à exécuter pour mettre à jour la base de données
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            ' Modification des index de la table FAC_FACTURE
            EnqueueCreateIndex("dbo.FAC_FACTURE", "FAC_FACTURE_idx13", "NetTTC", "PRIMARY")

            ' Ajout du paramètre pour gérer l'export des commentaires d'entete/pied de documents dans BELLEMEX
            Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, RefBoolean, Commentaire) " &
                    "VALUES ('EXP_OCT_COM_ENT_PIED',NULL, NULL, NULL, 0, 'Export BELLEMEX - Si vrai, alors le fichier d''export Bellemex génère des commentaires d''entete/pied si nécessaire. Si faux, seul les lignes d''article sont générées dans tous les cas.');")
        End Sub
#End Region

    End Class
End Namespace
