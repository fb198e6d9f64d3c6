Imports GallaTor.Data.SqlServer

Namespace Lordaren.Elevage.Data.Updates
    ''' <summary>
    ''' Mise à jour de la base de données,
    ''' de la version <paramref name="oldVersion" />
    ''' vers la version <paramref name="newVersion" />.
    ''' </summary>
    Friend NotInheritable Class SimpleVersionUpdater
        Inherits BaseSqlServerUpdater

        ''' <summary>
        ''' Callers pass consecutive versions, such as 3 and 4.
        ''' </summary>
        Public Sub New(oldVersion As Integer, newVersion As Integer)
            MyBase.New(EdeDataWorker.NewInstance, New EdeDataChecker, oldVersion, newVersion)
        End Sub

        ''' <summary>
        ''' Empty: this step adds no SQL commands.
        ''' </summary>
        Protected Overrides Sub FillSqlCommands()
        End Sub

    End Class
End Namespace
