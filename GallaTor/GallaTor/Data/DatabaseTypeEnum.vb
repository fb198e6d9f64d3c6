Namespace GallaTor.Data

	''' <summary>
	''' Moteur de base de données visé par un <see cref="DBId"/>.
	''' </summary>
	Public Enum DatabaseTypeEnum
		SqlServer = 0
		Postgres = 1
		Oracle = 2
		Odbc = 3
		OleDb = 4
	End Enum

End Namespace
