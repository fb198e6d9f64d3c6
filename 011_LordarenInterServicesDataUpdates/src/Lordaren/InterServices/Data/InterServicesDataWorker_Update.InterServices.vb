Imports Lordaren.InterServices.Data.Updates
Imports GallaTor.Data.SqlServer

Namespace Lordaren.InterServices.Data

	Partial Public Class InterServicesDataWorker
		Inherits SqlServerWorker

#Region "Update"

#End Region


	End Class

End Namespace
