' Turns one catalogue product row into a read-only entity with its VAT, typology, status and theme
' codes and their labels, and carries it through a custom binary serializer. Each shared Load
' function runs one stored procedure on a single lookup key and builds the entity through the
' private row constructor. FillEntityFromDataRow copies and trims the columns, putting defaults in
' place of nulls. The product's tariffs are loaded lazily on the first read of Tarifs and cached
' behind a flag, and that cache is serialized with the product. ProduitCollection groups products
' on the shared collection base and is built only through its NewInstance factories.
Imports GallaTor.Objets.Core
Imports GallaTor.Sql
Imports GallaTor.FastSerializer
Imports System.Runtime.Serialization

Namespace Lordaren.Bellemex.Objets
	''' <summary>
	''' A product read from the catalogue, with its VAT, typology, status and theme codes plus their
	''' labels, and the audit fields behind IBellemexUpdateInfo. Instances come only from the Load
	''' functions or deserialization, since every constructor is private.
	''' </summary>
	<Serializable()>
	Public NotInheritable Class Produit
		Inherits DataEntity
		Implements IBellemexUpdateInfo

		''' <summary>
		''' Backing fields for the read-only properties. FillEntityFromDataRow fills them from
		''' columns of the same names, and both serializer methods must list them in the same order.
		''' </summary>
		Private _PrdId As String
		Private _PrdName As String
		Private _PrdIdentifiantTechnique As String
		Private _PrdCodeProduit As String
		Private _PrdPrice As Decimal
		Private _PrdInactif As Integer
		Private _PrdDesignationCourte As String
		Private _PrdDescriptif As String
		Private _PrdDateDebutValidite As Date
		Private _PrdDateFinValidite As Date
		Private _PrdDateLimite As Date
		Private _PrdCodeTvaId As String
		Private _CodeTvaLibelle As String
		Private _PrdChampTva As Integer
		Private _PrdChampTvaExonere As Integer
		Private _PrdTypologieId As String
		Private _TypologieLibelle As String
		Private _PrdStatut As String
		Private _StatutLibelle As String
		Private _PrdSynchroBus As Integer
		Private _PrdCreId As String
		Private _PrdModId As String
		Private _PrdCrDt As Date
		Private _PrdUpD As Date
		Private _PrdTheme As String
		Private _ThemeLibelle As String
		Private _PrdSousTheme As String
		Private _SousThemeLibelle As String
		Private _PrdCodeExterne As String
		Private _CompteAnalytique As String

#Region "Constructeurs"
		' *************************************************************************
		' ***** BEGIN ADO.NET Entity Generator 5.0 Constructors									*****
		' *************************************************************************
		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			' The row and its position go straight to the base constructor; this class reads
			' columns only in FillEntityFromDataRow.
			MyBase.New(dRow, rowPosition)
		End Sub

		Private Sub New(ByVal info As SerializationInfo,
										ByVal context As StreamingContext)
			' Serialization constructor. GetObjectData below only delegates to the base, so this
			' class adds nothing of its own to SerializationInfo.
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
		''' Writes the base data first, then every field in a fixed order that
		''' InternalDeserializeOwnedData reads back one by one. Adding, removing or reordering a
		''' field on one side only would shift every later value.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As SerializationWriter, ByVal context As Object)
			If writer Is Nothing Then Throw New System.ArgumentNullException("writer")

			MyBase.InternalSerializeOwnedData(writer, context)

			writer.WriteOptimized(_PrdId)
			writer.WriteOptimized(_PrdName)
			writer.WriteOptimized(_PrdIdentifiantTechnique)
			writer.WriteOptimized(_PrdCodeProduit)
			writer.WriteOptimized(_PrdPrice)
			writer.WriteOptimized(_PrdInactif)
			writer.WriteOptimized(_PrdDesignationCourte)
			writer.WriteOptimized(_PrdDescriptif)
			writer.WriteOptimized(_PrdDateDebutValidite)
			writer.WriteOptimized(_PrdDateFinValidite)
			writer.WriteOptimized(_PrdDateLimite)
			writer.WriteOptimized(_PrdCodeTvaId)
			writer.WriteOptimized(_CodeTvaLibelle)
			writer.WriteOptimized(_PrdChampTva)
			writer.WriteOptimized(_PrdChampTvaExonere)
			writer.WriteOptimized(_PrdTypologieId)
			writer.WriteOptimized(_TypologieLibelle)
			writer.WriteOptimized(_PrdStatut)
			writer.WriteOptimized(_StatutLibelle)
			writer.WriteOptimized(_PrdSynchroBus)
			writer.WriteOptimized(_PrdCreId)
			writer.WriteOptimized(_PrdModId)
			writer.WriteOptimized(_PrdCrDt)
			writer.WriteOptimized(_PrdUpD)
			writer.WriteOptimized(_PrdTheme)
			writer.WriteOptimized(_ThemeLibelle)
			writer.WriteOptimized(_PrdSousTheme)
			writer.WriteOptimized(_SousThemeLibelle)
			writer.WriteOptimized(_PrdCodeExterne)
			writer.WriteOptimized(_CompteAnalytique)

			' The tariff cache and its loaded flag are written too, so a product that had already
			' loaded its tariffs does not query them again after deserialization.
			writer.WriteObject(_Tarifs)
			writer.Write(_Loaded_Tarifs)
		End Sub

		''' <summary>
		''' Reads in the writer's order, using a call that matches each field's written type. For
		''' example, _PrdPrice was written as a Decimal, so it must come back through
		''' ReadOptimizedDecimal.
		''' </summary>
		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As SerializationReader, ByVal context As Object)
			If reader Is Nothing Then Throw New System.ArgumentNullException("reader")

			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				_PrdId = .ReadOptimizedString
				_PrdName = .ReadOptimizedString
				_PrdIdentifiantTechnique = .ReadOptimizedString
				_PrdCodeProduit = .ReadOptimizedString
				_PrdPrice = .ReadOptimizedDecimal
				_PrdInactif = .ReadOptimizedInt32
				_PrdDesignationCourte = .ReadOptimizedString
				_PrdDescriptif = .ReadOptimizedString
				_PrdDateDebutValidite = .ReadOptimizedDateTime
				_PrdDateFinValidite = .ReadOptimizedDateTime
				_PrdDateLimite = .ReadOptimizedDateTime
				_PrdCodeTvaId = .ReadOptimizedString
				_CodeTvaLibelle = .ReadOptimizedString
				_PrdChampTva = .ReadOptimizedInt32
				_PrdChampTvaExonere = .ReadOptimizedInt32
				_PrdTypologieId = .ReadOptimizedString
				_TypologieLibelle = .ReadOptimizedString
				_PrdStatut = .ReadOptimizedString
				_StatutLibelle = .ReadOptimizedString
				_PrdSynchroBus = .ReadOptimizedInt32
				_PrdCreId = .ReadOptimizedString
				_PrdModId = .ReadOptimizedString
				_PrdCrDt = .ReadOptimizedDateTime
				_PrdUpD = .ReadOptimizedDateTime
				_PrdTheme = .ReadOptimizedString
				_ThemeLibelle = .ReadOptimizedString
				_PrdSousTheme = .ReadOptimizedString
				_SousThemeLibelle = .ReadOptimizedString
				_PrdCodeExterne = .ReadOptimizedString
				_CompteAnalytique = .ReadOptimizedString

				_Tarifs = .ReadObject()
				_Loaded_Tarifs = .ReadBoolean()
			End With
		End Sub
#End Region

#Region "Propriétés"
		Public Overrides ReadOnly Property TypeEntiteMetier As String
			Get
				Return "Produit BELLEMEX"
			End Get
		End Property

		''' <summary>
		''' The business identity is the product id, the same value used as the database primary
		''' key.
		''' </summary>
		Public Overrides ReadOnly Property IdentiteEntiteMetier As String
			Get
				Return Me.IdProduit
			End Get
		End Property

		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

			' PrdId, PrdIdentifiantTechnique and PrdCodeProduit have no null test. A DBNull
			' becomes an empty string through ToString, and every text value is trimmed, so "
			' AB12 " is stored as "AB12".
			_PrdId = dRow("PrdId").ToString.Trim
			' When PrdName is null, the field keeps its current value. On a fresh instance that
			' value is Nothing, not an empty string.
			If Not dRow.IsNull("PrdName") Then _PrdName = dRow("PrdName").ToString.Trim
			_PrdIdentifiantTechnique = dRow("PrdIdentifiantTechnique").ToString.Trim
			_PrdCodeProduit = dRow("PrdCodeProduit").ToString.Trim
			' Null numeric columns fall back to zero, so callers see 0 rather than a missing value
			' for price, the inactive flag and the VAT fields.
			_PrdPrice = If(Not dRow.IsNull("PrdPrice"), dRow("PrdPrice"), Decimal.Zero)
			_PrdInactif = If(Not dRow.IsNull("PrdInactif"), dRow("PrdInactif"), 0)

			' Null text columns become String.Empty. Null validity dates become Date.MinValue, so
			' an open-ended validity shows up as that value.
			_PrdDesignationCourte = If(Not dRow.IsNull("PrdDesignationCourte"), dRow("PrdDesignationCourte").ToString.Trim, String.Empty)
			_PrdDescriptif = If(Not dRow.IsNull("PrdDescriptif"), dRow("PrdDescriptif").ToString.Trim, String.Empty)
			_PrdDateDebutValidite = If(Not dRow.IsNull("PrdDateDebutValidite"), dRow("PrdDateDebutValidite"), Date.MinValue)
			_PrdDateFinValidite = If(Not dRow.IsNull("PrdDateFinValidite"), dRow("PrdDateFinValidite"), Date.MinValue)
			_PrdDateLimite = If(Not dRow.IsNull("PrdDateLimite"), dRow("PrdDateLimite"), Date.MinValue)

			_PrdCodeTvaId = If(Not dRow.IsNull("PrdCodeTvaId"), dRow("PrdCodeTvaId").ToString.Trim, String.Empty)
			_CodeTvaLibelle = If(Not dRow.IsNull("CodeTvaLibelle"), dRow("CodeTvaLibelle").ToString.Trim, String.Empty)
			_PrdChampTva = If(Not dRow.IsNull("PrdChampTva"), dRow("PrdChampTva"), 0)
			_PrdChampTvaExonere = If(Not dRow.IsNull("PrdChampTvaExonere"), dRow("PrdChampTvaExonere"), 0)

			_PrdTypologieId = If(Not dRow.IsNull("PrdTypologieId"), dRow("PrdTypologieId").ToString.Trim, String.Empty)
			_TypologieLibelle = If(Not dRow.IsNull("TypologieLibelle"), dRow("TypologieLibelle").ToString.Trim, String.Empty)

			_PrdStatut = If(Not dRow.IsNull("PrdStatut"), dRow("PrdStatut").ToString.Trim, String.Empty)
			_StatutLibelle = If(Not dRow.IsNull("StatutLibelle"), dRow("StatutLibelle").ToString.Trim, String.Empty)

			_PrdSynchroBus = If(Not dRow.IsNull("PrdSynchroBus"), dRow("PrdSynchroBus"), 0)

			' The audit columns have no null test. A null PrdCreId or PrdModId becomes an empty
			' string, but PrdCrDt and PrdUpD must be non-null for the conversion to Date to
			' succeed.
			_PrdCreId = dRow("PrdCreId").ToString.Trim
			_PrdModId = dRow("PrdModId").ToString.Trim
			_PrdCrDt = dRow("PrdCrDt")
			_PrdUpD = dRow("PrdUpD")

			_PrdTheme = If(Not dRow.IsNull("PrdTheme"), dRow("PrdTheme").ToString.Trim, dRow("PrdTheme").ToString.Trim)
			_ThemeLibelle = If(Not dRow.IsNull("ThemeLibelle"), dRow("ThemeLibelle").ToString.Trim, String.Empty)

			_PrdSousTheme = If(Not dRow.IsNull("PrdSousTheme"), dRow("PrdSousTheme").ToString.Trim, String.Empty)
			_SousThemeLibelle = If(Not dRow.IsNull("SousThemeLibelle"), dRow("SousThemeLibelle").ToString.Trim, String.Empty)

			_PrdCodeExterne = If(Not dRow.IsNull("PrdCodeExterne"), dRow("PrdCodeExterne").ToString.Trim, String.Empty)
			_CompteAnalytique = If(Not dRow.IsNull("CompteAnalytique"), dRow("CompteAnalytique").ToString.Trim, String.Empty)

			' This must follow the assignment of _PrdId, because IdProduit reads that field.
			Me.SetObjectDatabasePrimaryKeyValue(Me.IdProduit)

			' Clears the tariff cache so that refilling from a row makes the next read of Tarifs
			' query again.
			_Tarifs = Nothing
			_Loaded_Tarifs = False
		End Sub

		''' <summary>
		''' Re-reads the row by product id. An empty id gives Nothing without querying.
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow As DataRow
			Get
				Return ReadData(Me.IdProduit)
			End Get
		End Property

#Region "Interface IBellemexUpdateInfo"
		Public ReadOnly Property DateCreation As Date Implements IBellemexUpdateInfo.DateCreation
			Get
				Return _PrdCrDt
			End Get
		End Property

		Public ReadOnly Property CodeUserCreation As String Implements IBellemexUpdateInfo.CodeUserCreation
			Get
				Return _PrdCreId
			End Get
		End Property

		''' <summary>
		''' Looked up through Acteur.GetActeur on every read; this class caches nothing.
		''' </summary>
		Public ReadOnly Property ActeurCreation As Acteur Implements IBellemexUpdateInfo.ActeurCreation
			Get
				Return Acteur.GetActeur(_PrdCreId)
			End Get
		End Property

		''' <summary>
		''' Returns an empty string when the creator code matches no actor, and otherwise that
		''' actor's NomPrenom.
		''' </summary>
		Public ReadOnly Property UserCreation As String Implements IBellemexUpdateInfo.UserCreation
			Get
				Dim oActeur As Acteur = Acteur.GetActeur(_PrdCreId)

				If oActeur Is Nothing Then
					Return String.Empty
				Else
					Return oActeur.NomPrenom
				End If
			End Get
		End Property

		Public ReadOnly Property DateModification As Date Implements IBellemexUpdateInfo.DateModification
			Get
				Return _PrdUpD
			End Get
		End Property

		Public ReadOnly Property CodeUserModification As String Implements IBellemexUpdateInfo.CodeUserModification
			Get
				Return _PrdModId
			End Get
		End Property

		''' <summary>
		''' Same lookup as ActeurCreation, keyed on the modifier code instead.
		''' </summary>
		Public ReadOnly Property ActeurModification As Acteur Implements IBellemexUpdateInfo.ActeurModification
			Get
				Return Acteur.GetActeur(_PrdModId)
			End Get
		End Property

		''' <summary>
		''' Empty string when the modifier code matches no actor.
		''' </summary>
		Public ReadOnly Property UserModification As String Implements IBellemexUpdateInfo.UserModification
			Get
				Dim oActeur As Acteur = Acteur.GetActeur(_PrdModId)

				If oActeur Is Nothing Then
					Return String.Empty
				Else
					Return oActeur.NomPrenom
				End If
			End Get
		End Property
#End Region

		Public ReadOnly Property IdProduit As String
			Get
				Return _PrdId
			End Get
		End Property

		Public ReadOnly Property Name As String
			Get
				Return _PrdName
			End Get
		End Property

		''' <summary>
		''' Exposes PrdIdentifiantTechnique, the key that LoadIdentifiantTechnique searches on.
		''' </summary>
		Public ReadOnly Property CodeBellemex As String
			Get
				Return _PrdIdentifiantTechnique
			End Get
		End Property

		''' <summary>
		''' Exposes PrdCodeProduit, the key of LoadCodeProduit. The separate CodeExterne property is
		''' the key of LoadCodeExterne.
		''' </summary>
		Public ReadOnly Property CodeProduitExterne As String
			Get
				Return _PrdCodeProduit
			End Get
		End Property

		Public ReadOnly Property Prix As Decimal
			Get
				Return _PrdPrice
			End Get
		End Property

		Public ReadOnly Property Inactif As Integer
			Get
				Return _PrdInactif
			End Get
		End Property

		Public ReadOnly Property DesignationCourte As String
			Get
				Return _PrdDesignationCourte
			End Get
		End Property

		Public ReadOnly Property Descriptif As String
			Get
				Return _PrdDescriptif
			End Get
		End Property

		Public ReadOnly Property DateDebutValidite As Date
			Get
				Return _PrdDateDebutValidite
			End Get
		End Property

		Public ReadOnly Property DateFinValidite As Date
			Get
				Return _PrdDateFinValidite
			End Get
		End Property

		Public ReadOnly Property DateLimiteUtilisation As Date
			Get
				Return _PrdDateLimite
			End Get
		End Property

		Public ReadOnly Property CodeTvaId As String
			Get
				Return _PrdCodeTvaId
			End Get
		End Property

		Public ReadOnly Property CodeTvaLibelle As String
			Get
				Return _CodeTvaLibelle
			End Get
		End Property

		Public ReadOnly Property ChampTva As Integer
			Get
				Return _PrdChampTva
			End Get
		End Property

		Public ReadOnly Property ChampTvaExonere As Integer
			Get
				Return _PrdChampTvaExonere
			End Get
		End Property

		Public ReadOnly Property CodeTypologie As String
			Get
				Return _PrdTypologieId
			End Get
		End Property

		Public ReadOnly Property TypologieLibelle As String
			Get
				Return _TypologieLibelle
			End Get
		End Property

		Public ReadOnly Property CodeStatut As String
			Get
				Return _PrdStatut
			End Get
		End Property

		Public ReadOnly Property StatutLibelle As String
			Get
				Return _StatutLibelle
			End Get
		End Property

		Public ReadOnly Property SynchroBus As Integer
			Get
				Return _PrdSynchroBus
			End Get
		End Property

		Public ReadOnly Property Theme As String
			Get
				Return _PrdTheme
			End Get
		End Property

		Public ReadOnly Property ThemeLibelle As String
			Get
				Return _ThemeLibelle
			End Get
		End Property

		Public ReadOnly Property SousTheme As String
			Get
				Return _PrdSousTheme
			End Get
		End Property

		Public ReadOnly Property SousThemeLibelle As String
			Get
				Return _SousThemeLibelle
			End Get
		End Property

		Public ReadOnly Property CodeExterne As String
			Get
				Return _PrdCodeExterne
			End Get
		End Property

		Public ReadOnly Property CompteAnalytique As String
			Get
				Return _CompteAnalytique
			End Get
		End Property

#Region "Liste des TARIFS du Produit"
		''' <summary>
		''' Lazy cache of the product's tariffs. The flag, not a null test, records whether the load
		''' has happened.
		''' </summary>
		Private _Tarifs As TarifProduitCollection
		Private _Loaded_Tarifs As Boolean

		Public ReadOnly Property Tarifs As TarifProduitCollection
			Get
				' Because the flag is set even when Load returns Nothing, a product with no
				' tariffs is not queried again on later reads.
				If _Loaded_Tarifs = False Then
					_Tarifs = TarifProduitCollection.Load(Me)
					_Loaded_Tarifs = True
				End If

				Return _Tarifs
			End Get
		End Property
#End Region
#End Region

#Region "Fonctions"
		''' <summary>
		''' A null or empty id returns Nothing without reaching the database. Otherwise one row
		''' comes from the id stored procedure.
		''' </summary>
		Private Shared Function ReadData(prdId As String) As DataRow
			If String.IsNullOrEmpty(prdId) Then Return Nothing

			Return InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(
					CommandType.StoredProcedure,
					"octave.sp_get_PRODUCT_Id",
					New Microsoft.Data.SqlClient.SqlParameter("@PrdId", prdId)
				)
		End Function

		Public Shared Function LoadPrdId(prdId As String) As Produit
			Dim dr As DataRow = ReadData(prdId)

			' Position 1 is passed because the entity comes from a single-row result.
			If dr IsNot Nothing Then Return New Produit(dr, 1) Else Return Nothing
		End Function

		Public Shared Function LoadCodeProduit(codeProduit As String) As Produit
			' Each of the remaining Load functions skips the query for a null or empty key and
			' returns Nothing when no row comes back.
			If String.IsNullOrEmpty(codeProduit) Then Return Nothing

			Dim dr = InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_PRODUCT_CodeProduit",
																																							 New Microsoft.Data.SqlClient.SqlParameter("@PrdCodeProduit", codeProduit))

			Return If(dr Is Nothing, Nothing, New Produit(dr, 1))
		End Function

		Public Shared Function LoadIdentifiantTechnique(identifiantTechnique As String) As Produit
			If String.IsNullOrEmpty(identifiantTechnique) Then Return Nothing

			Dim dr = InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_PRODUCT_IdentifiantTechnique",
																																							 New Microsoft.Data.SqlClient.SqlParameter("@PrdIdentifiantTechnique", identifiantTechnique))

			Return If(dr Is Nothing, Nothing, New Produit(dr, 1))
		End Function

		Public Shared Function LoadCodeExterne(codeExterne As String) As Produit
			If String.IsNullOrEmpty(codeExterne) Then Return Nothing

			Dim dr = InterServices.Data.InterServicesDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, "octave.sp_get_PRODUCT_CodeExterne",
																																							 New Microsoft.Data.SqlClient.SqlParameter("@PrdCodeExterne", codeExterne))

			Return If(dr Is Nothing, Nothing, New Produit(dr, 1))
		End Function
#End Region

	End Class

	''' <summary>
	''' Typed collection of products. Its constructors are private, so instances come only from
	''' NewInstance.
	''' </summary>
	<Serializable()>
	Public NotInheritable Class ProduitCollection
		Inherits BaseDataEntityCollection(Of Produit)

		Private Sub New()
			MyBase.New()
		End Sub
		Private Sub New(ByVal info As SerializationInfo,
										ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		<System.Security.SecurityCritical>
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo,
																					 ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Shadows hides the base NewInstance so callers get a ProduitCollection.
		''' </summary>
		Public Shared Shadows Function NewInstance() As ProduitCollection
			Return New ProduitCollection
		End Function

		''' <summary>
		''' Creates an empty collection and then fills it from the query result through the base
		''' InitializeCollection.
		''' </summary>
		Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of Produit)) As ProduitCollection
			Dim tmp As ProduitCollection = NewInstance()
			tmp.InitializeCollection(queryResult)
			Return tmp
		End Function
	End Class
End Namespace
