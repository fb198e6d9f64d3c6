' Adds a bit column RefBoolean to REF_PARAM and moves the EXP_MUSE_FILL_PX_HT switch from its text
' value into it.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data.Updates
    Friend NotInheritable Class Version0149To0150Updater
        Inherits BaseSqlServerUpdater

#Region "Constructeurs"
        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance(), New InterServicesDataChecker(), 149, 150)
        End Sub
#End Region

#Region "Méthodes surchargées"
        ''' <summary>
        ''' Remplissage de la liste de commandes SQL à exécuter pour mettre à jour la base de données
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
            Add_REF_PARAM_RefBoolean()
        End Sub
#End Region

#Region "Ajout et remplissage du champ RefBoolean dans REF_PARAM"
        Private Sub Add_REF_PARAM_RefBoolean()
            EnqueueCreateColumn("dbo", "REF_PARAM", "RefBoolean", "bit", True, False, "0")
            ' Runs after the column exists. A trimmed, lowercased 'false' or '0' gives 0 and
            ' anything else gives 1: the seeded '1' yields 1, while ' FALSE ' yields 0.
            Enqueue("UPDATE dbo.REF_PARAM SET RefTexte='', RefBoolean=CASE WHEN LOWER(LTRIM(RTRIM(RefTexte))) IN ('false','0') THEN 0 ELSE 1 END WHERE CodeRef='EXP_MUSE_FILL_PX_HT';")
        End Sub
#End Region

    End Class
End Namespace
