' Moves the schema from version 104 to 105 by retyping two columns, PRECIRC.TypexpDP to varchar(2)
' and CL_OPTABO.FERPIL to varchar(1). Any stored value longer than the new length makes its ALTER
' fail.
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates
    Friend NotInheritable Class Version0104To0105Updater
        Inherits BaseSqlServerUpdater

        Public Sub New()
            MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), 104, 105)
        End Sub

        Protected Overrides Sub FillSqlCommands()
            Enqueue("ALTER TABLE belterex.PRECIRC ALTER COLUMN TypexpDP varchar(2)")
            Enqueue("ALTER TABLE belterex.CL_OPTABO ALTER COLUMN FERPIL varchar(1)")
        End Sub
    End Class
End Namespace
