' Keeps one tracking record per source table: the date of its last processing, the reload mode
' used and the number of records handled, read through a stored procedure and carried across a
' custom binary serializer. A caller either loads the stored record by table name or creates a
' fresh one for a table, sets NombreEnregistrementsTraites, and then asks GetSqlCommand for the
' statement text that writes the record back using the current time. GetMaxDateLastModif reads the
' latest update date from whichever source table the record names.
Imports System.Data.SqlClient
Imports GallaTor.Objets.Core
Imports GallaTor.Sql
Imports GallaTor.Sql.Parameters
Imports GallaTor.FastSerializer
Imports GallaTor.Extensions
Imports Lordaren.Bellemex.Process
Imports System.Runtime.Serialization
Imports Lordaren.Bellemex.Sql

Namespace Lordaren.Bellemex.Objets
	<Serializable()>
	Public NotInheritable Class SuiviMaj
		Inherits DataEntity

		Private _TableName As String
		Private _DateDernierTraitement As Date
		Private _DernierTraitementType As ModeRechargementBellemex
		Private _NbEnrTraites As Integer

#Region "Constructeurs"
		' *************************************************************************
		' ***** BEGIN ADO.NET Entity Generator 5.0 Constructors									*****
		' *************************************************************************
		Public Sub New(tableName As String)
			' Only the table name is set here. The date stays Date.MinValue, the count stays 0 and
			' the mode keeps its zero value.
			MyBase.New()

			_TableName = tableName
		End Sub

		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.New(dRow, rowPosition)
		End Sub

		Private Sub New(ByVal info As SerializationInfo,
										ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub
		' *************************************************************************
		' ***** END ADO.NET Entity Generator 5.0 Constructors										*****
		' *************************************************************************

		<System.Security.SecurityCritical>
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo,
																					 ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Field order must match InternalDeserializeOwnedData exactly.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
			If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

			MyBase.InternalSerializeOwnedData(writer, context)

			writer.WriteOptimized(_TableName)
			writer.WriteOptimized(_DateDernierTraitement)
			writer.WriteOptimized(_DernierTraitementType)
			writer.WriteOptimized(_NbEnrTraites)
		End Sub

		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
			If reader Is Nothing Then Throw New System.ArgumentNullException("reader")

			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				_TableName = .ReadOptimizedString
				_DateDernierTraitement = .ReadOptimizedDateTime
				' The mode goes back in through ReadOptimizedInt32 and is assigned to the enum
				' field as its integer value.
				_DernierTraitementType = .ReadOptimizedInt32
				_NbEnrTraites = .ReadOptimizedInt32
			End With
		End Sub
#End Region

#Region "Propriétés"
		Public Overrides ReadOnly Property TypeEntiteMetier As String
			Get
				Return "Suivi Maj BELLEMEX"
			End Get
		End Property

		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

			' None of the four columns has a null test, so all four must hold values for these
			' assignments to convert.
			_TableName = dRow("TableName").ToString.Trim
			_DateDernierTraitement = dRow("DateDernierTraitement")
			_DernierTraitementType = dRow("DernierTraitementType")
			_NbEnrTraites = dRow("NbEnrTraites")

			' The table name is both the primary key and the business identity.
			Me.SetObjectDatabasePrimaryKeyValue(Me.TableName)
		End Sub

		Protected Overrides ReadOnly Property ReloadDataRow As DataRow
			Get
				Return ReadData(Me.TableName)
			End Get
		End Property

		Public Overrides ReadOnly Property IdentiteEntiteMetier As String
			Get
				Return Me.TableName
			End Get
		End Property

		Public ReadOnly Property TableName As String
			Get
				Return _TableName
			End Get
		End Property

		Public ReadOnly Property DateDernierTraitement As Date
			Get
				Return _DateDernierTraitement
			End Get
		End Property

		Public ReadOnly Property DernierTraitementType As ModeRechargementBellemex
			Get
				Return _DernierTraitementType
			End Get
		End Property

		Public Property NombreEnregistrementsTraites As Integer
			Get
				Return _NbEnrTraites
			End Get
			Set(value As Integer)
				' An unchanged value returns without raising either notification. Otherwise
				' Changing is raised before the assignment and Changed after it.
				If Object.Equals(_NbEnrTraites, value) Then Exit Property

				OnPropertyChanging("NombreEnregistrementsTraites")
				_NbEnrTraites = value
				OnPropertyChanged("NombreEnregistrementsTraites")
			End Set
		End Property
#End Region

		''' <summary>
		''' Builds the command text only. The run date is the local clock when the text is built,
		''' written in ISO 8601 format. Single quotes in the table name are doubled so
		''' it stays within its literal.
		''' </summary>
		Public Function GetSqlCommand(modeRechargement As Process.ModeRechargementBellemex) As String
			' The stored date is Date.Now rather than DateDernierTraitement, and the mode is
			' written as its integer value. For example, a table named O'X with mode value 2 and a
			' count of 15 gives @TableName='O''X', @DernierTraitementType=2, @NbEnrTraites=15.
			Return "EXEC octave.sp_Sync_SUIVI_MAJ @TableName='{0}', @DateDernierTraitement='{1}', @DernierTraitementType={2}, @NbEnrTraites={3};".ToFormatInvariant(If(Me.TableName, String.Empty).Replace("'", "''"),
																																																	Date.Now.ToString("yyyy-MM-dd'T'HH:mm:ss.fff", Globalization.CultureInfo.InvariantCulture),
																																																	CInt(modeRechargement), Me.NombreEnregistrementsTraites)
		End Function

		Public Function GetMaxDateLastModif() As Date
			' The worker is disposed at the end of the Using block, including when the Select
			' throws.
			Using dw As InterServices.Data.InterServicesDataWorker = InterServices.Data.InterServicesDataWorker.NewInstance
				Dim maxDate As Object

				' Each supported table name maps to the MAX of that table's own update-date
				' column. Any other name, including Nothing, throws InvalidOperationException.
				Select Case Me.TableName
					Case "ENTERPRISE" : maxDate = dw.ExecuteScalar(CommandType.Text, "SELECT MAX(EntUpD) FROM octave.ENTERPRISE;")
					Case "LOCATION" : maxDate = dw.ExecuteScalar(CommandType.Text, "SELECT MAX(LocUpd) FROM octave.[LOCATION];")
					Case "LIEUGEOGRAPHIQUE" : maxDate = dw.ExecuteScalar(CommandType.Text, "SELECT MAX(LgUpD) FROM octave.LIEUGEOGRAPHIQUE;")
					Case "ACTOR" : maxDate = dw.ExecuteScalar(CommandType.Text, "SELECT MAX(ActUpD) FROM octave.ACTOR;")
					Case "PRODUCT" : maxDate = dw.ExecuteScalar(CommandType.Text, "SELECT MAX(PrdUpD) FROM octave.PRODUCT;")
					Case "TARIF_PRODUIT" : maxDate = dw.ExecuteScalar(CommandType.Text, "SELECT MAX(TpUpD) FROM octave.TARIF_PRODUIT;")
					Case "OPPORTUNITY" : maxDate = dw.ExecuteScalar(CommandType.Text, "SELECT MAX(OppUpd) FROM octave.OPPORTUNITY;")
					Case "BAF" : maxDate = dw.ExecuteScalar(CommandType.Text, "SELECT MAX(BfUpd) FROM octave.BAF;")

					Case Else : Throw New InvalidOperationException("La table '{0}' n'est pas prise en charge par la fonction GetMaxLastModif().".ToFormatInvariant(Me.TableName))
				End Select

				' MAX over an empty table or an all-null column yields DBNull. In that case a
				' fixed early fallback date is returned, so the result is always a Date.
				Return If(maxDate Is System.DBNull.Value, New Date(1800, 1, 1), maxDate)
			End Using
		End Function

#Region "Fonctions"
		''' <summary>
		''' A null or empty name returns Nothing without querying.
		''' </summary>
		Private Shared Function ReadData(tableName As String) As DataRow
			If String.IsNullOrEmpty(tableName) Then Return Nothing

			Return InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(
					CommandType.StoredProcedure,
					"octave.sp_get_SUIVI_MAJ_TableName",
					New Microsoft.Data.SqlClient.SqlParameter("@TableName", tableName)
				)
		End Function
		Public Shared Function Load(tableName As String) As SuiviMaj
			Dim dr As DataRow = ReadData(tableName)

			' Returns Nothing when the table has no tracking row. Position 1 is passed for the
			' single-row result.
			If dr IsNot Nothing Then Return New SuiviMaj(dr, 1) Else Return Nothing
		End Function
#End Region

	End Class
End Namespace
