Namespace GallaTor.Data

	''' <summary>
	''' Résultat d'une requête sans jeu de résultats. Une valeur négative signifie un échec
	''' (ex. New QueryResult(-1)) ; les workers donnent le nombre de lignes touchées et, en cas
	''' d'échec, l'exception levée par le fournisseur.
	''' </summary>
	Public NotInheritable Class QueryResult

		Private ReadOnly _Success As Boolean
		Private ReadOnly _RowsAffected As Integer
		Private ReadOnly _Exception As Exception


#Region " Constructors "
		Public Sub New(ByVal rowsAffected As Integer)
			Me.New(rowsAffected >= 0, rowsAffected, Nothing)
		End Sub

		Public Sub New(ByVal success As Boolean, ByVal rowsAffected As Integer, ByVal exception As Exception)
			Me._Success = success
			Me._RowsAffected = rowsAffected
			Me._Exception = exception
		End Sub
#End Region


#Region " Properties "
		Public ReadOnly Property Success As Boolean
			Get
				Return Me._Success
			End Get
		End Property

		''' <summary>
		''' Nombre de lignes touchées selon le fournisseur (-1 quand il ne le donne pas, par
		''' exemple avec SET NOCOUNT ON).
		''' </summary>
		Public ReadOnly Property RowsAffected As Integer
			Get
				Return Me._RowsAffected
			End Get
		End Property

		''' <summary>
		''' L'exception du fournisseur quand Success vaut False, sinon Nothing.
		''' </summary>
		''' <summary>Nombre de lignes traitées (lignes modifiées, ou lues par ExecuteReader).</summary>
		Public ReadOnly Property NbRecords As Integer
			Get
				Return Me._RowsAffected
			End Get
		End Property

		Public ReadOnly Property Exception As Exception
			Get
				Return Me._Exception
			End Get
		End Property
#End Region

	End Class

End Namespace
