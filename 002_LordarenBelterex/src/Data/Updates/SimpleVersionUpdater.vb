' Configures a BaseSqlServerUpdater for an old-to-new version pair using a new BelterexDataWorker
' and BelterexDataChecker, and supplies no SQL commands of its own.
Imports GallaTor.Data.SqlServer

Namespace Lordaren.Belterex.Data.Updates

	Friend NotInheritable Class SimpleVersionUpdater

		Inherits BaseSqlServerUpdater

		Public Sub New(oldVersion As Integer, newVersion As Integer)
			MyBase.New(BelterexDataWorker.NewInstance(), New BelterexDataChecker(), oldVersion, newVersion)
		End Sub

		Protected Overrides Sub FillSqlCommands()
		End Sub
	End Class
End Namespace
