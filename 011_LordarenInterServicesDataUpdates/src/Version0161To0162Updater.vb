' Adds one reference parameter row to dbo.REF_PARAM at the 161-to-162 step, with only its boolean
' value set.
Namespace Lordaren.InterServices.Data.Updates

    Friend NotInheritable Class Version0161To0162Updater
        Inherits GallaTor.Data.SqlServer.BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(InterServicesDataWorker.NewInstance, New InterServicesDataChecker, 161, 162)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            ' RefBoolean 0 selects the first behaviour that Commentaire describes, where the unit
            ' price excluding tax is left empty except for old tariffs; setting it to 1 always
            ' fills the price.
            Me.Enqueue("INSERT INTO dbo.REF_PARAM (CodeRef, RefTexte, RefDate, RefNombre, RefBoolean, Commentaire) VALUES ('EXP_OCT_FILL_PX_HT',NULL, NULL, NULL, 0, 'Export BELLEMEX - Remplissage du prix unitaire HT : 0 = Zone non remplie (sauf anciens tarifs) ; 1 = Zone toujours remplie');")
        End Sub

    End Class

End Namespace
