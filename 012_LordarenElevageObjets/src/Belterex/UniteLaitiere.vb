' Holds one milk unit record for a herd, read from the stored procedure belterex.sp_get_CL_UL and
' exposed only through read-only properties. A unit is built by Load, which fetches one row keyed
' by the herd identifier and hands it to FillEntityFromDataRow through the private row
' constructor; ReloadDataRow uses the same query to refresh it. Field state is also carried
' through FastSerializer by InternalSerializeOwnedData and InternalDeserializeOwnedData, which
' must visit the same fields in the same order with matching encodings. A few properties are
' derived on each access: the adhesion type from its label, a suggested pass count from that type,
' and the sector, controller names and herd, which are looked up through other entities.
' UniteLaitiereCollection is a plain typed collection of these units, created only through its
' NewInstance factories.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Security

Imports Microsoft.Data.SqlClient

Imports Lordaren.Objets.Core.Benin

Imports Lordaren.Belterex.Data
Imports Lordaren.Elevage.Objets.Belterex.Identifiants
Imports GallaTor
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.Core.Threading


Namespace Belterex

#Region " UniteLaitiere "

	<Serializable()> _
	Public NotInheritable Class UniteLaitiere : Inherits DataEntity : Implements ICopyable(Of UniteLaitiere)

		''' <summary>
		''' Private, so outside code gets a unit only through Load, Copy or deserialization; the
		''' base constructor receives the row and its position.
		''' </summary>
		Private Sub New(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			MyBase.New(dRow, rowPosition)
		End Sub

		''' <summary>
		''' Standard serialization constructor, kept private and passed straight to the base type.
		''' </summary>
		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		''' <summary>
		''' Adds nothing to the base serialization data; the unit's own fields are written by
		''' InternalSerializeOwnedData.
		''' </summary>
		<SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Writes the base data first and then every field in a fixed order.
		''' InternalDeserializeOwnedData reads them back in exactly this order, so a field that is
		''' added, removed or moved here must change there at the same position, or every later
		''' value is read as the wrong type.
		''' </summary>
		Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As FastSerializer.SerializationWriter, ByVal context As Object)
			If writer Is Nothing Then Throw New ArgumentNullException("writer")

			MyBase.InternalSerializeOwnedData(writer, context)

			' Booleans use plain Write and are read back with ReadBoolean; strings, Integers and
			' Dates use WriteOptimized and are read back with the matching ReadOptimized method.
			writer.Write(Me._AdhCIA)
			writer.Write(Me._AdhCL)
			writer.Write(Me._AdhFil)
			writer.Write(Me._AdhGDS)
			' The two bounds are Integers, so they pair with ReadOptimizedInt32 on the reading
			' side.
			writer.WriteOptimized(Me._BorInf)
			writer.WriteOptimized(Me._BorSup)
			writer.Write(Me._CodCLEF)
			writer.WriteOptimized(Me._CodLaiterie)
			writer.WriteOptimized(Me._CodNbTraiteObserve)
			writer.Write(Me._CodPresenceRobot)
			writer.WriteOptimized(Me._CodResponsableMesure)
			writer.WriteOptimized(Me._CodTypAdh)
			writer.Write(Me._DoubleEch)
			writer.WriteOptimized(Me._GroupeAlimentation)
			writer.WriteOptimized(Me._GroupeProduction)
			writer.WriteOptimized(Me._HeureTraiteMatin)
			writer.WriteOptimized(Me._HeureTraiteSoir)
			writer.WriteOptimized(Me._LibGrou)
			writer.WriteOptimized(Me._LibLaite)
			writer.WriteOptimized(Me._LibTypAdh)
			writer.WriteOptimized(Me._LibTypInstal)
			writer.WriteOptimized(Me._LibZone)
			writer.WriteOptimized(Me._NatureContrat)
			' The two counts are Bytes written with plain Write, one byte each, and pair with
			' ReadByte.
			writer.Write(Me._NbPassage)
			writer.Write(Me._NbPosteTraite)
			writer.WriteOptimized(Me._NumSecteur)
			' Dates that were null in the row are held as Date.MinValue and are written like any
			' other date.
			writer.WriteOptimized(Me._DtCessation)
			writer.WriteOptimized(Me._DtCreation)
			writer.WriteOptimized(Me._DtValCLEF)
			writer.WriteOptimized(Me._TypeInstallation)
			writer.WriteOptimized(Me._NumUL)
			writer.WriteOptimized(Me._Zone)
			writer.WriteOptimized(Me._Departement)
			' The herd identifier is an object, not a primitive, so it goes through WriteObject
			' and is cast back from ReadObject when read.
			writer.WriteObject(Me._NumeroCheptel)
			writer.WriteOptimized(Me._Region)
			writer.WriteOptimized(Me._LibRegion)
			writer.WriteOptimized(Me._LeucoFax1)
			writer.WriteOptimized(Me._LeucoFax2)
			writer.WriteOptimized(Me._LeucoMail1)
			writer.WriteOptimized(Me._LeucoMail2)
			writer.WriteOptimized(Me._LeucoSMS1)
			writer.WriteOptimized(Me._LeucoSMS2)
			writer.WriteOptimized(Me._EditionFIVL)
			writer.WriteOptimized(Me._TDaValRobot)
			writer.Write(Me._NePasFacturer)
			writer.WriteOptimized(Me._NumClient)
			writer.Write(Me._Dagents)
			writer.Write(Me._Balman)

		End Sub

		''' <summary>
		''' Reverses InternalSerializeOwnedData: the base data first, then each field in the same
		''' order and with the matching read method.
		''' </summary>
		Protected Overrides Sub InternalDeserializeOwnedData(ByVal reader As FastSerializer.SerializationReader, ByVal context As Object)
			If reader Is Nothing Then Throw New ArgumentNullException("reader")

			MyBase.InternalDeserializeOwnedData(reader, context)

			' Members starting with a dot and those starting with reader. both call the same
			' reader object inside this With block.
			With reader
				Me._AdhCIA = .ReadBoolean
				Me._AdhCL = .ReadBoolean
				Me._AdhFil = .ReadBoolean
				Me._AdhGDS = .ReadBoolean
				Me._BorInf = reader.ReadOptimizedInt32
				Me._BorSup = reader.ReadOptimizedInt32
				Me._CodCLEF = .ReadBoolean
				Me._CodLaiterie = reader.ReadOptimizedString
				Me._CodNbTraiteObserve = reader.ReadOptimizedString
				Me._CodPresenceRobot = .ReadBoolean
				Me._CodResponsableMesure = reader.ReadOptimizedString
				Me._CodTypAdh = reader.ReadOptimizedString
				Me._DoubleEch = .ReadBoolean
				Me._GroupeAlimentation = reader.ReadOptimizedString
				Me._GroupeProduction = reader.ReadOptimizedString
				Me._HeureTraiteMatin = reader.ReadOptimizedString
				Me._HeureTraiteSoir = reader.ReadOptimizedString
				Me._LibGrou = reader.ReadOptimizedString
				Me._LibLaite = reader.ReadOptimizedString
				Me._LibTypAdh = reader.ReadOptimizedString
				Me._LibTypInstal = reader.ReadOptimizedString
				Me._LibZone = reader.ReadOptimizedString
				Me._NatureContrat = reader.ReadOptimizedString
				Me._NbPassage = .ReadByte
				Me._NbPosteTraite = .ReadByte
				Me._NumSecteur = reader.ReadOptimizedString
				Me._DtCessation = reader.ReadOptimizedDateTime()
				Me._DtCreation = reader.ReadOptimizedDateTime()
				Me._DtValCLEF = reader.ReadOptimizedDateTime()
				Me._TypeInstallation = reader.ReadOptimizedString
				Me._NumUL = reader.ReadOptimizedString
				Me._Zone = reader.ReadOptimizedString
				Me._Departement = reader.ReadOptimizedString
				' The cast throws if the serialized object is not an IdentifiantCheptel, which
				' keeps this read in step with the WriteObject call.
				Me._NumeroCheptel = CType(reader.ReadObject(), IdentifiantCheptel)
				Me._Region = reader.ReadOptimizedString
				Me._LibRegion = reader.ReadOptimizedString
				Me._LeucoFax1 = reader.ReadOptimizedString
				Me._LeucoFax2 = reader.ReadOptimizedString
				Me._LeucoMail1 = reader.ReadOptimizedString
				Me._LeucoMail2 = reader.ReadOptimizedString
				Me._LeucoSMS1 = reader.ReadOptimizedString
				Me._LeucoSMS2 = reader.ReadOptimizedString
				Me._EditionFIVL = reader.ReadOptimizedString
				Me._TDaValRobot = reader.ReadOptimizedDateTime()
				Me._NePasFacturer = .ReadBoolean
				Me._NumClient = reader.ReadOptimizedString
				Me._Dagents = .ReadBoolean
				Me._Balman = .ReadBoolean
			End With

		End Sub

		''' <summary>
		''' Shadows the base Copy so callers get a UniteLaitiere without a cast; the copy itself
		''' comes from the base CopyCore.
		''' </summary>
		Public Shadows Function Copy() As UniteLaitiere Implements ICopyable(Of UniteLaitiere).Copy
			Return CType(MyBase.CopyCore, UniteLaitiere)
		End Function

#Region " DataEntity Impl. "

		''' <summary>
		''' The business identity is the unit number, not the herd identifier used to load and
		''' reload the row.
		''' </summary>
		Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
			Get
				Return Me._NumUL
			End Get
		End Property

		Public Overrides ReadOnly Property TypeEntiteMetier() As String
			Get
				Return "Unité laitière"
			End Get
		End Property

		''' <summary>
		''' Maps one row of belterex.sp_get_CL_UL onto the fields. Columns read with CBool, CByte or
		''' CDate and no IsNull check must be non-null, or the conversion throws. Text columns read
		''' with a bare ToString give an empty string for DBNull.
		''' </summary>
		Protected Overrides Sub FillEntityFromDataRow(ByVal dRow As DataRow, ByVal rowPosition As Integer)
			If dRow Is Nothing Then Throw New ArgumentNullException("dRow")

			Me._AdhCIA = CBool(dRow("AdhCIA"))
			Me._AdhCL = CBool(dRow("AdhCL"))
			Me._AdhFil = CBool(dRow("AdhFil"))
			Me._AdhGDS = CBool(dRow("AdhGDS"))
			Me._BorInf = If(dRow.IsNull("BorInf"), Nothing, CInt(dRow("BorInf")))
			Me._BorSup = If(dRow.IsNull("BorSup"), Nothing, CInt(dRow("BorSup")))
			Me._CodCLEF = CBool(dRow("CodCLEF"))
			Me._CodLaiterie = If(dRow.IsNull("CodLaiterie"), String.Empty, dRow("CodLaiterie").ToString)
			Me._CodNbTraiteObserve = dRow("CodNbTraiObSer").ToString
			Me._CodPresenceRobot = CBool(dRow("CodPreRobTrai"))
			Me._CodResponsableMesure = dRow("CodRespMesur").ToString
			Me._CodTypAdh = If(dRow.IsNull("CodTypAdh"), String.Empty, dRow("CodTypAdh").ToString)
			Me._DoubleEch = CBool(dRow("DoubleEch"))
			Me._GroupeAlimentation = If(dRow.IsNull("GrouAli"), String.Empty, dRow("GrouAli").ToString)
			Me._GroupeProduction = If(dRow.IsNull("GrouPro"), String.Empty, dRow("GrouPro").ToString)
			Me._HeureTraiteMatin = If(dRow.IsNull("HeuTraiMat"), String.Empty, dRow("HeuTraiMat").ToString)
			Me._HeureTraiteSoir = If(dRow.IsNull("HeuTraiSoi"), String.Empty, dRow("HeuTraiSoi").ToString)
			Me._LibGrou = If(dRow.IsNull("LibGrou"), String.Empty, dRow("LibGrou").ToString)
			Me._LibLaite = If(dRow.IsNull("LibLaite"), String.Empty, dRow("LibLaite").ToString)
			Me._LibTypAdh = If(dRow.IsNull("LibTypAdh"), String.Empty, dRow("LibTypAdh").ToString)
			Me._LibTypInstal = If(dRow.IsNull("LibTypInstal"), String.Empty, dRow("LibTypInstal").ToString)
			Me._LibZone = If(dRow.IsNull("LibZone"), String.Empty, dRow("LibZone").ToString)
			Me._NatureContrat = dRow("NatureContrat").ToString
			Me._NbPassage = CByte(dRow("NbPass"))
			' A null post count becomes 0, while the pass count on the line above has no null
			' check.
			Me._NbPosteTraite = If(dRow.IsNull("NbPostTrai"), CByte(0), CByte(dRow("NbPostTrai")))
			Me._NumSecteur = dRow("SectCL").ToString
			' Optional dates fall back to Date.MinValue, so callers test against that value to
			' spot a missing date.
			Me._DtCessation = If(dRow.IsNull("TDaCes"), Date.MinValue, CDate(dRow("TDaCes")))
			Me._DtCreation = CDate(dRow("TDaCrea"))
			Me._DtValCLEF = If(dRow.IsNull("TDaValCLEF"), Date.MinValue, CDate(dRow("TDaValCLEF")))
			Me._TypeInstallation = If(dRow.IsNull("TypInstal"), String.Empty, dRow("TypInstal").ToString)
			Me._NumUL = dRow("UL").ToString
			Me._Zone = If(dRow.IsNull("ZoneCL"), String.Empty, dRow("ZoneCL").ToString)
			Me._Departement = dRow("Departement").ToString

			' The country part of the identifier is always "FR"; only the number comes from the
			' row.
			Me._NumeroCheptel = New IdentifiantCheptel("FR", dRow("Cheptel").ToString)

			Me._Region = If(dRow.IsNull("Region"), String.Empty, dRow("Region").ToString)
			Me._LibRegion = If(dRow.IsNull("LibRegion"), String.Empty, dRow("LibRegion").ToString)
			Me._LeucoFax1 = If(dRow.IsNull("LeucoFax1"), String.Empty, dRow("LeucoFax1").ToString)
			Me._LeucoFax2 = If(dRow.IsNull("LeucoFax2"), String.Empty, dRow("LeucoFax2").ToString)
			Me._LeucoMail1 = If(dRow.IsNull("LeucoMail1"), String.Empty, dRow("LeucoMail1").ToString)
			Me._LeucoMail2 = If(dRow.IsNull("LeucoMail2"), String.Empty, dRow("LeucoMail2").ToString)
			Me._LeucoSMS1 = If(dRow.IsNull("LeucoSMS1"), String.Empty, dRow("LeucoSMS1").ToString)
			Me._LeucoSMS2 = If(dRow.IsNull("LeucoSMS2"), String.Empty, dRow("LeucoSMS2").ToString)
			Me._EditionFIVL = If(dRow.IsNull("EditionFIVL"), String.Empty, dRow("EditionFIVL").ToString)
			Me._TDaValRobot = If(dRow.IsNull("TDaValRobot"), Date.MinValue, CDate(dRow("TDaValRobot")))
			Me._NePasFacturer = CBool(dRow("NePasFacturer"))
			Me._NumClient = If(dRow.IsNull("NumClient"), String.Empty, dRow("NumClient").ToString)
			Me._Dagents = CBool(dRow("Dagents"))
			Me._Balman = CBool(dRow("Balman"))
		End Sub

		''' <summary>
		''' Re-runs the same query keyed by the herd identifier; ReadData gives Nothing when that
		''' identifier is Nothing.
		''' </summary>
		Protected Overrides ReadOnly Property ReloadDataRow() As System.Data.DataRow
			Get
				Return ReadData(Me._NumeroCheptel)
			End Get
		End Property

#End Region

		Private _AdhCIA As Boolean
		Private _AdhCL As Boolean
		Private _AdhFil As Boolean
		Private _AdhGDS As Boolean
		''' <summary>
		''' Both bounds are 0 when the source column was null.
		''' </summary>
		Private _BorInf As Integer
		Private _BorSup As Integer
		Private _CodCLEF As Boolean
		Private _CodLaiterie As String
		Private _CodNbTraiteObserve As String
		Private _CodPresenceRobot As Boolean
		Private _CodResponsableMesure As String
		Private _CodTypAdh As String
		Private _DoubleEch As Boolean
		Private _GroupeAlimentation As String
		Private _GroupeProduction As String
		Private _HeureTraiteMatin As String
		Private _HeureTraiteSoir As String
		Private _LibGrou As String
		Private _LibLaite As String
		Private _LibTypAdh As String
		Private _LibTypInstal As String
		Private _LibZone As String
		Private _NatureContrat As String
		''' <summary>
		''' Both counts are Bytes, so CByte in FillEntityFromDataRow throws OverflowException for a
		''' column value outside 0 to 255.
		''' </summary>
		Private _NbPassage As Byte
		Private _NbPosteTraite As Byte
		Private _NumSecteur As String
		''' <summary>
		''' The three optional dates and _TDaValRobot use Date.MinValue to mean no date.
		''' </summary>
		Private _DtCessation As Date
		Private _DtCreation As Date
		Private _DtValCLEF As Date
		Private _TypeInstallation As String
		Private _NumUL As String
		Private _Zone As String
		Private _Departement As String
		''' <summary>
		''' Key for ReadData and Cheptel.Load; FillEntityFromDataRow always builds it with the "FR"
		''' prefix.
		''' </summary>
		Private _NumeroCheptel As IdentifiantCheptel
		Private _Region As String
		Private _LibRegion As String
		Private _LeucoFax1 As String
		Private _LeucoFax2 As String
		Private _LeucoMail1 As String
		Private _LeucoMail2 As String
		Private _LeucoSMS1 As String
		Private _LeucoSMS2 As String
		Private _EditionFIVL As String
		Private _TDaValRobot As Date
		Private _NePasFacturer As Boolean

		Private _NumClient As String
		Private _Dagents As Boolean
		Private _Balman As Boolean

		Public ReadOnly Property AdhesionCia() As Boolean
			Get
				Return Me._AdhCIA
			End Get
		End Property

		Public ReadOnly Property AdhesionCL() As Boolean
			Get
				Return Me._AdhCL
			End Get
		End Property

		Public ReadOnly Property AdhesionFiliation() As Boolean
			Get
				Return Me._AdhFil
			End Get
		End Property

		Public ReadOnly Property AdhesionGds() As Boolean
			Get
				Return Me._AdhGDS
			End Get
		End Property

		Public ReadOnly Property BorneInferieure() As Integer
			Get
				Return Me._BorInf
			End Get
		End Property

		Public ReadOnly Property BorneSuperieure() As Integer
			Get
				Return Me._BorSup
			End Get
		End Property

		Public ReadOnly Property CodeClef() As Boolean
			Get
				Return Me._CodCLEF
			End Get
		End Property

		Public ReadOnly Property CodeLaiterie() As String
			Get
				Return Me._CodLaiterie
			End Get
		End Property

		Public ReadOnly Property CodeNombreTraiteObserve() As String
			Get
				Return Me._CodNbTraiteObserve
			End Get
		End Property

		Public ReadOnly Property CodePresenceRobot() As Boolean
			Get
				Return Me._CodPresenceRobot
			End Get
		End Property

		Public ReadOnly Property CodeResponsableMesure() As String
			Get
				Return Me._CodResponsableMesure
			End Get
		End Property

		Public ReadOnly Property CodeTypeAdhesion() As String
			Get
				Return Me._CodTypAdh
			End Get
		End Property

		Public ReadOnly Property DoubleEchantilloneur() As Boolean
			Get
				Return Me._DoubleEch
			End Get
		End Property

		Public ReadOnly Property GroupeAlimentation() As String
			Get
				Return Me._GroupeAlimentation
			End Get
		End Property

		Public ReadOnly Property GroupeProduction() As String
			Get
				Return Me._GroupeProduction
			End Get
		End Property

		Public ReadOnly Property HeureTraiteMatin() As String
			Get
				Return Me._HeureTraiteMatin
			End Get
		End Property

		Public ReadOnly Property HeureTraiteSoir() As String
			Get
				Return Me._HeureTraiteSoir
			End Get
		End Property

		Public ReadOnly Property LibelleGroupe() As String
			Get
				Return Me._LibGrou
			End Get
		End Property

		Public ReadOnly Property LibelleLaiterie() As String
			Get
				Return Me._LibLaite
			End Get
		End Property

		Public ReadOnly Property LibelleTypeAdhesion() As String
			Get
				Return Me._LibTypAdh
			End Get
		End Property

		''' <summary>
		''' Derived on each access from the adhesion label: the label is trimmed, its inner spaces
		''' are removed and it is upper-cased with the invariant culture before matching. For
		''' example " 11 Elite+ " becomes "11ELITE+" and gives ElitePlus11, and "9 pro" becomes
		''' "9PRO" and gives Pro9.
		''' </summary>
		Public ReadOnly Property TypeAdhesion() As TypageConseilCL
			Get
				' Guards a Nothing label; an empty label, which is what a null column gives after
				' FillEntityFromDataRow, still falls through to NonDefini below.
				If Me._LibTypAdh Is Nothing Then
					Return TypageConseilCL.NonDefini

				Else
					' The leading digits pick the 11, 9 or 5 family and the rest picks the level.
					' The 5 family has no ELITE or ELITE+ label, so "5ELITE" is not matched.
					Select Case Me._LibTypAdh.Trim.Replace(" ", String.Empty).ToUpperInvariant

						'CASE 1X
						Case "11AUCUN" : Return TypageConseilCL.Aucun11
						Case "11ELITE" : Return TypageConseilCL.Elite11
						Case "11ELITE+" : Return TypageConseilCL.ElitePlus11
						Case "11PRO" : Return TypageConseilCL.Pro11
						Case "11SIMP" : Return TypageConseilCL.Simp11

						'CASE 9X
						Case "9AUCUN" : Return TypageConseilCL.Aucun9
						Case "9ELITE" : Return TypageConseilCL.Elite9
						Case "9ELITE+" : Return TypageConseilCL.ElitePlus9
						Case "9PRO" : Return TypageConseilCL.Pro9
						Case "9SIMP" : Return TypageConseilCL.Simp9

						'CASE 5X
						Case "5AUCUN" : Return TypageConseilCL.Aucun5
						Case "5PRO" : Return TypageConseilCL.Pro5
						Case "5SIMP" : Return TypageConseilCL.Simp5
						Case "5MINI" : Return TypageConseilCL.Mini5

						'AUTRES...
						Case "9MINI" : Return TypageConseilCL.Mini9
						Case "11MINI" : Return TypageConseilCL.Mini11

					End Select
					' Any label not listed above, including a spelling variant that survives the
					' normalisation, gives NonDefini.
					Return TypageConseilCL.NonDefini
				End If
			End Get
		End Property

		Public ReadOnly Property LibelleTypeInstallation() As String
			Get
				Return Me._LibTypInstal
			End Get
		End Property

		''' <summary>
		''' Gives the pass count implied by the adhesion type: 11, 9 or 5 for the three numbered
		''' families, and 0 for every other value, including NonDefini and the Forfait types. For
		''' example the label "11mini" gives Mini11 and so 11. It is recomputed from the label on
		''' every access.
		''' </summary>
		Public ReadOnly Property ConseilNombrePassages() As Byte
			Get
				' Reads TypeAdhesion, so the label is normalised again each time this property is
				' read.
				Select Case Me.TypeAdhesion

					'CASE 1X
					Case TypageConseilCL.Aucun11, TypageConseilCL.Elite11, TypageConseilCL.ElitePlus11, _
					 TypageConseilCL.Pro11, TypageConseilCL.Simp11, TypageConseilCL.Mini11
						Return 11

						'CASE 9X
					Case TypageConseilCL.Pro9, TypageConseilCL.Simp9, TypageConseilCL.Elite9, _
					 TypageConseilCL.ElitePlus9, TypageConseilCL.Aucun9, TypageConseilCL.Mini9
						Return 9

						'CASE 5X
					Case TypageConseilCL.Aucun5, TypageConseilCL.Pro5, _
					 TypageConseilCL.Simp5, TypageConseilCL.Mini5
						Return 5

						'AUTRES...
					Case TypageConseilCL.Elite, TypageConseilCL.Pro, TypageConseilCL.Mini, TypageConseilCL.Aucun, _
					 TypageConseilCL.Simp
						Return 0

					Case TypageConseilCL.NO
						Return 0

					Case TypageConseilCL.Forfait15H, TypageConseilCL.Forfait20H, TypageConseilCL.Forfait25H, _
					  TypageConseilCL.Forfait30H, TypageConseilCL.Forfait35H, TypageConseilCL.Forfait40H

						Return 0

					Case TypageConseilCL.NonDefini
						Return 0

					' Enum values with no case of their own also give 0, so a new TypageConseilCL
					' member yields 0 until it is added above.
					Case Else
						Return 0

				End Select
			End Get
		End Property

		Public ReadOnly Property LibelleZone() As String
			Get
				Return Me._LibZone
			End Get
		End Property

		Public ReadOnly Property NatureContrat() As String
			Get
				Return Me._NatureContrat
			End Get
		End Property

		''' <summary>
		''' The stored pass count, which is separate from the value ConseilNombrePassages derives
		''' from the adhesion type.
		''' </summary>
		Public ReadOnly Property NombrePassage() As Byte
			Get
				Return Me._NbPassage
			End Get
		End Property

		Public ReadOnly Property NombrePosteTraite() As Byte
			Get
				Return Me._NbPosteTraite
			End Get
		End Property

		Public ReadOnly Property NumSecteur() As String
			Get
				Return Me._NumSecteur
			End Get
		End Property

		''' <summary>
		''' Looked up through Secteur.GetSecteur on each access and not cached in the unit.
		''' </summary>
		Public ReadOnly Property Secteur() As Secteur
			Get
				Return Secteur.GetSecteur(Me._NumSecteur)
			End Get
		End Property

		''' <summary>
		''' Gives an empty string when no sector is found for the stored sector number, so callers
		''' do not have to check for Nothing themselves.
		''' </summary>
		Public ReadOnly Property NomControleur() As String
			Get
				Dim s As Secteur = Me.Secteur
				If s Is Nothing Then Return String.Empty
				Return s.NomControleur
			End Get
		End Property

		''' <summary>
		''' Same Nothing handling as NomControleur, and it runs its own sector lookup.
		''' </summary>
		Public ReadOnly Property NomControleurComplet() As String
			Get
				Dim s As Secteur = Me.Secteur
				If s Is Nothing Then Return String.Empty
				Return s.NomControleurComplet
			End Get
		End Property

		Public ReadOnly Property DateCessation() As Date
			Get
				Return Me._DtCessation
			End Get
		End Property

		Public ReadOnly Property DateCreation() As Date
			Get
				Return Me._DtCreation
			End Get
		End Property

		Public ReadOnly Property DateValeurClef() As Date
			Get
				Return Me._DtValCLEF
			End Get
		End Property

		Public ReadOnly Property TypeInstallation() As String
			Get
				Return Me._TypeInstallation
			End Get
		End Property

		Public ReadOnly Property NumUL() As String
			Get
				Return Me._NumUL
			End Get
		End Property

		Public ReadOnly Property Zone() As String
			Get
				Return Me._Zone
			End Get
		End Property

		Public ReadOnly Property Departement() As String
			Get
				Return Me._Departement
			End Get
		End Property

		Public ReadOnly Property NumeroCheptel() As IdentifiantCheptel
			Get
				Return Me._NumeroCheptel
			End Get
		End Property

		Public ReadOnly Property Region() As String
			Get
				Return Me._Region
			End Get
		End Property

		Public ReadOnly Property LibelleRegion() As String
			Get
				Return Me._LibRegion
			End Get
		End Property

		Public ReadOnly Property LeucocyFax1() As String
			Get
				Return Me._LeucoFax1
			End Get
		End Property

		Public ReadOnly Property LeucocyFax2() As String
			Get
				Return Me._LeucoFax2
			End Get
		End Property

		Public ReadOnly Property LeucocyMail1() As String
			Get
				Return Me._LeucoMail1
			End Get
		End Property

		Public ReadOnly Property LeucocyMail2() As String
			Get
				Return Me._LeucoMail2
			End Get
		End Property

		Public ReadOnly Property LeucocySms1() As String
			Get
				Return Me._LeucoSMS1
			End Get
		End Property

		Public ReadOnly Property LeucocySms2() As String
			Get
				Return Me._LeucoSMS2
			End Get
		End Property

		Public ReadOnly Property EditionFivl() As String
			Get
				Return Me._EditionFIVL
			End Get
		End Property

		Public ReadOnly Property DateValidationRobot() As Date
			Get
				Return Me._TDaValRobot
			End Get
		End Property

		Public ReadOnly Property NePasFacturer() As Boolean
			Get
				Return Me._NePasFacturer
			End Get
		End Property

		Public ReadOnly Property NumClient() As String
			Get
				Return Me._NumClient
			End Get
		End Property

		Public ReadOnly Property DoubleAgents() As Boolean
			Get
				Return Me._Dagents
			End Get
		End Property

		Public ReadOnly Property Ballmann() As Boolean
			Get
				Return Me._Balman
			End Get
		End Property

		''' <summary>
		''' Calls Cheptel.Load on each access and does not keep the result, so repeated reads repeat
		''' the load.
		''' </summary>
		Public ReadOnly Property Cheptel() As Cheptel
			Get
				Return Cheptel.Load(Me._NumeroCheptel)
			End Get
		End Property

#Region " Data Access "

		''' <summary>
		''' Fetches the unit row for a herd through belterex.sp_get_CL_UL. It returns Nothing for a
		''' Nothing identifier instead of throwing, because ReloadDataRow relies on that.
		''' </summary>
		Private Shared Function ReadData(ByVal numeroCheptel As IdentifiantCheptel) As DataRow
			If numeroCheptel Is Nothing Then Return Nothing

			' A new data worker is taken for each call. Only the Numero part of the identifier is
			' passed as @Cheptel, so the country prefix plays no part in the lookup.
			Return BelterexDataWorker.NewInstance.GetDataRow(CommandType.StoredProcedure, _
				"belterex.sp_get_CL_UL", _
				New SqlParameter("@Cheptel", numeroCheptel.Numero))

		End Function

		''' <summary>
		''' Throws for a Nothing herd, then loads by that herd's identifier.
		''' </summary>
		Public Shared Function Load(ByVal chept As Cheptel) As UniteLaitiere
			If chept Is Nothing Then Throw New ArgumentNullException("chept")
			Return Load(chept.NumeroCheptel)
		End Function

		''' <summary>
		''' Throws for a Nothing identifier before querying. It gives Nothing when the procedure
		''' returns no row, so callers must check the result. The row is always passed with position
		''' 1.
		''' </summary>
		Public Shared Function Load(ByVal numeroCheptel As IdentifiantCheptel) As UniteLaitiere
			If numeroCheptel Is Nothing Then Throw New ArgumentNullException("numeroCheptel")

			Dim dRow As DataRow = ReadData(numeroCheptel)
			If dRow IsNot Nothing Then
				Return New UniteLaitiere(dRow, 1)
			End If
			Return Nothing

		End Function

#End Region

	End Class

#End Region

#Region " UniteLaitiereCollection "

	''' <summary>
	''' Typed collection of units; its behaviour comes from the base collection, and this class only
	''' adds the factories.
	''' </summary>
	<Serializable()> _
	Public NotInheritable Class UniteLaitiereCollection : Inherits BaseDataEntityCollection(Of UniteLaitiere)

		''' <summary>
		''' Private, so instances come only from NewInstance or deserialization.
		''' </summary>
		Private Sub New()
			MyBase.New()
		End Sub

		Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.New(info, context)
		End Sub

		''' <summary>
		''' Adds nothing beyond the base collection's serialization data.
		''' </summary>
		<SecurityCritical()> _
		Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

#Region " Peuplement "

		''' <summary>
		''' Shadows the base factory so that it returns this concrete collection type.
		''' </summary>
		Public Shared Shadows Function NewInstance() As UniteLaitiereCollection
			Return New UniteLaitiereCollection
		End Function

		''' <summary>
		''' Builds an empty collection and then fills it from the query result through the base
		''' InitializeCollection, so the result always comes back as this collection type.
		''' </summary>
		Public Shared Shadows Function NewInstance(ByVal queryResult As IEnumerable(Of UniteLaitiere)) As UniteLaitiereCollection
			Dim result As UniteLaitiereCollection = UniteLaitiereCollection.NewInstance()
			result.InitializeCollection(queryResult)
			Return result
		End Function

#End Region

	End Class

#End Region

End Namespace
