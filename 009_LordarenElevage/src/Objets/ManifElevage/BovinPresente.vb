' Models one animal entered in an event, with its pedigree, derived ages, dairy performance and a
' lazily loaded collection of alerts, stored through SQL Server stored procedures. Rows become
' objects through FillEntityFromDataRow. Saving goes through InternalSaveEntityToDatabase,
' surrounded by the Dependance hooks that persist the alerts before or after the animal itself.
' Validation first calls EvaluateAlertes, which recomputes each alert code from the current values
' and the event's participation criteria, and NettoyerPerfLaitieres, which zeroes the performance
' fields the chosen type does not use. Setters raise changing and changed notifications and
' recompute AgeMois and AgePremierVelage when the birth date, first calving date or event changes.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GallaTor.Collections.Specialized
Imports GallaTor.Data.SqlServer
Imports GallaTor.Extensions
Imports GallaTor.FastSerializer
Imports GallaTor.Objets.Core
Imports GallaTor.Reflection.CopyUtils
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.DictionarySpecialized
Imports Lordaren.Elevage.Objets.Extensions
Imports Lordaren.Elevage.Objets.References
Imports Lordaren.Extensions
Imports Microsoft.Data.SqlClient
Imports EdeData = Lordaren.Elevage.Data.EdeDataWorker

Namespace Objets.ManifElevage
	''' <summary>
	''' Serializable for the standard formatter path and for the FastSerializer overrides below. The
	''' class is sealed, so the ordered field list in the two FastSerializer methods covers all
	''' state owned by this class.
	''' </summary>
	<Serializable>
	Public NotInheritable Class BovinPresente
		Inherits BaseExposant
		Implements ICopyable(Of BovinPresente)

#Region " Attributs "

		''' <summary>
		''' Event the animal is entered in; its DateManifestation is the reference date for the age
		''' in months, the lactation and control lookups, and the calving alerts.
		''' </summary>
		Private _Evenement As Evenement
		''' <summary>
		''' Section the animal is placed in; Nothing when unplaced, saved as DBNull and shown as 0
		''' or empty strings by CodeSection, NumeroSection and LibelleSection.
		''' </summary>
		Private _Section As Section
		''' <summary>
		''' Order number within the section, sent as up to four characters on save; RetirerSection
		''' can clear it.
		''' </summary>
		Private _NumOrdre As String
		''' <summary>
		''' Category code; the setter only accepts codes known to CategorieBovinPresente, and
		''' EvaluateAlertes raises alert 20 while it is "IN".
		''' </summary>
		Private _CodeCategorie As String
		''' <summary>
		''' Current lactation rank; validation requires it to be nonzero for categories "VL" and
		''' "VT" and zero for every other category.
		''' </summary>
		Private _NumLactEnCours As Short
		''' <summary>
		''' Animal identifier made of a country code and a national number; validation rejects an
		''' empty one and every alert message formats it.
		''' </summary>
		Private _NumeroBovin As IdentifiantBovin

		''' <summary>
		''' Age in whole months at the event, derived by CalculAgeLorsEvenement and read-only from
		''' outside.
		''' </summary>
		Private _AgeMois As Integer

		''' <summary>
		''' Sex; NonDefini fails validation and makes IdentiteComplete False.
		''' </summary>
		Private _Sexe As Sexe
		Private _NumTravail As String
		''' <summary>
		''' Birth date; Date.MinValue means unknown and makes both derived ages 0.
		''' </summary>
		Private _DtNaiss As Date
		Private _Nom As String
		Private _RaceSujet As Race

		''' <summary>
		''' Mother and father identifiers are Nothing when either their country-code column or their
		''' number column is null in the loaded row.
		''' </summary>
		Private _Mere As IdentifiantBovin
		Private _NomMere As String
		Private _RaceMere As Race
		Private _Pere As IdentifiantBovin
		Private _NomPere As String
		Private _RacePere As Race
		Private _NomGrandPereMaternel As String

		''' <summary>
		''' Date.MinValue stands for an absent date in these three fields, both when loaded from
		''' null columns and in the alert tests.
		''' </summary>
		Private _DateDerniereIA As Date
		Private _DateDernierVelage As Date
		Private _DatePremierVelage As Date

		''' <summary>
		''' Age in months at first calving, derived by CalculAgePremierVelage; it is 0 when either
		''' date is unknown, which also switches off criteria tests 56 and 57.
		''' </summary>
		Private _AgePremierVelage As Integer

		''' <summary>
		''' Performance type code and its label; the label is looked up in
		''' TypePerfLaitiereDictionary and kept in step by the TypePerformanceLaitiere setter.
		''' </summary>
		Private _TypePerfLait As String
		Private _LibTypePerfLait As String
		''' <summary>
		''' Raw dairy performance values; which of them survive validation depends on the
		''' performance type, see NettoyerPerfLaitieres.
		''' </summary>
		Private _PerfLaitNumLact As Short
		Private _PerfLaitDureeLact As Short
		Private _PerfLaitProd305j As Integer
		''' <summary>
		''' Saved as decimal with precision 3 and scale 1, so the column holds values up to 99.9
		''' with one decimal place.
		''' </summary>
		Private _PerfLaitTB305j As Decimal
		Private _PerfLaitTA305j As Decimal
		''' <summary>
		''' Control date and best-control production only matter for types "MC" and "MCM"; other
		''' types have them cleared before validation.
		''' </summary>
		Private _PerfLaitDtControle As Date
		Private _PerfLaitProdMeilleurCtle As Decimal

		Private _DCRE As Date
		Private _UCRE As String
		Private _DMAJ As Date
		Private _UMAJ As String

		''' <summary>
		''' False until LoadAlertes has run; DependanceUpdateBeforeModifying uses it to skip alerts
		''' that were never loaded, and it is serialized so a deserialized copy does not load them
		''' again.
		''' </summary>
		Private _Loaded_Alertes As Boolean
		''' <summary>
		''' Alerts owned by this animal; once loaded or deserialized, its ListChanged is forwarded
		''' through HandleSubCollectionsListChanged.
		''' </summary>
		Private _Alertes As AlerteBovinPresenteCollection

#End Region 'Attributs

		''' <summary>
		''' Créer une nouvelle instance de la classe <see cref="BovinPresente"/>
		''' </summary>
		Public Sub New(evt As Evenement)
			' Values go through the property setters. CodeCategorie keeps its previous value
			' unless "IN" exists as a category, and TypePerformanceLaitiere becomes empty unless
			' "XX" is a known type. Setting Evenement last runs CalculAgeLorsEvenement, which
			' yields 0 while the birth date is still unknown.
			Me.CodeCategorie = "IN"
			Me.TypePerformanceLaitiere = "XX"
			Me.Evenement = evt
		End Sub

		''' <summary>
		''' Row-based constructor used by both Load functions with rowPosition 1; the row is handed
		''' to the base constructor.
		''' </summary>
		Private Sub New(dRow As DataRow, rowPosition As Integer)
			MyBase.New(dRow, rowPosition)
		End Sub

#Region " Serialisation / Deserialisation "

		''' <summary>
		''' Standard deserialization constructor; only the base class reads from the
		''' SerializationInfo.
		''' </summary>
		Private Sub New(info As SerializationInfo, context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		''' <summary>
		''' Adds nothing beyond the base class; the fields of this class travel through the
		''' FastSerializer overrides below.
		''' </summary>
		<System.Security.SecurityCritical>
		Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
			MyBase.GetObjectData(info, context)

		End Sub

#Region " Serialisation / Deserialisation FastSerializer "

		''' <summary>
		''' Writes this class's fields after the base class's data. InternalDeserializeOwnedData
		''' must read them back in exactly the same order with matching types, so any field added
		''' here needs the same position there. References are written as objects and may be
		''' Nothing.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
			If writer Is Nothing Then
				Throw New ArgumentNullException("writer")
			End If

			MyBase.InternalSerializeOwnedData(writer, context)

			' ReSharper disable RedundantCast

			writer.WriteObject(Me._Evenement)
			writer.WriteObject(Me._Section)
			writer.WriteOptimized(Me._NumOrdre)
			writer.WriteOptimized(Me._CodeCategorie)
			writer.WriteOptimized(Me._NumLactEnCours)

			writer.WriteObject(Me._NumeroBovin)

			writer.WriteOptimized(Me._AgeMois)
			' Sexe is written as its integer value; the reader takes it back with
			' ReadOptimizedInt32 and casts it to the enum.
			writer.WriteOptimized(CInt(Me._Sexe))
			writer.WriteOptimized(Me._NumTravail)
			writer.WriteOptimized(Me._DtNaiss)
			writer.WriteOptimized(Me._Nom)
			writer.WriteObject(Me._RaceSujet)

			writer.WriteObject(Me._Mere)
			writer.WriteOptimized(Me._NomMere)
			writer.WriteObject(Me._RaceMere)
			writer.WriteObject(Me._Pere)
			writer.WriteOptimized(Me._NomPere)
			writer.WriteObject(Me._RacePere)
			writer.WriteOptimized(Me._NomGrandPereMaternel)

			writer.WriteOptimized(Me._DateDerniereIA)
			writer.WriteOptimized(Me._DateDernierVelage)
			writer.WriteOptimized(Me._DatePremierVelage)
			writer.WriteOptimized(Me._AgePremierVelage)

			writer.WriteOptimized(Me._TypePerfLait)
			writer.WriteOptimized(Me._LibTypePerfLait)
			writer.WriteOptimized(Me._PerfLaitNumLact)
			writer.WriteOptimized(Me._PerfLaitDureeLact)
			writer.WriteOptimized(Me._PerfLaitProd305j)
			writer.WriteOptimized(Me._PerfLaitTB305j)
			writer.WriteOptimized(Me._PerfLaitTA305j)
			writer.WriteOptimized(Me._PerfLaitDtControle)
			writer.WriteOptimized(Me._PerfLaitProdMeilleurCtle)

			writer.WriteOptimized(Me._DCRE)
			writer.WriteOptimized(Me._UCRE)
			writer.WriteOptimized(Me._DMAJ)
			writer.WriteOptimized(Me._UMAJ)

			' The loaded flag is written just before the collection so the reader restores both
			' together.
			writer.Write(Me._Loaded_Alertes)
			writer.WriteObject(Me._Alertes)

			' ReSharper restore RedundantCast
		End Sub

		''' <summary>
		''' Mirror of InternalSerializeOwnedData: each read matches the write at the same position,
		''' so reordering either side shifts every later field.
		''' </summary>
		Protected Overrides Sub InternalDeserializeOwnedData(reader As SerializationReader, context As Object)
			If reader Is Nothing Then
				Throw New ArgumentNullException("reader")
			End If

			MyBase.InternalDeserializeOwnedData(reader, context)

			With reader
				Me._Evenement = DirectCast(.ReadObject(), Evenement)
				Me._Section = DirectCast(.ReadObject(), Section)
				Me._NumOrdre = .ReadOptimizedString
				Me._CodeCategorie = .ReadOptimizedString
				Me._NumLactEnCours = .ReadOptimizedInt16

				Me._NumeroBovin = DirectCast(.ReadObject(), IdentifiantBovin)

				Me._AgeMois = .ReadOptimizedInt32
				Me._Sexe = CType(.ReadOptimizedInt32, Sexe)
				Me._NumTravail = .ReadOptimizedString
				Me._DtNaiss = .ReadOptimizedDateTime
				Me._Nom = .ReadOptimizedString
				Me._RaceSujet = DirectCast(.ReadObject(), Race)

				Me._Mere = DirectCast(.ReadObject(), IdentifiantBovin)
				Me._NomMere = .ReadOptimizedString
				Me._RaceMere = DirectCast(.ReadObject(), Race)
				Me._Pere = DirectCast(.ReadObject(), IdentifiantBovin)
				Me._NomPere = .ReadOptimizedString
				Me._RacePere = DirectCast(.ReadObject(), Race)
				Me._NomGrandPereMaternel = .ReadOptimizedString

				Me._DateDerniereIA = .ReadOptimizedDateTime
				Me._DateDernierVelage = .ReadOptimizedDateTime
				Me._DatePremierVelage = .ReadOptimizedDateTime
				Me._AgePremierVelage = .ReadOptimizedInt32

				Me._TypePerfLait = .ReadOptimizedString
				Me._LibTypePerfLait = .ReadOptimizedString
				Me._PerfLaitNumLact = .ReadOptimizedInt16
				Me._PerfLaitDureeLact = .ReadOptimizedInt16
				Me._PerfLaitProd305j = .ReadOptimizedInt32
				Me._PerfLaitTB305j = .ReadOptimizedDecimal
				Me._PerfLaitTA305j = .ReadOptimizedDecimal
				Me._PerfLaitDtControle = .ReadOptimizedDateTime
				Me._PerfLaitProdMeilleurCtle = .ReadOptimizedDecimal

				Me._DCRE = .ReadOptimizedDateTime
				Me._UCRE = .ReadOptimizedString
				Me._DMAJ = .ReadOptimizedDateTime
				Me._UMAJ = .ReadOptimizedString

				Me._Loaded_Alertes = .ReadBoolean
				Me._Alertes = DirectCast(.ReadObject(), AlerteBovinPresenteCollection)
				' The handler is attached here because this collection comes from the stream, not
				' from LoadAlertes; without it alert changes would not raise the "Alertes"
				' notification. Nothing here means the alerts were never loaded, and LoadAlertes
				' will load them on first access.
				If Me._Alertes IsNot Nothing Then
					AddHandler Me._Alertes.ListChanged, AddressOf HandleSubCollectionsListChanged
				End If
			End With
		End Sub

#End Region 'Serialisation / Deserialisation FastSerializer

#End Region 'Serialisation / Deserialisation

		''' <summary>
		''' Shadows the base Copy so callers get the typed result of CopyCore.
		''' </summary>
		Public Shadows Function Copy() As BovinPresente Implements ICopyable(Of BovinPresente).Copy
			Return DirectCast(CopyCore(), BovinPresente)
		End Function

		''' <summary>
		''' Gives the base class a fresh copy of the stored row, read by the current IdBovin.
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow As DataRow
			Get
				Return BovinPresente.ReadData(Me.IdBovin)
			End Get
		End Property

#Region " Validation "

		''' <summary>
		''' Runs after the animal's own insert, when IdBovin holds the new key. Each alert that is
		''' not Unchanged is stamped with that key, because alerts created earlier took the IdBovin
		''' in place before the insert. Each is then saved in turn. The first failing save returns
		''' False before the base hook runs. Reading Alertes here loads them if needed.
		''' </summary>
		Protected Overrides Function DependanceUpdateAfterAdding() As Boolean
			'Alertes
			For Each al In Me.Alertes
				If al.DataState <> GallaTor.Objets.Core.DataState.Unchanged Then
					al.CodeBovin = Me.IdBovin
					If al.SaveToDatabase = False Then
						Return False
					End If
				End If
			Next al

			Return MyBase.DependanceUpdateAfterAdding
		End Function

		''' <summary>
		''' Alerts are saved before the animal's update only when they were loaded and hold changes;
		''' the flag test comes first, so an unloaded collection is never read from the database
		''' just to be saved.
		''' </summary>
		Protected Overrides Function DependanceUpdateBeforeModifying() As Boolean
			'Alertes
			If Me._Loaded_Alertes AndAlso Me.Alertes IsNot Nothing AndAlso Me.Alertes.IsDirty Then
				If Me.Alertes.SaveToDatabase() = False Then
					Return False
				End If
			End If

			Return MyBase.DependanceUpdateBeforeModifying
		End Function

		''' <summary>
		''' Each alert that is not Unchanged is deleted, then the collection is saved if dirty, all
		''' before the base delete of the animal. Any failure returns False and stops the chain.
		''' </summary>
		Protected Overrides Function DependanceUpdateBeforeDeleting() As Boolean
			'mise àjour de ses filles alertes
			For Each item In Me.Alertes
				If item.DataState <> GallaTor.Objets.Core.DataState.Unchanged AndAlso item.Delete() = False Then
					Return False
				End If
			Next

			If Me.Alertes IsNot Nothing AndAlso Me.Alertes.IsDirty Then
				If Me.Alertes.SaveToDatabase() = False Then
					Return False
				End If
			End If

			Return MyBase.DependanceUpdateBeforeDeleting()
		End Function

#End Region

		''' <summary>
		''' Maps a row from the ede procedures onto the fields. It writes the fields directly, so no
		''' setter checks run. Nullable columns fall back to String.Empty, 0, Date.MinValue or
		''' Nothing. AgeMois, Sexe, DtNaiss, DCRE and DMAJ are converted without a null test, so the
		''' row must supply them.
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(dRow As DataRow, rowPosition As Integer)
			If dRow Is Nothing Then
				Throw New ArgumentNullException("dRow")
			End If

			MyBase.FillEntityFromDataRow(dRow, rowPosition)

			' Key and event come first; the event is loaded from its code so that
			' CalculAgeLorsEvenement at the end has a reference date.
			Me.SetObjectDatabasePrimaryKeyValue(CType(dRow.Item("IdBovin"), Integer))
			Me._Evenement = Evenement.Load(CInt(dRow("CdEvenement")))

			' A null CdSection leaves the animal without a section.
			Me._Section = If(dRow.IsNull("CdSection") = False, Section.Load(CInt(dRow.Item("CdSection"))), Nothing)
			Me._NumOrdre = If(dRow.IsNull("NumOrdre") = False, dRow.Item("NumOrdre").ToString, String.Empty)

			Me._AgeMois = CInt(dRow.Item("AgeMois"))

			Me._CodeCategorie = dRow.Item("Categorie").ToString.Trim()

			Me._NumLactEnCours = If(dRow.IsNull("NumLactEnCours") = False, CShort(dRow.Item("NumLactEnCours")), CShort(0))

			Me._NumeroBovin = New IdentifiantBovin(dRow.Item("CpBovin").ToString(), dRow.Item("Bovin").ToString())

			Me._Sexe = CType(dRow.Item("Sexe"), Sexe)
			Me._NumTravail = dRow.Item("NumTravail").ToString.Trim
			Me._DtNaiss = CDate(dRow.Item("DtNaiss"))
			Me._Nom = If(dRow.IsNull("Nom") = False, dRow.Item("Nom").ToString.Trim, String.Empty)
			Me._RaceSujet = Race.GetRace(dRow.Item("RaceSujet").ToString)

			' A parent is built only when both its country code and its number are non-null; both
			' parts are trimmed before the identifier is created.
			Me._Mere = If((dRow.IsNull("CpMere") = False) And (dRow.IsNull("NumMere") = False), New IdentifiantBovin(dRow.Item("CpMere").ToString.Trim(), dRow.Item("NumMere").ToString.Trim()), Nothing)
			Me._NomMere = If(dRow.IsNull("NomMere") = False, dRow.Item("NomMere").ToString.Trim, String.Empty)
			' A race is looked up only when the column is neither null nor an empty string;
			' otherwise it stays Nothing, which makes GenealogieComplete False.
			Me._RaceMere = If(dRow.IsNull("RaceMere") = False AndAlso (String.IsNullOrEmpty(dRow.Item("RaceMere").ToString) = False), Race.GetRace(dRow.Item("RaceMere").ToString), Nothing)
			Me._Pere = If((dRow.IsNull("CpPere") = False) And (dRow.IsNull("NumPere") = False), New IdentifiantBovin(dRow.Item("CpPere").ToString.Trim(), dRow.Item("NumPere").ToString.Trim()), Nothing)
			Me._NomPere = If(dRow.IsNull("NomPere") = False, dRow.Item("NomPere").ToString.Trim, String.Empty)
			Me._RacePere = If(dRow.IsNull("RacePere") = False AndAlso (String.IsNullOrEmpty(dRow.Item("RacePere").ToString) = False), Race.GetRace(dRow.Item("RacePere").ToString), Nothing)
			Me._NomGrandPereMaternel = If(dRow.IsNull("NomGrandPereMaternel") = False, dRow.Item("NomGrandPereMaternel").ToString.Trim, String.Empty)

			Me._DateDerniereIA = If(dRow.IsNull("DtDerniereIA") = False, CDate(dRow.Item("DtDerniereIA")), Date.MinValue)
			Me._DateDernierVelage = If(dRow.IsNull("DtDernierVelage") = False, CDate(dRow.Item("DtDernierVelage")), Date.MinValue)

			Me._DatePremierVelage = If(dRow.IsNull("DtPremierVelage") = False, CDate(dRow.Item("DtPremierVelage")), Date.MinValue)

			Me._AgePremierVelage = If(dRow.IsNull("AgePremierVelage") = False, CInt(dRow.Item("AgePremierVelage")), 0)

			' When a type is present its label is read from TypePerfLaitiereDictionary; a null
			' column leaves both type and label empty.
			If dRow.IsNull("TypePerfLait") = False Then
				Me._TypePerfLait = dRow.Item("TypePerfLait").ToString.Trim

				Dim dic = TypePerfLaitiereDictionary.NewInstance()

				Me._LibTypePerfLait = dic(Me._TypePerfLait).LibRef
			Else
				Me._TypePerfLait = String.Empty
				Me._LibTypePerfLait = String.Empty
			End If

			Me._TypePerfLait = If(dRow.IsNull("TypePerfLait") = False, dRow.Item("TypePerfLait").ToString.Trim, String.Empty)
			Me._PerfLaitNumLact = If(dRow.IsNull("PerfLaitNumLact") = False, CShort(dRow.Item("PerfLaitNumLact")), CShort(0))
			Me._PerfLaitDureeLact = If(dRow.IsNull("PerfLaitDureeLact") = False, CShort(dRow.Item("PerfLaitDureeLact")), CShort(0))
			Me._PerfLaitProd305j = If(dRow.IsNull("PerfLaitProd305j") = False, CInt(dRow.Item("PerfLaitProd305j")), 0)
			Me._PerfLaitTB305j = If(dRow.IsNull("PerfLaitTB305j") = False, CDec(dRow.Item("PerfLaitTB305j")), CDec(0))
			Me._PerfLaitTA305j = If(dRow.IsNull("PerfLaitTA305j") = False, CDec(dRow.Item("PerfLaitTA305j")), CDec(0))
			Me._PerfLaitDtControle = If(dRow.IsNull("PerfLaitDtControle") = False, CDate(dRow.Item("PerfLaitDtControle")), Date.MinValue)
			Me._PerfLaitProdMeilleurCtle = If(dRow.IsNull("PerfLaitProdMeilleurCtle") = False, CDec(dRow.Item("PerfLaitProdMeilleurCtle")), CDec(0))

			Me._DCRE = CDate(dRow.Item("DCRE"))
			Me._UCRE = dRow.Item("UCRE").ToString
			Me._DMAJ = CDate(dRow.Item("DMAJ"))
			Me._UMAJ = dRow.Item("UMAJ").ToString

			' Alerts are not read with the row; the first access to Alertes loads them.
			Me._Loaded_Alertes = False


			' Both ages are recomputed from the loaded dates, which replaces the AgeMois column
			' value. An AgeMois or AgePremierVelage notification is raised only when the result
			' differs from the stored field.
			Me.CalculAgeLorsEvenement()
			CalculAgePremierVelage()
		End Sub

		''' <summary>
		''' Enregistrement par ede.Action_MANELV_BOVINS. @CurrentUser (UCRE/UMAJ) est l'utilisateur de
		''' l'application ; une insertion relit l'IdBovin créé.
		''' </summary>
		Protected Overrides Function InternalSaveEntityToDatabase(mode As String) As Boolean
			' @IdBovin is input/output: DBNull on insert, the current key otherwise; after a
			' successful insert its returned value becomes the key.
			Dim pIdBovin As New SqlParameter("@IdBovin", SqlDbType.Int) With {.Direction = ParameterDirection.InputOutput, .Value = If(mode = ModeInsert, DBNull.Value, FillParameter(Me.IdBovin))}
			' Every field goes to ede.Action_MANELV_BOVINS with sizes matching its columns. The ?.
			' operators pass Nothing for an absent race, parent or detainer herd. The optional
			' section is sent as DBNull explicitly. The detainer herd fields come from the base
			' class, and Sexe is sent as its enum number in one character.
			Dim ok As Boolean = Me.ProcessEntityWithUpdateResults(Me.ExecuteNonQuery(CommandType.StoredProcedure, "ede.Action_MANELV_BOVINS",
				New SqlParameter("@MODE", SqlDbType.Char, 1) With {.Value = FillParameter(mode)},
				pIdBovin,
				New SqlParameter("@CdEvenement", SqlDbType.Int) With {.Value = FillParameter(Me._Evenement.IdEvenement)},
				New SqlParameter("@CdSection", SqlDbType.Int) With {.Value = If(Me._Section Is Nothing, DBNull.Value, FillParameter(Me._Section.IdSection))},
				New SqlParameter("@NumOrdre", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me._NumOrdre)},
				New SqlParameter("@CpBovin", SqlDbType.Char, 2) With {.Value = FillParameter(Me._NumeroBovin.CodePays)},
				New SqlParameter("@Bovin", SqlDbType.VarChar, 12) With {.Value = FillParameter(Me._NumeroBovin.NumeroNational)},
				New SqlParameter("@AgeMois", SqlDbType.Int) With {.Value = FillParameter(Me._AgeMois)},
				New SqlParameter("@Categorie", SqlDbType.Char, 2) With {.Value = FillParameter(Me._CodeCategorie)},
				New SqlParameter("@NumLactEnCours", SqlDbType.SmallInt) With {.Value = FillParameter(Me._NumLactEnCours)},
				New SqlParameter("@Sexe", SqlDbType.Char, 1) With {.Value = FillParameter(CStr(CInt(Me._Sexe)))},
				New SqlParameter("@NumTravail", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me._NumTravail)},
				New SqlParameter("@DtNaiss", SqlDbType.DateTime) With {.Value = FillParameter(Me._DtNaiss)},
				New SqlParameter("@Nom", SqlDbType.VarChar, 50) With {.Value = FillParameter(Me._Nom)},
				New SqlParameter("@RaceSujet", SqlDbType.Char, 2) With {.Value = FillParameter(Me._RaceSujet?.CodeRace)},
				New SqlParameter("@CpMere", SqlDbType.Char, 2) With {.Value = FillParameter(Me._Mere?.CodePays)},
				New SqlParameter("@NumMere", SqlDbType.VarChar, 12) With {.Value = FillParameter(Me._Mere?.NumeroNational)},
				New SqlParameter("@NomMere", SqlDbType.VarChar, 50) With {.Value = FillParameter(Me._NomMere)},
				New SqlParameter("@RaceMere", SqlDbType.Char, 2) With {.Value = FillParameter(Me._RaceMere?.CodeRace)},
				New SqlParameter("@CpPere", SqlDbType.Char, 2) With {.Value = FillParameter(Me._Pere?.CodePays)},
				New SqlParameter("@NumPere", SqlDbType.VarChar, 12) With {.Value = FillParameter(Me._Pere?.NumeroNational)},
				New SqlParameter("@NomPere", SqlDbType.VarChar, 50) With {.Value = FillParameter(Me._NomPere)},
				New SqlParameter("@RacePere", SqlDbType.Char, 2) With {.Value = FillParameter(Me._RacePere?.CodeRace)},
				New SqlParameter("@NomGrandPereMaternel", SqlDbType.VarChar, 50) With {.Value = FillParameter(Me._NomGrandPereMaternel)},
				New SqlParameter("@DtDerniereIA", SqlDbType.DateTime) With {.Value = FillParameter(Me._DateDerniereIA)},
				New SqlParameter("@DtDernierVelage", SqlDbType.DateTime) With {.Value = FillParameter(Me._DateDernierVelage)},
				New SqlParameter("@DtPremierVelage", SqlDbType.DateTime) With {.Value = FillParameter(Me._DatePremierVelage)},
				New SqlParameter("@CpChepDet", SqlDbType.Char, 2) With {.Value = FillParameter(Me.NumeroCheptelDetenteur?.CodePays)},
				New SqlParameter("@NumChepDet", SqlDbType.Char, 8) With {.Value = FillParameter(Me.NumeroCheptelDetenteur?.NumeroSansEntete)},
				New SqlParameter("@NomChepDet", SqlDbType.VarChar, 60) With {.Value = FillParameter(Me.NomCheptelDetenteur)},
				New SqlParameter("@Adr1ChepDet", SqlDbType.VarChar, 60) With {.Value = FillParameter(Me.Adr1CheptelDetenteur)},
				New SqlParameter("@Adr2ChepDet", SqlDbType.VarChar, 60) With {.Value = FillParameter(Me.Adr2CheptelDetenteur)},
				New SqlParameter("@CPostChepDet", SqlDbType.Char, 5) With {.Value = FillParameter(Me.CodePostalCheptelDetenteur)},
				New SqlParameter("@VilleChepDet", SqlDbType.VarChar, 60) With {.Value = FillParameter(Me.VilleCheptelDetenteur)},
				New SqlParameter("@TypePerfLait", SqlDbType.VarChar, 4) With {.Value = FillParameter(Me._TypePerfLait)},
				New SqlParameter("@PerfLaitNumLact", SqlDbType.SmallInt) With {.Value = FillParameter(Me._PerfLaitNumLact)},
				New SqlParameter("@PerfLaitDureeLact", SqlDbType.SmallInt) With {.Value = FillParameter(Me._PerfLaitDureeLact)},
				New SqlParameter("@PerfLaitProd305j", SqlDbType.Int) With {.Value = FillParameter(Me._PerfLaitProd305j)},
				New SqlParameter("@PerfLaitTB305j", SqlDbType.Decimal) With {.Precision = 3, .Scale = 1, .Value = FillParameter(Me._PerfLaitTB305j)},
				New SqlParameter("@PerfLaitTA305j", SqlDbType.Decimal) With {.Precision = 3, .Scale = 1, .Value = FillParameter(Me._PerfLaitTA305j)},
				New SqlParameter("@PerfLaitDtControle", SqlDbType.DateTime) With {.Value = FillParameter(Me._PerfLaitDtControle)},
				New SqlParameter("@CurrentUser", SqlDbType.VarChar, 10) With {.Value = FillParameter(CurrentUser?.NomUtilisateur)},
				New SqlParameter("@PerfLaitProdMeilleurCtle", SqlDbType.Decimal) With {.Precision = 3, .Scale = 1, .Value = FillParameter(Me._PerfLaitProdMeilleurCtle)},
				New SqlParameter("@AgePremierVelage", SqlDbType.Int) With {.Value = FillParameter(Me._AgePremierVelage)}))
			' The new key is read back only after a successful insert; an update keeps the key it
			' already had.
			If ok AndAlso mode = ModeInsert Then Me.SetObjectDatabasePrimaryKeyValue(CInt(pIdBovin.Value))
			Return ok
		End Function

		''' <summary>
		''' EvaluateAlertes and NettoyerPerfLaitieres run before any check, so alerts are refreshed
		''' and unused performance fields zeroed even when validation then fails. Checks run in
		''' order and stop at the first failure, which shows a message and sets Validated to False.
		''' The base validation runs only when every check passes.
		''' </summary>
		Protected Overrides Sub OnValidating(e As ValidatingEventArgs)
			If e Is Nothing Then
				Throw New ArgumentNullException("e")
			End If

			Me.EvaluateAlertes()
			Me.NettoyerPerfLaitieres()

			If Me._NumeroBovin.IsEmpty Then
				UserMessage.MessageCritical(Me.WarnTitleSaisieIncomplete, "Le numéro national du bovin est obligatoire.")
				e.Validated = False
				Return

			ElseIf String.IsNullOrEmpty(Me._CodeCategorie) Then
				UserMessage.MessageCritical(Me.WarnTitleSaisieIncomplete, "La catégorie du bovin est obligatoire.")
				e.Validated = False
				Return

			ElseIf (Me._CodeCategorie = "VL") Or (Me._CodeCategorie = "VT") Then
				' For "VL" and "VT" a lactation rank is required; any other non-empty category
				' must have rank 0, so category "GL" with rank 2 is rejected below.
				If (Me._NumLactEnCours = 0) Then
					UserMessage.MessageCritical(Me.WarnTitleSaisieIncomplete, "Le rang de lactation en cours doit être renseigné pour les catégories 'Vache laitière' et 'Vache tarie'.")
					e.Validated = False
					Return
				End If
			Else
				If Me._NumLactEnCours <> 0 Then
					UserMessage.MessageCritical(Me.WarnTitleSaisieNonValide, "Seules les catégories 'Vache laitière' et 'Vache tarie' peuvent avoir un numéro de lactaction en cours.")
					e.Validated = False
					Return
				End If
			End If

			' Second chain of checks, reached only when the identifier, category and rank checks
			' passed.
			If Me._Sexe = Sexe.NonDefini Then
				UserMessage.MessageCritical(Me.WarnTitleSaisieIncomplete, "Le sexe du bovin est obligatoire.")
				e.Validated = False

			ElseIf String.IsNullOrEmpty(Me._NumTravail) Then
				UserMessage.MessageCritical(Me.WarnTitleSaisieIncomplete, "Le numéro de travail du bovin est obligatoire.")
				e.Validated = False

			ElseIf Me._DtNaiss = Date.MinValue Then
				UserMessage.MessageCritical(Me.WarnTitleSaisieIncomplete, "La date de naissance du bovin est obligatoire.")
				e.Validated = False

			ElseIf Me._RaceSujet Is Nothing Then
				UserMessage.MessageCritical(Me.WarnTitleSaisieIncomplete, "La race <sujet> du bovin est obligatoire.")
				e.Validated = False

			ElseIf (Me._PerfLaitDureeLact <> 0) And (Me._PerfLaitDureeLact > 305) Then
				' A duration of 0 passes, 305 passes and 306 is rejected.
				UserMessage.MessageCritical(Me.WarnTitleSaisieNonValide, "La durée de la lactation ne doit pas dépasser 305 jours.")
				e.Validated = False
			Else
				MyBase.OnValidating(e)
			End If
		End Sub

		''' <summary>
		''' Identity shown to users: the formatted animal number when one is set, otherwise the
		''' numeric key as an invariant string.
		''' </summary>
		Public Overrides ReadOnly Property IdentiteEntiteMetier As String
			Get
				If (Me.NumeroBovin Is Nothing) = False Then
					Return Me.NumeroBovinComplet
				Else
					Return Me.IdBovin.ToNumberInvariantString
				End If
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier As String
			Get
				Return "Bovin"
			End Get
		End Property

		Public ReadOnly Property IdBovin As Integer
			Get
				Return CInt(Me.DatabasePrimaryKeyValue)
			End Get
		End Property

		''' <summary>
		''' Changing the event recomputes AgeMois, since the age is measured at the event date.
		''' </summary>
		Public Property Evenement() As Evenement
			Get
				Return Me._Evenement
			End Get
			Set(value As Evenement)
				If Object.Equals(Me._Evenement, value) = False Then
					Me.OnPropertyChanging("Evenement")
					Me._Evenement = value
					Me.OnPropertyChanged("Evenement")

					Me.CalculAgeLorsEvenement()

				End If
			End Set
		End Property

		''' <summary>
		''' 0 and empty strings stand for "no section" in these three read-only views.
		''' </summary>
		Public ReadOnly Property CodeSection As Integer
			Get
				Return If(Me._Section IsNot Nothing, Me._Section.IdSection, 0)
			End Get
		End Property

		<SortType(SortType.Number)>
		Public ReadOnly Property NumeroSection As String
			Get
				Return If(Me._Section IsNot Nothing, Me._Section.NumOrdre.ToNumberInvariantString, String.Empty)
			End Get
		End Property

		Public ReadOnly Property LibelleSection As String
			Get
				Return If(Me._Section IsNot Nothing, Me._Section.Description, String.Empty)
			End Get
		End Property

		<SortType(SortType.Number)>
		Public Property NumeroOrdre As String
			Get
				Return Me._NumOrdre
			End Get
			Set(value As String)
				If Object.Equals(Me._NumOrdre, value) = False Then
					Me.OnPropertyChanging("NumeroOrdre")
					Me._NumOrdre = value
					Me.OnPropertyChanged("NumeroOrdre")
				End If
			End Set
		End Property

		''' <summary>
		''' Values unknown to CategorieBovinPresente are ignored without notice and the current code
		''' is kept; the dependent category views are notified together with the code.
		''' </summary>
		Public Property CodeCategorie As String
			Get
				Return Me._CodeCategorie
			End Get
			Set(value As String)
				If (CategorieBovinPresente.CategorieExists(value) AndAlso Object.Equals(Me._CodeCategorie, value) = False) Then
					Me.OnPropertyChanging("CodeCategorie", "Categorie", "LibelleCategorie", "CategorieComplet", "LibelleCategorieComplet")
					Me._CodeCategorie = value
					Me.OnPropertyChanged("CodeCategorie", "Categorie", "LibelleCategorie", "CategorieComplet", "LibelleCategorieComplet")
				End If
			End Set
		End Property

		Public ReadOnly Property Categorie As CategorieBovinPresente
			Get
				Return CategorieBovinPresente.GetCategorie(Me._CodeCategorie)
			End Get
		End Property

		Public ReadOnly Property LibelleCategorie As String
			Get
				Dim oCateg = Me.Categorie

				If oCateg IsNot Nothing Then
					Return oCateg.Libelle
				Else
					Return String.Empty
				End If
			End Get
		End Property

		''' <summary>
		''' Code followed by the current lactation rank when there is one: "VL" with rank 3 gives
		''' "VL 3", and rank 0 gives "VL".
		''' </summary>
		Public ReadOnly Property CodeCategorieComplet As String
			Get
				If Me.NumeroLactationEnCours = 0 Then
					Return Me.CodeCategorie
				Else
					Return "{0} {1}".ToFormatInvariant(Me.CodeCategorie, Me.NumeroLactationEnCours)
				End If
			End Get
		End Property

		''' <summary>
		''' With rank 0 it gives the category label; otherwise it formats the code with the rank in
		''' the same way as CodeCategorieComplet.
		''' </summary>
		Public ReadOnly Property LibelleCategorieComplet As String
			Get
				If Me.NumeroLactationEnCours = 0 Then
					Return Me.LibelleCategorie
				Else
					Return "{0} {1}".ToFormatInvariant(Me.CodeCategorie, Me.NumeroLactationEnCours)
				End If
			End Get
		End Property

		Public Property NumeroLactationEnCours() As Short
			Get
				Return Me._NumLactEnCours
			End Get
			Set(value As Short)
				If Object.Equals(Me._NumLactEnCours, value) = False Then
					Me.OnPropertyChanging("NumeroLactationEnCours")
					Me._NumLactEnCours = value
					Me.OnPropertyChanged("NumeroLactationEnCours")
				End If
			End Set
		End Property

		''' <summary>
		''' NumeroBovinComplet is notified along with the identifier, since it is built from it.
		''' </summary>
		Public Property NumeroBovin() As IdentifiantBovin
			Get
				Return Me._NumeroBovin
			End Get
			Set(value As IdentifiantBovin)
				If Object.Equals(Me._NumeroBovin, value) = False Then
					Me.OnPropertyChanging("NumeroBovin", "NumeroBovinComplet")
					Me._NumeroBovin = value
					Me.OnPropertyChanged("NumeroBovin", "NumeroBovinComplet")
				End If
			End Set
		End Property

		Public ReadOnly Property NumeroBovinComplet() As String
			Get
				If Me._NumeroBovin Is Nothing = False Then
					Return Me._NumeroBovin.ToString
				Else
					Return String.Empty
				End If
			End Get
		End Property

		Public Property Sexe() As Sexe
			Get
				Return Me._Sexe
			End Get
			Set(value As Sexe)
				If Object.Equals(Me._Sexe, value) = False Then
					Me.OnPropertyChanging("Sexe", "SexeLibelleCourt")
					Me._Sexe = value
					Me.OnPropertyChanged("Sexe", "SexeLibelleCourt")
				End If
			End Set
		End Property

		''' <summary>
		''' Single-letter form of Sexe: "F", "M", or empty for NonDefini and any other value.
		''' </summary>
		Public ReadOnly Property SexeLibelleCourt() As String
			Get
				Select Case Me._Sexe
					Case Belterex.Sexe.femelle
						Return "F"
					Case Belterex.Sexe.male
						Return "M"
					Case Belterex.Sexe.NonDefini
						Return String.Empty
					Case Else
						Return String.Empty
				End Select
			End Get
		End Property

		Public Property NumeroTravail() As String
			Get
				Return Me._NumTravail
			End Get
			Set(value As String)
				If Object.Equals(Me._NumTravail, value) = False Then
					Me.OnPropertyChanging("NumeroTravail")
					Me._NumTravail = value
					Me.OnPropertyChanged("NumeroTravail")
				End If
			End Set
		End Property

		''' <summary>
		''' The getter maps SqlDateTime.MinValue, the smallest date SQL Server's datetime holds, to
		''' Date.MinValue, so either value reads as unknown. The setter stores the raw value and
		''' recomputes both derived ages inside one changing and changed pair that names all three
		''' properties.
		''' </summary>
		Public Property DateNaissance() As Date
			Get
				Return If(Me._DtNaiss <> SqlTypes.SqlDateTime.MinValue.Value, Me._DtNaiss, Date.MinValue)
			End Get
			Set(value As Date)
				If Object.Equals(Me._DtNaiss, value) = False Then
					Me.OnPropertyChanging("DateNaissance", "AgeMois", "AgePremierVelage")

					Me._DtNaiss = value
					Me.CalculAgeLorsEvenement()
					Me.CalculAgePremierVelage()

					Me.OnPropertyChanged("DateNaissance", "AgeMois", "AgePremierVelage")
				End If
			End Set
		End Property

		Public Property NomBovin() As String
			Get
				Return Me._Nom
			End Get
			Set(value As String)
				If Object.Equals(Me._Nom, value) = False Then
					Me.OnPropertyChanging("NomBovin")
					Me._Nom = value
					Me.OnPropertyChanged("NomBovin")
				End If
			End Set
		End Property

		Public Property RaceSujet() As Race
			Get
				Return Me._RaceSujet
			End Get
			Set(value As Race)
				If Object.Equals(Me._RaceSujet, value) = False Then
					Me.OnPropertyChanging("RaceSujet", "CodeRaceSujet")
					Me._RaceSujet = value
					Me.OnPropertyChanged("RaceSujet", "CodeRaceSujet")
				End If
			End Set
		End Property

		''' <summary>
		''' A code unknown to Race sets the race to Nothing instead of keeping the old one; the
		''' comparison uses the current code, with empty meaning no race.
		''' </summary>
		Public Property CodeRaceSujet() As String
			Get
				Return If(Me._RaceSujet Is Nothing, String.Empty, Me._RaceSujet.CodeRace)
			End Get
			Set(value As String)
				If Object.Equals(If(Me._RaceSujet Is Nothing, String.Empty, Me._RaceSujet.CodeRace), value) = False Then
					Me.OnPropertyChanging("CodeRaceSujet", "RaceSujet")
					Me._RaceSujet = If(Race.RaceExists(value), Race.GetRace(value), Nothing)
					Me.OnPropertyChanged("CodeRaceSujet", "RaceSujet")
				End If
			End Set
		End Property

		Public Property NumeroMere() As IdentifiantBovin
			Get
				Return Me._Mere
			End Get
			Set(value As IdentifiantBovin)
				If Object.Equals(Me._Mere, value) = False Then
					Me.OnPropertyChanging("NumeroMere", "NumeroMereComplet")
					Me._Mere = value
					Me.OnPropertyChanged("NumeroMere", "NumeroMereComplet")
				End If
			End Set
		End Property

		Public ReadOnly Property NumeroMereComplet As String
			Get
				If Me._Mere Is Nothing = False Then
					Return Me._Mere.ToString()
				Else
					Return String.Empty
				End If
			End Get
		End Property

		Public Property NomMere() As String
			Get
				Return Me._NomMere
			End Get
			Set(value As String)
				If Object.Equals(Me._NomMere, value) = False Then
					Me.OnPropertyChanging("NomMere")
					Me._NomMere = value
					Me.OnPropertyChanged("NomMere")
				End If
			End Set
		End Property

		Public Property RaceMere() As Race
			Get
				Return Me._RaceMere
			End Get
			Set(value As Race)
				If Object.Equals(Me._RaceMere, value) = False Then
					Me.OnPropertyChanging("RaceMere", "CodeRaceMere")
					Me._RaceMere = value
					Me.OnPropertyChanged("RaceMere", "CodeRaceMere")
				End If
			End Set
		End Property

		''' <summary>
		''' Same rules as CodeRaceSujet, applied to the mother's race.
		''' </summary>
		Public Property CodeRaceMere() As String
			Get
				Return If(Me._RaceMere Is Nothing, String.Empty, Me._RaceMere.CodeRace)
			End Get
			Set(value As String)
				If Object.Equals(If(Me._RaceMere Is Nothing, String.Empty, Me._RaceMere.CodeRace), value) = False Then
					Me.OnPropertyChanging("CodeRaceMere", "RaceMere")
					Me._RaceMere = If(Race.RaceExists(value), Race.GetRace(value), Nothing)
					Me.OnPropertyChanged("CodeRaceMere", "RaceMere")
				End If
			End Set
		End Property

		Public Property NumeroPere() As IdentifiantBovin
			Get
				Return Me._Pere
			End Get
			Set(value As IdentifiantBovin)
				If Object.Equals(Me._Pere, value) = False Then
					Me.OnPropertyChanging("NumeroPere", "NumeroPereComplet")
					Me._Pere = value
					Me.OnPropertyChanged("NumeroPere", "NumeroPereComplet")
				End If
			End Set
		End Property

		Public ReadOnly Property NumeroPereComplet As String
			Get
				If Me._Pere Is Nothing = False Then
					Return Me._Pere.ToString()
				Else
					Return String.Empty
				End If
			End Get
		End Property

		Public Property NomPere() As String
			Get
				Return Me._NomPere
			End Get
			Set(value As String)
				If Object.Equals(Me._NomPere, value) = False Then
					Me.OnPropertyChanging("NomPere")
					Me._NomPere = value
					Me.OnPropertyChanged("NomPere")
				End If
			End Set
		End Property

		Public Property RacePere() As Race
			Get
				Return Me._RacePere
			End Get
			Set(value As Race)
				If Object.Equals(Me._RacePere, value) = False Then
					Me.OnPropertyChanging("RacePere", "CodeRacePere")
					Me._RacePere = value
					Me.OnPropertyChanged("RacePere", "CodeRacePere")
				End If
			End Set
		End Property

		''' <summary>
		''' Same rules as CodeRaceSujet, applied to the father's race.
		''' </summary>
		Public Property CodeRacePere() As String
			Get
				Return If(Me._RacePere Is Nothing, String.Empty, Me._RacePere.CodeRace)
			End Get
			Set(value As String)
				If Object.Equals(If(Me._RacePere Is Nothing, String.Empty, Me._RacePere.CodeRace), value) = False Then
					Me.OnPropertyChanging("CodeRacePere", "RacePere")
					Me._RacePere = If(Race.RaceExists(value), Race.GetRace(value), Nothing)
					Me.OnPropertyChanged("CodeRacePere", "RacePere")
				End If
			End Set
		End Property

		Public Property NomGrandPereMaternel() As String
			Get
				Return Me._NomGrandPereMaternel
			End Get
			Set(value As String)
				If Object.Equals(Me._NomGrandPereMaternel, value) = False Then
					Me.OnPropertyChanging("NomGrandPereMaternel")
					Me._NomGrandPereMaternel = value
					Me.OnPropertyChanged("NomGrandPereMaternel")
				End If
			End Set
		End Property

		Public Property DateDerniereIA() As Date
			Get
				Return Me._DateDerniereIA
			End Get
			Set(value As Date)
				If Object.Equals(Me._DateDerniereIA, value) = False Then
					Me.OnPropertyChanging("DateDerniereIA")
					Me._DateDerniereIA = value
					Me.OnPropertyChanged("DateDerniereIA")
				End If
			End Set
		End Property

		Public Property DateDernierVelage() As Date
			Get
				Return Me._DateDernierVelage
			End Get
			Set(value As Date)
				If Object.Equals(Me._DateDernierVelage, value) = False Then
					Me.OnPropertyChanging("DateDernierVelage")
					Me._DateDernierVelage = value
					Me.OnPropertyChanged("DateDernierVelage")
				End If
			End Set
		End Property

		''' <summary>
		''' Recomputes AgePremierVelage, which also depends on the birth date.
		''' </summary>
		Public Property DatePremierVelage() As Date
			Get
				Return Me._DatePremierVelage
			End Get
			Set(value As Date)
				If Object.Equals(Me._DatePremierVelage, value) = False Then
					Me.OnPropertyChanging("DatePremierVelage", "AgePremierVelage")
					Me._DatePremierVelage = value
					Me.CalculAgePremierVelage()
					Me.OnPropertyChanged("DatePremierVelage", "AgePremierVelage")
				End If
			End Set
		End Property

		''' <summary>
		''' Derived ages have no setter; they change only through the birth date, the first calving
		''' date or the event.
		''' </summary>
		Public ReadOnly Property AgeMois As Integer
			Get
				Return Me._AgeMois
			End Get
		End Property

		Public ReadOnly Property AgePremierVelage As Integer
			Get
				Return Me._AgePremierVelage
			End Get
		End Property


		''' <summary>
		''' Indique si l'identité complète du bovin a été récupérée auprès d'IPG.
		''' </summary>
		Public ReadOnly Property IdentiteComplete As Boolean
			Get
				' Reads DateNaissance rather than the field, so a stored SQL minimum date also
				' counts as missing.
				If Me.DateNaissance = Date.MinValue Then
					Return False

				ElseIf Me.Sexe = Sexe.NonDefini Then
					Return False

				ElseIf String.IsNullOrEmpty(Me.NumeroTravail) Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' Indique si la généalogie du bovin a été récupérée auprès d'IPG.
		''' </summary>
		Public ReadOnly Property GenealogieComplete As Boolean
			Get
				' All three races must be known, both parents need valid identifiers and names,
				' and the maternal grandsire name must be present; the first missing item returns
				' False.
				If Me.RacePere Is Nothing Or Me.RaceMere Is Nothing Or Me.RaceSujet Is Nothing Then
					Return False

				ElseIf Me.NumeroMere Is Nothing OrElse (Me.NumeroMere.IsValid = False) Then
					Return False

				ElseIf String.IsNullOrEmpty(NomMere) Then
					Return False

				ElseIf Me.NumeroPere Is Nothing OrElse (Me.NumeroPere.IsValid = False) Then
					Return False

				ElseIf String.IsNullOrEmpty(Me.NomPere) Then
					Return False

				ElseIf String.IsNullOrEmpty(Me.NomGrandPereMaternel) Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' A value that is empty or absent from TypePerfLaitiereDictionary is stored as
		''' String.Empty with an empty label, so after this setter the field holds a known code or
		''' nothing. The dictionary is fetched on each change.
		''' </summary>
		Public Property TypePerformanceLaitiere As String
			Get
				Return Me._TypePerfLait
			End Get
			Set(value As String)
				If Object.Equals(Me._TypePerfLait, value) = False Then
					Me.OnPropertyChanging("TypePerformanceLaitiere", "LibelleTypePerformanceLaitiere", "LibelleCourtTypePerformanceLaitiere")

					Dim dic = TypePerfLaitiereDictionary.NewInstance()

					Me._TypePerfLait = value

					If String.IsNullOrEmpty(Me._TypePerfLait) = False AndAlso dic.ContainsKey(Me._TypePerfLait) Then
						Me._LibTypePerfLait = dic(Me._TypePerfLait).LibRef
					Else
						Me._TypePerfLait = String.Empty
						Me._LibTypePerfLait = String.Empty
					End If

					Me.OnPropertyChanged("TypePerformanceLaitiere", "LibelleTypePerformanceLaitiere", "LibelleCourtTypePerformanceLaitiere")
				End If
			End Set
		End Property

		Public ReadOnly Property LibelleTypePerformanceLaitiere As String
			Get
				Return Me._LibTypePerfLait
			End Get
		End Property

		''' <summary>
		''' Short label by type: "MCM" gives "MMC"; "MLM" with lactation 2 gives "M2"; "FV" and "MC"
		''' are shown as they are; "ML" gives the bare number, "3" for lactation 3 or empty for 0;
		''' any other type gives empty.
		''' </summary>
		Public ReadOnly Property LibelleCourtTypePerformanceLaitiere As String
			Get
				Select Case Me.TypePerformanceLaitiere
					Case "MCM"
						Return "MMC"

					Case "MLM"
						Return "M{0}".ToFormatInvariant(Me.PerfLaitNumeroLactation)

					Case "FV", "MC"
						Return Me.TypePerformanceLaitiere

					Case "ML"
						If Me.PerfLaitNumeroLactation > 0 Then
							Return "{0}".ToFormatInvariant(Me.PerfLaitNumeroLactation)
						Else
							Return String.Empty
						End If

					Case Else
						Return String.Empty
				End Select
			End Get
		End Property

		Public Property PerfLaitNumeroLactation As Short
			Get
				Return Me._PerfLaitNumLact
			End Get
			Set(value As Short)
				If Object.Equals(Me._PerfLaitNumLact, value) = False Then
					Me.OnPropertyChanging("PerfLaitNumeroLactation")
					Me._PerfLaitNumLact = value
					Me.OnPropertyChanged("PerfLaitNumeroLactation")
				End If
			End Set
		End Property

		Public Property PerfLaitDureeLactation As Short
			Get
				Return Me._PerfLaitDureeLact
			End Get
			Set(value As Short)
				If Object.Equals(Me._PerfLaitDureeLact, value) = False Then
					Me.OnPropertyChanging("PerfLaitDureeLactation")
					Me._PerfLaitDureeLact = value
					Me.OnPropertyChanged("PerfLaitDureeLactation")
				End If
			End Set
		End Property

		Public Property PerfLaitProduction305Jours As Integer
			Get
				Return Me._PerfLaitProd305j
			End Get
			Set(value As Integer)
				If Object.Equals(Me._PerfLaitProd305j, value) = False Then
					Me.OnPropertyChanging("PerfLaitProduction305Jours")
					Me._PerfLaitProd305j = value
					Me.OnPropertyChanged("PerfLaitProduction305Jours")
				End If
			End Set
		End Property

		Public Property PerfLaitTB305Jours As Decimal
			Get
				Return Me._PerfLaitTB305j
			End Get
			Set(value As Decimal)
				If Object.Equals(Me._PerfLaitTB305j, value) = False Then
					Me.OnPropertyChanging("PerfLaitTB305Jours")
					Me._PerfLaitTB305j = value
					Me.OnPropertyChanged("PerfLaitTB305Jours")
				End If
			End Set
		End Property

		Public Property PerfLaitTA305Jours As Decimal
			Get
				Return Me._PerfLaitTA305j
			End Get
			Set(value As Decimal)
				If Object.Equals(Me._PerfLaitTA305j, value) = False Then
					Me.OnPropertyChanging("PerfLaitTA305Jours")
					Me._PerfLaitTA305j = value
					Me.OnPropertyChanged("PerfLaitTA305Jours")
				End If
			End Set
		End Property

		Public Property PerfLaitDateControle As Date
			Get
				Return Me._PerfLaitDtControle
			End Get
			Set(value As Date)
				If Object.Equals(Me._PerfLaitDtControle, value) = False Then
					Me.OnPropertyChanging("PerfLaitDateControle")
					Me._PerfLaitDtControle = value
					Me.OnPropertyChanged("PerfLaitDateControle")
				End If
			End Set
		End Property

		Public Property PerfLaitProdMeilleurControle As Decimal
			Get
				Return Me._PerfLaitProdMeilleurCtle
			End Get
			Set(value As Decimal)
				If Object.Equals(Me._PerfLaitProdMeilleurCtle, value) = False Then
					Me.OnPropertyChanging("PerfLaitProdMeilleurControle")
					Me._PerfLaitProdMeilleurCtle = value
					Me.OnPropertyChanged("PerfLaitProdMeilleurControle")
				End If
			End Set
		End Property

		''' <summary>
		''' Complete only for lactation number exactly 1 with a control date and a nonzero
		''' production; it drives alerts 30 and 31 for types "MC" and "MCM".
		''' </summary>
		Public ReadOnly Property MeilleurControleComplet As Boolean
			Get
				If Me.PerfLaitNumeroLactation <> 1 Then
					Return False

				ElseIf Me.PerfLaitDateControle = Date.MinValue Then
					Return False

				ElseIf Me.PerfLaitProdMeilleurControle = 0 Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' Complete when lactation number, duration, 305-day production, TB and TA are all nonzero;
		''' it drives alerts 32 and 33 for types "ML" and "MLM".
		''' </summary>
		Public ReadOnly Property MeilleureLactationComplet As Boolean
			Get
				If Me.PerfLaitNumeroLactation = 0 Then
					Return False

				ElseIf Me.PerfLaitDureeLactation = 0 Then
					Return False

				ElseIf Me.PerfLaitProduction305Jours = 0 Then
					Return False

				ElseIf Me.PerfLaitTB305Jours = 0 Then
					Return False

				ElseIf Me.PerfLaitTA305Jours = 0 Then
					Return False
				Else
					Return True
				End If
			End Get
		End Property

		''' <summary>
		''' Loads the current lactation on every read. True only when both a lactation and a last
		''' calving date exist and their calving dates differ; it drives alert 34.
		''' </summary>
		Friend ReadOnly Property LactEnCoursModifieeParDernierVelage() As Boolean
			Get
				Dim oLact = Me.GetLactationEnCours()

				If oLact Is Nothing Then
					Return False

				ElseIf Me.DateDernierVelage = Date.MinValue Then
					Return False

				ElseIf oLact.DateVelage <> Me.DateDernierVelage Then
					Return True
				Else
					Return False
				End If
			End Get
		End Property


		''' <summary>
		''' Audit values exactly as read from the row.
		''' </summary>
		Public ReadOnly Property DateCreation As Date
			Get
				Return Me._DCRE
			End Get
		End Property

		Public ReadOnly Property UserCreation As String
			Get
				Return Me._UCRE
			End Get
		End Property

		Public ReadOnly Property DateMaj As Date
			Get
				Return Me._DMAJ
			End Get
		End Property

		Public ReadOnly Property UserMaj As String
			Get
				Return Me._UMAJ
			End Get
		End Property


#Region " Propriétés alertes "

		''' <summary>
		''' Reading the count loads the alerts on first use.
		''' </summary>
		Public ReadOnly Property NombreAlertes As Integer
			Get
				Return Me.Alertes.Count
			End Get
		End Property

		Public ReadOnly Property HasAlertes As Boolean
			Get
				Return Me.NombreAlertes > 0
			End Get
		End Property

		''' <summary>
		''' Lazy accessor: the first read loads the alerts from the database, and later reads return
		''' the same collection.
		''' </summary>
		Public ReadOnly Property Alertes As AlerteBovinPresenteCollection
			Get
				Me.LoadAlertes()
				Return Me._Alertes
			End Get
		End Property

		Public ReadOnly Property NombreAlertesActives As Integer
			Get
				Return Me.AlertesActives.Count
			End Get
		End Property

		Public ReadOnly Property HasAlertesActives As Boolean
			Get
				Return Me.NombreAlertesActives > 0
			End Get
		End Property

		''' <summary>
		''' Builds a new collection on every read, holding the alerts whose EstLevee is False. The
		''' handler is removed before the query and added back afterwards, so it stays attached
		''' once.
		''' </summary>
		Public ReadOnly Property AlertesActives As AlerteBovinPresenteCollection
			Get
				Me.LoadAlertes()
				RemoveHandler Me._Alertes.ListChanged, AddressOf HandleSubCollectionsListChanged

				Dim oAlertes = AlerteBovinPresenteCollection.NewInstance(From a In Me._Alertes Where (a.EstLevee = False))
				AddHandler Me._Alertes.ListChanged, AddressOf HandleSubCollectionsListChanged

				Return oAlertes
			End Get
		End Property

		''' <summary>
		''' Renvoie l'icone en fonction de la présence/absence d'alertes.
		''' </summary>
		<SortType(SortType.Number, "NombreAlertes")>
		Public ReadOnly Property AlerteIcon As Icon
			Get
				' The icon depends on active alerts only, so an animal whose alerts are all lifted
				' shows the empty icon.
				Return If(Me.HasAlertesActives, My.Resources.DangerJaune, My.Resources.IconeVide)
			End Get
		End Property

#End Region 'Propriétés alertes

#Region " Méthodes "

#Region " Evaluation de la conformité participante "

		''' <summary>
		''' An animal fits a section when its age, category and sex all fit; a Nothing section never
		''' fits.
		''' </summary>
		Public Function EstValideSection(sect As Section) As Boolean
			If sect Is Nothing Then
				Return False

			ElseIf Me.EstValideSectionAge(sect) = False Then
				Return False

			ElseIf Me.EstValideSectionCategorie(sect) = False Then
				Return False

			ElseIf Me.EstValideSectionSexe(sect) = False Then
				Return False
			End If

			Return True
		End Function

		''' <summary>
		''' A bound of 0 means no bound. For example, a section with minimum 12 and maximum 0
		''' accepts an animal of 30 months and rejects one of 11.
		''' </summary>
		Public Function EstValideSectionAge(sect As Section) As Boolean
			If sect Is Nothing Then
				Return False

			ElseIf (sect.AgeMinimum <> 0) AndAlso (Me.AgeMois < sect.AgeMinimum) Then
				Return False

			ElseIf (sect.AgeMaximum <> 0) AndAlso (Me.AgeMois > sect.AgeMaximum) Then
				Return False
			End If

			Return True
		End Function

		''' <summary>
		''' The category must match unless the section accepts all categories. The lactation bounds
		''' apply only when the animal has a current rank; rank 0 passes them, and a bound of 0 is
		''' ignored.
		''' </summary>
		Public Function EstValideSectionCategorie(sect As Section) As Boolean
			If sect Is Nothing Then
				Return False
			End If

			If sect.Categorie.EstToutesCategories = False AndAlso Me.CodeCategorie <> sect.CodeCategorie Then
				Return False

			ElseIf Me.NumeroLactationEnCours = 0 Then
				'RAS
			ElseIf (sect.NumeroLactationMinimum <> 0) AndAlso (Me.NumeroLactationEnCours < sect.NumeroLactationMinimum) Then
				Return False

			ElseIf (sect.NumeroLactationMaximum <> 0) AndAlso (Me.NumeroLactationEnCours > sect.NumeroLactationMaximum) Then
				Return False
			End If

			Return True
		End Function

		''' <summary>
		''' A section whose sex is NonDefini accepts either sex.
		''' </summary>
		Public Function EstValideSectionSexe(sect As Section) As Boolean
			If sect Is Nothing Then
				Return False

			ElseIf (sect.Sexe <> Sexe.NonDefini) AndAlso (Me.Sexe <> sect.Sexe) Then
				Return False
			End If

			Return True
		End Function

#End Region 'Evaluation de la conformité participante

#Region " Gestion des alertes "

		''' <summary>
		''' Finds the alert with this code (the last one if several share it), turns on
		''' DeleteOnListRemove and removes it from the list; with no such alert nothing changes.
		''' </summary>
		Private Sub SupprimerAlerte(code As Byte)
			Dim oUidAlerte = String.Empty

			For Each alert In Me.Alertes
				If alert.CodeAlerte = code Then
					oUidAlerte = alert.ObjectId
				End If
			Next

			If String.IsNullOrEmpty(oUidAlerte) = False Then
				' The position is searched by ObjectId because the loop above keeps the identifier
				' rather than the index.
				Dim oIndex = Me.Alertes.FindObjectIndexByGuid(oUidAlerte)

				Me.Alertes.DeleteOnListRemove = True

				Me.Alertes.RemoveAt(oIndex)
			End If
		End Sub

		''' <summary>
		''' Updates or creates an alert without clearing a lift already recorded on it.
		''' </summary>
		Private Sub MajAlerte(code As Byte, libelle As String, ParamArray args As String())
			MajAlerte(code, libelle, False, args)
		End Sub

		''' <summary>
		''' Brings back, updates or creates the alert with this code, labelled from libelle
		''' formatted with args. An alert earlier removed from the list is restored with Undelete
		''' and added again. An alert already in the list is relabelled, and with oterLevee its lift
		''' date and user are cleared. Otherwise a new alert is created for the current IdBovin.
		''' </summary>
		Private Sub MajAlerte(code As Byte, libelle As String, oterLevee As Boolean, ParamArray args As String())
			Dim oAlerte As AlerteBovinPresente = Nothing
			Dim doAdd = False


			'test alerte supprimée
			oAlerte = (From alert In Me.Alertes.RemovedItems Where alert.CodeAlerte = code).FirstOrDefault

			If oAlerte IsNot Nothing Then
				oAlerte.Undelete()

				Dim index = Me.Alertes.FindObjectIndexByGuid(oAlerte.ObjectId)
				' The restored alert can still be in the list; removing it before the Add keeps it
				' from appearing twice.
				If index <> -1 Then
					Me.Alertes.RemoveAt(index)
				End If
				doAdd = True
			Else
				oAlerte = (From alert In Me.Alertes Where alert.CodeAlerte = code).FirstOrDefault
			End If

			If oAlerte Is Nothing Then
				oAlerte = New AlerteBovinPresente With {.CodeBovin = Me.IdBovin,
				                                        .CodeAlerte = code,
				                                        .Libelle = libelle.ToFormatInvariant(args)}
				doAdd = True
			Else
				'maj de l'alerte
				oAlerte.Libelle = libelle.ToFormatInvariant(args)
				If oterLevee Then
					oAlerte.DateLevee = Date.MinValue
					oAlerte.UtilisateurLevee = String.Empty
				End If
			End If

			If doAdd Then
				Me.Alertes.Add(oAlerte)
			End If
		End Sub

#End Region 'Gestion des alertes

		''' <summary>
		''' Evalue les alertes du Bovin présent pour la participation étudiée. Pour chaque test, générer l'alerte si le test n'est pas concluant
		''' </summary>
		Public Sub EvaluateAlertes()
			' Each test either sets its alert through MajAlerte or removes it through
			' SupprimerAlerte, so a later run brings the collection in line with current values.
			' Alerts 1 and 2 follow IdentiteComplete and GenealogieComplete. The event date read
			' here is the reference for the calving tests.
			Dim oDateManifest = Me.Evenement.DateManifestation


			'Identité IPG impossible à charger
			If Me.IdentiteComplete Then
				Me.SupprimerAlerte(1)
			Else
				Me.MajAlerte(1, "L'identité IPG du bovin {0} n'a pas pu être chargée.", Me.NumeroBovin.ToString())
			End If

			'généalogie IPG impossible à charger
			If Me.GenealogieComplete Then
				Me.SupprimerAlerte(2)
			Else
				Me.MajAlerte(2, "La généalogie du bovin {0} n'est pas complète", Me.NumeroBovin.ToString())
			End If

			' With a valid detainer herd number, alert 10 is cleared and alert 11 depends on the
			' address being complete. Without one, alert 11 is cleared and alert 10 describes the
			' last known movement: none found, still present with no exit date, or gone with its
			' exit date and cause.
			If Me.NumeroCheptelDetenteur IsNot Nothing AndAlso Me.NumeroCheptelDetenteur.IsValid Then
				Me.SupprimerAlerte(10)

				If Me.AdresseChepDetComplete Then
					Me.SupprimerAlerte(11)
				Else
					Me.MajAlerte(11, "Les coordonnées du cheptel de détention actuel du bovin {0} ({1}) ne sont pas complètes. A minima, il faut renseigner le nom, le code postal et la commune.", NumeroBovin.ToString(), NumeroCheptelDetenteur.ToString())
				End If
			Else
				Dim oMvt = Me.GetDernierMouvement()

				If oMvt Is Nothing Then
					Me.MajAlerte(10, "Impossible de déterminer le cheptel détenteur du bovin {0}.", Me.NumeroBovin.ToString())
				Else
					If oMvt.DateSortie = Date.MinValue Then
						Me.MajAlerte(10, "Le bovin {0} est encore présent dans le cheptel {1} mais cette information n'est pas renseignée au niveau du cheptel détenteur.", Me.NumeroBovin.ToString(), oMvt.NumeroCheptel.IdentifiantTiersFormatted)
					Else
						Me.MajAlerte(10, "Le bovin {0} n'est plus présent dans un cheptel. Le dernier cheptel est le {1} (sorti le {2} pour cause '{3}').", Me.NumeroBovin.ToString(), oMvt.NumeroCheptel.IdentifiantTiersFormatted, oMvt.DateSortie.ToShortDateString(), oMvt.CodeCauseSortie)
					End If
				End If

				Me.SupprimerAlerte(11)
			End If

			'catégorie impossible à calculer
			If Me.CodeCategorie <> "IN" Then
				Me.SupprimerAlerte(20)
			Else
				Me.MajAlerte(20, "Impossible de déterminer la catégorie du bovin {0}.", Me.NumeroBovin.ToString())
			End If

			'MC incomplet
			If Me.TypePerformanceLaitiere = "MC" Then
				' Alerts 30 to 33 each pair one performance type with its completeness test; any
				' other type clears the alert of that slot.
				If Me.MeilleurControleComplet Then
					Me.SupprimerAlerte(30)
				Else
					Me.MajAlerte(30, "Les données de meilleur contrôle du bovin {0} sont incomplètes.", Me.NumeroBovin.ToString())
				End If
			Else
				Me.SupprimerAlerte(30)
			End If

			'MCM incomplet
			If Me.TypePerformanceLaitiere = "MCM" Then
				If Me.MeilleurControleComplet Then
					Me.SupprimerAlerte(31)
				Else
					Me.MajAlerte(31, "Les données de meilleur contrôle de la mère du bovin {0} sont incomplètes.", Me.NumeroBovin.ToString())
				End If
			Else
				Me.SupprimerAlerte(31)
			End If

			'ML incomplet
			If Me.TypePerformanceLaitiere = "ML" Then
				If Me.MeilleureLactationComplet Then
					Me.SupprimerAlerte(32)
				Else
					Me.MajAlerte(32, "Les données de meilleure lactation du bovin {0} sont incomplètes.", Me.NumeroBovin.ToString())
				End If
			Else
				Me.SupprimerAlerte(32)
			End If

			'MLM incomplet
			If Me.TypePerformanceLaitiere = "MLM" Then
				If Me.MeilleureLactationComplet Then
					Me.SupprimerAlerte(33)
				Else
					Me.MajAlerte(33, "Les données de meilleure lactation de la mère du bovin {0} sont incomplètes.", Me.NumeroBovin.ToString())
				End If
			Else
				Me.SupprimerAlerte(33)
			End If

			'LactEnCours modifiée par dernière date de vêlage
			If Me.LactEnCoursModifieeParDernierVelage Then
				Me.MajAlerte(34, "Le numéro de lactation en cours a été augmenté de 1 car une date de vêlage plus récente est connue.")
			Else
				Me.SupprimerAlerte(34)
			End If

			'analyse alertes catégorie/performance participante
			If Me.TypePerformanceLaitiere = "XX" Then
				Select Case Me.CodeCategorie
					Case "GL"
						Me.MajAlerte(35, "Absence de données de contrôle de performance lait pour le bovin {0}, qui est de catégorie 'GL'.", Me.NumeroBovin.ToString())
						Me.SupprimerAlerte(36)
						Me.SupprimerAlerte(37)

					Case "VL"
						Me.SupprimerAlerte(35)
						Me.MajAlerte(36, "Absence de données de contrôle de performance lait pour le bovin {0}, qui est de catégorie 'VL'.", Me.NumeroBovin.ToString())
						Me.SupprimerAlerte(37)

					Case "VT"
						Me.SupprimerAlerte(35)
						Me.SupprimerAlerte(36)
						Me.MajAlerte(37, "Absence de données de contrôle de performance lait pour le bovin {0}, qui est de catégorie 'VT'.", Me.NumeroBovin.ToString())

				End Select

			Else
				Me.SupprimerAlerte(35)
				Me.SupprimerAlerte(36)
				Me.SupprimerAlerte(37)
			End If

			'test vêlage à venir (entre 1 mois avant et 21 jours après la manifestation)
			If (Me.DateDerniereIA = Date.MinValue) Or (Me.RaceMere Is Nothing) Then
				Me.SupprimerAlerte(40)
			Else
				Dim oDateVelage = Me.DateDerniereIA.AddDays(Me.RaceMere.DureeGestation)

				If oDateVelage > oDateManifest.AddMonths(-1) And oDateVelage < oDateManifest.AddDays(21) Then
					Me.MajAlerte(40, "En tenant compte de la dernière IA, le bovin {0} est susceptible de vêler aux alentours du {1}.", Me.NumeroBovin.ToString(), oDateVelage.ToShortDateString())
				Else
					Me.SupprimerAlerte(40)
				End If
			End If

			'test dernier vêlage
			If Me.DateDernierVelage = Date.MinValue Then
				Me.SupprimerAlerte(41)
			Else
				' Raised when the last calving is less than two months before the event, or after
				' it; a calving exactly two months earlier does not raise it.
				If Me.DateDernierVelage.AddMonths(2) > oDateManifest Then

					Me.MajAlerte(41, "Le bovin {0} a vêlé récemment ({1}).", Me.NumeroBovin.ToString(), Me.DateDernierVelage.ToShortDateString())
				Else
					Me.SupprimerAlerte(41)
				End If
			End If

			'validation des critères de participation
			If Me.Evenement.Criteres Is Nothing OrElse (Me.Evenement.NombreCriteres = 0) Then
				Me.SupprimerAlerte(50)
				Me.SupprimerAlerte(51)
				Me.SupprimerAlerte(52)
				Me.SupprimerAlerte(53)
				Me.SupprimerAlerte(54)
				Me.SupprimerAlerte(55)
				Me.SupprimerAlerte(56)
				Me.SupprimerAlerte(57)
				Me.SupprimerAlerte(58)
				Return
			End If

			Dim oCritConforme As CritereParticipation = Nothing

			' A criterion matches when race, category and lactation each match or are left open:
			' an empty or all-races code, an empty or "--" category, and lactation 0 accept any
			' value. The loop does not stop at a match, so the last matching criterion in the
			' event's order is the one tested below.
			For Each crit In Me.Evenement.Criteres
				If (String.IsNullOrEmpty(crit.CodeRace) = False And crit.CodeRace <> Race.ToutesRaces.CodeRace) AndAlso crit.CodeRace <> Me.CodeRaceSujet Then
					Continue For
				Else
					If (String.IsNullOrEmpty(crit.CodeCategorie) = False And crit.CodeCategorie <> "--") AndAlso crit.CodeCategorie <> Me.CodeCategorie Then
						Continue For
					Else
						If (crit.NumeroLactation <> 0) AndAlso (crit.NumeroLactation <> Me.NumeroLactationEnCours) Then
							Continue For
						End If
					End If
				End If

				oCritConforme = crit  'la race/catégorie/n°lactation répond aux critères.
			Next

			' With no matching criterion, alert 50 is set and the method returns, leaving alerts
			' 51 to 58 as they were.
			If oCritConforme Is Nothing Then
				'alerte si la race, la catégorie ou le rang de lactation ne correspond pas aux critères de participation retenus.
				Me.MajAlerte(50, "La race/catégorie/rang de lactation du bovin {0} n'est pas conforme aux critères de participation retenus.", Me.NumeroBovin.ToString())
				Return
			End If

			' In each test below a criterion of 0 counts as absent and clears its alert; otherwise
			' the alert is set when the animal's value is below the minimum or above the maximum.
			Me.SupprimerAlerte(50)

			'test âge des bovins
			If oCritConforme.AgeMinimum <> 0 Then
				If (Me.AgeMois < oCritConforme.AgeMinimum) Then
					Me.MajAlerte(51, "L'âge du bovin {0} n'est pas conforme au critère d'âge minimum retenus pour la participation.", Me.NumeroBovin.ToString())
				Else
					Me.SupprimerAlerte(51)
				End If
			Else
				Me.SupprimerAlerte(51)
			End If

			If oCritConforme.AgeMaximum <> 0 Then
				If (Me.AgeMois > oCritConforme.AgeMaximum) Then
					Me.MajAlerte(52, "L'âge du bovin {0} n'est pas conforme au critère d'âge maximum retenus pour la participation.", Me.NumeroBovin.ToString())
				Else
					Me.SupprimerAlerte(52)
				End If
			Else
				Me.SupprimerAlerte(52)
			End If

			'test TB 305 minimum
			If oCritConforme.TBMinimum <> 0 Then
				If Me.PerfLaitTB305Jours < oCritConforme.TBMinimum Then
					Me.MajAlerte(53, "Le TB du bovin {0} n'est pas conforme au critère de TB minimum retenus pour la participation.", Me.NumeroBovin.ToString())
				Else
					Me.SupprimerAlerte(53)
				End If
			Else
				Me.SupprimerAlerte(53)
			End If

			'test TA 305 minimum
			If oCritConforme.TAMinimum <> 0 Then
				If Me.PerfLaitTA305Jours < oCritConforme.TAMinimum Then
					Me.MajAlerte(54, "Le TA du bovin {0} n'est pas conforme au critère de TA minimum retenus pour la participation.", Me.NumeroBovin.ToString())
				Else
					Me.SupprimerAlerte(54)
				End If
			Else
				Me.SupprimerAlerte(54)
			End If

			'test lait 305 minimum
			If oCritConforme.LaitMinimum <> 0 Then
				If (Me.PerfLaitProduction305Jours < oCritConforme.LaitMinimum) Then
					Me.MajAlerte(55, "Le lait 305j du bovin {0} n'est pas conforme au critère de lait 305j minimum retenus pour la participation.", Me.NumeroBovin.ToString())
				Else
					Me.SupprimerAlerte(55)
				End If
			Else
				Me.SupprimerAlerte(55)
			End If

			'test age 1er vêlage minimum
			If (oCritConforme.AgePremierVelageMinimum <> 0) And (Me.AgePremierVelage > 0) Then
				If (Me.AgePremierVelage < oCritConforme.AgePremierVelageMinimum) Then
					Me.MajAlerte(56, "L'âge au 1er vêlage du bovin {0} n'est pas conforme au critère d'âge minimum au 1er vêlage retenus pour la participation.", Me.NumeroBovin.ToString())
				Else
					Me.SupprimerAlerte(56)
				End If
			Else
				Me.SupprimerAlerte(56)
			End If

			'test age 1er vêlage maximum
			If (oCritConforme.AgePremierVelageMaximum <> 0) And (Me.AgePremierVelage > 0) Then
				If (Me.AgePremierVelage > oCritConforme.AgePremierVelageMaximum) Then
					Me.MajAlerte(57, "L'âge au 1er vêlage du bovin {0} n'est pas conforme au critère d'âge maximum au 1er vêlage retenus pour la participation.", Me.NumeroBovin.ToString())
				Else
					Me.SupprimerAlerte(57)
				End If
			Else
				Me.SupprimerAlerte(57)
			End If

			'test production meilleur contrôle
			If oCritConforme.LaitMeilleurControleMinimum <> 0 And Me.PerfLaitProdMeilleurControle > 0 Then
				If (Me.PerfLaitProdMeilleurControle < oCritConforme.LaitMeilleurControleMinimum) Then
					Me.MajAlerte(58, "La production laitière au meilleur contrôle du bovin {0} n'est pas conforme au critère de production au meilleur contrôle retenus pour la participation.", Me.NumeroBovin.ToString())
				Else
					Me.SupprimerAlerte(58)
				End If
			Else
				Me.SupprimerAlerte(58)
			End If
		End Sub

		''' <summary>
		''' Verifie et/ou nettoie les données de performances laitieres brutes (les données calculées ne sont pas nettoyées) 
		''' </summary>
		Public Sub NettoyerPerfLaitieres()
			' Clears through the setters, so each change raises its notifications. "MC" and "MCM"
			' keep lactation number, control date and best-control production. "ML" and "MLM" keep
			' lactation number, duration, 305-day production, TB and TA. Any other type clears all
			' seven.
			Select Case Me.TypePerformanceLaitiere
				Case "MC", "MCM"

					'seules les champs du mieux controle sont utiles
					Me.PerfLaitDureeLactation = 0
					Me.PerfLaitProduction305Jours = 0
					Me.PerfLaitTB305Jours = 0
					Me.PerfLaitTA305Jours = 0
				Case "ML", "MLM"

					'seules les champs de la meilleure lactation sont utiles
					Me.PerfLaitDateControle = Date.MinValue
					Me.PerfLaitProdMeilleurControle = 0

				Case Else
					'seules les champs de pas dec de type perf lait sont utiles
					Me.PerfLaitNumeroLactation = 0
					Me.PerfLaitDureeLactation = 0
					Me.PerfLaitProduction305Jours = 0
					Me.PerfLaitTB305Jours = 0
					Me.PerfLaitTA305Jours = 0
					Me.PerfLaitDateControle = Date.MinValue
					Me.PerfLaitProdMeilleurControle = 0
			End Select
		End Sub

		''' <summary>
		''' Loads at most once per instance: loads the collection for this animal, puts an empty one
		''' in its place when the load returns Nothing, attaches the change handler, then sets the
		''' flag. The seven alert properties are notified around the load.
		''' </summary>
		Private Sub LoadAlertes()
			If Me._Loaded_Alertes = False Then
				Me.OnPropertyChanging("Alertes", "NombreAlertes", "HasAlertes", "NombreAlertesActives", "HasAlertesActives", "AlertesActives", "AlerteIcon")
				Me._Alertes = AlerteBovinPresenteCollection.LoadAll(Me)

				If (Me._Alertes Is Nothing) Then
					Me._Alertes = AlerteBovinPresenteCollection.NewInstance()
				End If
				AddHandler Me._Alertes.ListChanged, AddressOf HandleSubCollectionsListChanged
				Me._Loaded_Alertes = True
				Me.OnPropertyChangedWithKeepDatastate("Alertes", "NombreAlertes", "HasAlertes", "NombreAlertesActives", "HasAlertesActives", "AlertesActives", "AlerteIcon")
			End If
		End Sub

		''' <summary>
		''' Month difference between birth and event, ignoring days. For example, born in month 11
		''' of one year with the event in month 3 two years later gives (3 - 11) + 12 * 2 = 16. An
		''' unknown birth date or a missing event gives 0. A notification is raised only when the
		''' value changes.
		''' </summary>
		Private Sub CalculAgeLorsEvenement()
			Dim oAge = If(Me._DtNaiss = Date.MinValue Or Me._Evenement Is Nothing, 0, ((Me._Evenement.DateManifestation.Month - Me._DtNaiss.Month) + (12 * (Me._Evenement.DateManifestation.Year - Me._DtNaiss.Year))))

			If Object.Equals(Me._AgeMois, oAge) = False Then
				Me.OnPropertyChanging("AgeMois")
				Me._AgeMois = oAge
				Me.OnPropertyChanged("AgeMois")
			End If
		End Sub

		''' <summary>
		''' Same month arithmetic as CalculAgeLorsEvenement, from birth to first calving; 0 when
		''' either date is unknown.
		''' </summary>
		Private Sub CalculAgePremierVelage()
			Dim oAge = If(Me._DtNaiss = Date.MinValue Or Me._DatePremierVelage = Date.MinValue, 0, (Me._DatePremierVelage.Month - Me._DtNaiss.Month) + (12 * (Me._DatePremierVelage.Year - Me._DtNaiss.Year)))

			If Object.Equals(Me._AgePremierVelage, oAge) = False Then
				Me.OnPropertyChanging("AgePremierVelage")
				Me._AgePremierVelage = oAge
				Me.OnPropertyChanged("AgePremierVelage")
			End If
		End Sub

		''' <summary>
		''' Chargement de la lactation en cours au moment de l'événement
		''' </summary>
		Public Function GetLactationEnCours() As BaseLactation
			If Me.NumeroBovin Is Nothing OrElse (Me.NumeroBovin.IsValid = False) Then
				Return Nothing
			End If

			' Lactations come from LactationCollection, falling back to
			' LactationVosgienneCollection only when the first yields nothing. Only calvings on or
			' before the event date are kept, and the highest lactation number wins. For example,
			' lactations 1, 2 and 3, with the third calving after the event, return lactation 2.
			Dim oLacts As IEnumerable(Of BaseLactation) = LactationCollection.Load(Me.NumeroBovin)

			If oLacts Is Nothing OrElse (oLacts.Any = False) Then
				oLacts = LactationVosgienneCollection.Load(Me.NumeroBovin)
			End If

			If oLacts IsNot Nothing AndAlso oLacts.Any Then
				' The LINQ query is deferred, so Any and OrderByDescending below each enumerate it
				' again.
				oLacts = From l In oLacts Where (l.DateVelage <= Me.Evenement.DateManifestation)
			End If

			If oLacts Is Nothing OrElse (oLacts.Any = False) Then
				Return Nothing
			End If

			Return oLacts.OrderByDescending(Function(l) l.NumLactation).ElementAtOrDefault(0)
		End Function

		''' <summary>
		''' Same sources and date filter as GetLactationEnCours, but it returns the lactation with
		''' the highest Ref305Lait.
		''' </summary>
		Public Function GetMeilleureLactation() As BaseLactation
			If Me.NumeroBovin Is Nothing OrElse (Me.NumeroBovin.IsValid = False) Then
				Return Nothing
			End If

			Dim oLacts As IEnumerable(Of BaseLactation) = LactationCollection.Load(Me.NumeroBovin)

			If oLacts Is Nothing OrElse (oLacts.Any = False) Then
				oLacts = LactationVosgienneCollection.Load(Me.NumeroBovin)
			End If

			If oLacts IsNot Nothing AndAlso oLacts.Any Then
				oLacts = From l In oLacts Where (l.DateVelage <= Me.Evenement.DateManifestation)
			End If

			If oLacts Is Nothing OrElse (oLacts.Any = False) Then
				Return Nothing
			End If

			Return oLacts.OrderByDescending(Function(l) l.Ref305Lait).ElementAtOrDefault(0)
		End Function

		''' <summary>
		''' Among the controls loaded for this animal, keeps those dated on or before the event and
		''' returns the one with the highest Lait, or Nothing when none remain.
		''' </summary>
		Public Function GetMeilleurControle() As ObservationLaitiere
			If Me.NumeroBovin Is Nothing OrElse (Me.NumeroBovin.IsValid = False) Then
				Return Nothing
			End If

			Dim oCtles As IEnumerable(Of ObservationLaitiere) = ObservationLaitiereCollection.Load(Me.NumeroBovin, 1S)

			If oCtles IsNot Nothing AndAlso oCtles.Any Then
				oCtles = From l In oCtles Where (l.DateControle <= Me.Evenement.DateManifestation)
			End If

			If oCtles Is Nothing OrElse (oCtles.Any = False) Then
				Return Nothing
			End If

			Return oCtles.OrderByDescending(Function(o) o.Lait).ElementAtOrDefault(0)
		End Function

		''' <summary>
		''' GetMeilleureLactation applied to the mother's identifier; Nothing when the mother is
		''' unknown or invalid.
		''' </summary>
		Public Function GetMeilleureLactationMere() As BaseLactation
			If Me.NumeroMere Is Nothing OrElse (Me.NumeroMere.IsValid = False) Then
				Return Nothing
			End If

			Dim oLacts As IEnumerable(Of BaseLactation) = LactationCollection.Load(Me.NumeroMere)

			If oLacts Is Nothing OrElse (oLacts.Any = False) Then
				oLacts = LactationVosgienneCollection.Load(Me.NumeroMere)
			End If

			If oLacts IsNot Nothing AndAlso oLacts.Any Then
				oLacts = From l In oLacts Where (l.DateVelage <= Me.Evenement.DateManifestation)
			End If

			If oLacts Is Nothing OrElse (oLacts.Any = False) Then
				Return Nothing
			End If

			Return oLacts.OrderByDescending(Function(l) l.Ref305Lait).ElementAtOrDefault(0)
		End Function

		''' <summary>
		''' GetMeilleurControle applied to the mother's identifier.
		''' </summary>
		Public Function GetMeilleurControleMere() As ObservationLaitiere
			If Me.NumeroMere Is Nothing OrElse (Me.NumeroMere.IsValid = False) Then
				Return Nothing
			End If

			Dim oCtles As IEnumerable(Of ObservationLaitiere) = ObservationLaitiereCollection.Load(Me.NumeroMere, 1S)

			If oCtles IsNot Nothing AndAlso oCtles.Any Then
				oCtles = From l In oCtles Where (l.DateControle <= Me.Evenement.DateManifestation)
			End If

			If oCtles Is Nothing OrElse (oCtles.Any = False) Then
				Return Nothing
			End If

			Return oCtles.OrderByDescending(Function(o) o.Lait).ElementAtOrDefault(0)
		End Function

		''' <summary>
		''' Reads the current movement from both Bovin and BovinVosgienne. When both exist, the
		''' later DateEntree wins, and equal dates return the Bovin one. With one alone it is
		''' returned, and with neither the result is Nothing.
		''' </summary>
		Public Function GetDernierMouvement() As BaseMouvement
			If Me.NumeroBovin Is Nothing OrElse (Me.NumeroBovin.IsValid = False) Then
				Return Nothing
			End If

			Dim oMvtFrance As BaseMouvement = Nothing
			Dim oMvtVosgienne As BaseMouvement = Nothing

			Dim oBov = Bovin.Load(Me.NumeroBovin)
			If oBov IsNot Nothing Then
				oMvtFrance = oBov.MouvementCourant
			End If

			Dim oBov2 = BovinVosgienne.Load(Me.NumeroBovin)
			If oBov2 IsNot Nothing Then
				oMvtVosgienne = oBov2.MouvementCourant
			End If

			If oMvtFrance Is Nothing And oMvtVosgienne Is Nothing Then
				Return Nothing

			ElseIf (oMvtFrance IsNot Nothing) And oMvtVosgienne Is Nothing Then
				Return oMvtFrance

			ElseIf oMvtFrance Is Nothing And (oMvtVosgienne IsNot Nothing) Then
				Return oMvtVosgienne

			Else
				If oMvtFrance.DateEntree > oMvtVosgienne.DateEntree Then
					Return oMvtFrance
				ElseIf oMvtVosgienne.DateEntree > oMvtFrance.DateEntree Then
					Return oMvtVosgienne
				Else
					Return oMvtFrance
				End If
			End If
		End Function

#Region "Section"

		''' <summary>
		''' Assigns the section only when its IdSection differs from the current one; Nothing is
		''' ignored, so this never clears the section.
		''' </summary>
		Public Sub IntegerSection(sect As Section)
			If sect Is Nothing Then
				Return
			End If

			If Me._Section Is Nothing OrElse Not Me._Section.IdSection = sect.IdSection Then
				Me.MajSection(sect)
			End If
		End Sub

		''' <summary>
		''' Clears the section, and optionally the order number, only when a section is set;
		''' otherwise nothing changes, not even the order number.
		''' </summary>
		Public Sub RetirerSection(razNumOrdre As Boolean)
			If Me._Section IsNot Nothing Then
				Me.MajSection(Nothing)
				If razNumOrdre Then
					Me.NumeroOrdre = String.Empty
				End If
			End If
		End Sub

		''' <summary>
		''' Writes the field directly between changing and changed notifications for CodeSection and
		''' LibelleSection.
		''' </summary>
		Private Sub MajSection(sect As Section)
			Me.OnPropertyChanging("CodeSection", "LibelleSection")
			Me._Section = sect
			Me.OnPropertyChanged("CodeSection", "LibelleSection")
		End Sub

#End Region 'Section

#End Region 'Méthodes

#Region " Gestion des Sub-Collections "

		''' <summary>
		''' Forwards list changes of the alerts collection as an "Alertes" change; when
		''' GetElementIsProcessingMajSync reports a sync update, the keep-datastate variant is
		''' raised instead.
		''' </summary>
		Private Sub HandleSubCollectionsListChanged(sender As Object, e As ListChangedEventArgs)
			Dim doKeepdatastate As Boolean = UpdatableDataEntity.GetElementIsProcessingMajSync(e)

			If sender Is Me._Alertes Then
				If doKeepdatastate Then
					Me.OnPropertyChangedWithKeepDatastate("Alertes")
				Else
					Me.OnPropertyChanged("Alertes")
				End If
			End If
		End Sub

#End Region 'Gestion des Sub-Collections

#Region " Accès aux données "

		''' <summary>
		''' Single row for one key from ede.sp_get_MANELV_BOVINS_Id; shared by Load and
		''' ReloadDataRow.
		''' </summary>
		Private Shared Function ReadData(idBovin As Integer) As DataRow
			Return EdeData.NewInstance.GetDataRow(CommandType.StoredProcedure, "ede.sp_get_MANELV_BOVINS_Id",
			                                      New SqlParameter("@IdBovin", idBovin))
		End Function

		''' <summary>
		''' Nothing when no row is found.
		''' </summary>
		Public Shared Function Load(idBovin As Integer) As BovinPresente
			Dim oRow As DataRow = BovinPresente.ReadData(idBovin)
			Return If(oRow IsNot Nothing, New BovinPresente(oRow, 1), Nothing)
		End Function

		''' <summary>
		''' Finds the entry of an animal in one event by country code, national number and event
		''' code; both arguments are required.
		''' </summary>
		Public Shared Function Load(bovin As IdentifiantBovin, evt As Evenement) As BovinPresente
			If bovin Is Nothing Then
				Throw New ArgumentNullException("bovin")

			ElseIf evt Is Nothing Then
				Throw New ArgumentNullException("evt")
			End If

			Dim oRow = EdeData.NewInstance.GetDataRow(CommandType.StoredProcedure, "ede.sp_get_MANELV_BOVINS_NumBovinEvent",
													   New SqlParameter("@CpBovin", bovin.CodePays),
													   New SqlParameter("@Bovin", bovin.NumeroNational),
													   New SqlParameter("@CdEvenement", evt.IdEvenement))

			Return If(oRow IsNot Nothing, New BovinPresente(oRow, 1), Nothing)
		End Function

		''' <summary>
		''' Counts the entries of a group through a scalar procedure; a Nothing result counts as 0.
		''' </summary>
		Public Shared Function GetCount(grp As Groupe) As Integer
			If grp Is Nothing Then
				Throw New ArgumentNullException("grp")
			End If

			Dim oObj As Object = EdeData.NewInstance.ExecuteScalar(CommandType.StoredProcedure, "ede.sp_getCount_MANELV_BOVINS_Groupe", New SqlParameter("@CdGroupe", grp.IdGroupe))

			Return If(oObj IsNot Nothing, CInt(oObj), 0)
		End Function

		''' <summary>
		''' Counts the entries of a section in the same way.
		''' </summary>
		Public Shared Function GetCount(sect As Section) As Integer
			If sect Is Nothing Then
				Throw New ArgumentNullException("sect")
			End If

			Dim oObj As Object = EdeData.NewInstance.ExecuteScalar(CommandType.StoredProcedure, "ede.sp_getCount_MANELV_BOVINS_Section", New SqlParameter("@CdSection", sect.IdSection))

			Return If(oObj IsNot Nothing, CInt(oObj), 0)
		End Function

#End Region 'Accès aux données

	End Class
End Namespace
