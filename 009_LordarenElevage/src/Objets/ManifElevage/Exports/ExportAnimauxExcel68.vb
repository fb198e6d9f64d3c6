' Builds an Excel workbook with one sheet listing the cattle of a group, or of the whole event
' when the group is the all-group. It declares Excel as its only export format, with .xls defaults
' for the save dialog. ProcessExportExcel loads the animals, sorts them, and writes a header row
' on the first pass. It then writes one row per animal, saves the workbook and tells the user. If
' nothing is loaded, it shows an error message instead. Excel is quit on both paths. The
' serialization members add no state and only defer to the base.
Imports System.IO
Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Data

Namespace Objets.ManifElevage.Exports

	''' <summary>
	''' Classe permettant d'effectuer les exports du manifestation d'élevage 68 vers Excel.
	''' </summary>
	<Serializable()>
	Public NotInheritable Class ExportAnimauxExcel68
		Inherits BaseExportManifElevage

#Region "Constructeurs"
		''' <summary>
		''' Registers the export with the base under type Animaux68, together with its display label
		''' and description.
		''' </summary>
		Public Sub New()
			MyBase.New(TypeExportManifestation.Animaux68, "68 - Liste des animaux sous Excel", "Liste des bovins sous Excel.")
		End Sub
		''' <summary>
		''' Deserialization constructor. The class has no fields of its own, so only base data is
		''' restored.
		''' </summary>
		Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
		End Sub
#End Region	' Constructeurs

#Region "Serialisation"
		''' <summary>
		''' Initialise les données de l'objet à partir du SerializationInfo fourni.
		''' </summary>
		''' <param name="info"></param>
		''' <param name="context"></param>
		<Security.SecurityCritical()>
		Public Overrides Sub GetObjectData(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
			MyBase.GetObjectData(info, context)
		End Sub

		''' <summary>
		''' Sérialise les données internes de l'objet.
		''' </summary>
		''' <param name="writer">Writer de sérialisaition.</param>
		''' <param name="context">Contexte (non utilisé pour le moment)</param>
		Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
			' Nothing beyond the base data is written, so the null check is the only extra step
			' before delegating.
			If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

			MyBase.InternalSerializeOwnedData(writer, context)
		End Sub
#End Region	' Serialisation

#Region "Propriétés"
		''' <summary>
		''' Obtient un booléen indiquant si l'export est actif.
		''' </summary>
		''' <returns>Retourne True car l'export est actif..</returns>
		Public Overrides ReadOnly Property Active() As Boolean
			Get
				Return (True)
			End Get
		End Property

		''' <summary>
		''' Obtient un booléen indiquant si l'export Word peut-être effectué.
		''' </summary>
		''' <returns>Retourne toujours faux.</returns>
		Public Overrides ReadOnly Property CanExportWord() As Boolean
			Get
				' Word and other formats are disabled, leaving Excel as the only export this class
				' enables.
				Return (False)
			End Get
		End Property

		''' <summary>
		''' Obtient un booléen indiquant si l'export Excel peut-être effectué.
		''' </summary>
		''' <returns>Retourne toujours vrai.</returns>
		Public Overrides ReadOnly Property CanExportExcel() As Boolean
			Get
				Return (True)
			End Get
		End Property

		''' <summary>
		''' Obtient un booléen indiquant si un export différent de Word, Excel ou de la base de données
		''' peut-être effectué.
		''' </summary>
		''' <returns>Retourne toujours faux.</returns>
		Public Overrides ReadOnly Property CanExportOther() As Boolean
			Get
				Return (False)
			End Get
		End Property

		''' <summary>
		''' Obtient l'extension de fichier par défaut pour l'export.
		''' </summary>
		''' <returns>Retourne l'extension de fichier par défaut pour l'export.</returns>
		Public Overrides ReadOnly Property FileExtension() As String
			Get
				Return ("xls")
			End Get
		End Property

		''' <summary>
		''' Obtient le filtre des fichiers pour l'export.
		''' </summary>
		''' <returns>Retourne le filtre des fichiers pour l'export.</returns>
		Public Overrides ReadOnly Property Filter() As String
			Get
				' The filter and FileExtension both use .xls, so the dialog and the proposed file
				' name agree.
				Return ("Classeur Excel (*.xls)|*.xls")
			End Get
		End Property

		''' <summary>
		''' Obtient le titre de l'enregistrement sous.
		''' </summary>
		''' <returns>Retourne le titre de l'enregistrement sous.</returns>
		Public Overrides ReadOnly Property DialogTitle() As String
			Get
				Return ("Enregistrer le fichier Excel des animaux sous ...")
			End Get
		End Property

		''' <summary>
		''' Génère l'événement ShowSaveFileDialog et retourne le statut de cet événement.
		''' </summary>
		''' <param name="e">Données de l'événement ShowSaveFileDialog.</param>
		Protected Overrides Sub OnShowSaveFileDialog(ByVal e As ExportManifestationSaveDialogEventArgs)
			' The default name is set in e before the base call, so the base receives it already
			' filled.
			If (e Is Nothing) Then Throw New ArgumentNullException("e")

			' Définit le nom du fichier par défaut.
			e.NomFichier = "Liste des animaux.xls"

			MyBase.OnShowSaveFileDialog(e)
		End Sub
#End Region	' Propriétés

#Region "Export"
		''' <summary>
		''' Génère le fichier Excel des animaux.
		''' </summary>
		''' <param name="grp">Groupe pour lequel il faut générer le fichier Excel des animaux.</param>
		''' <param name="fichier">Fichier Excel en sortie.</param>
		Protected Overrides Sub ProcessExportExcel(ByVal grp As Groupe, ByVal fichier As FileInfo)
			If (grp Is Nothing) Then Throw New ArgumentNullException("grp")
			If (fichier Is Nothing) Then Throw New ArgumentNullException("fichier")

			' The event is used only when the group is the all-group, to load every animal of the
			' event.
			Dim evt As Evenement = grp.Manifestation
			' The Using disposes the application object, but Excel itself is closed explicitly by
			' app.Quit at closeApp.
			Using app As ExcelApplication = ExcelApplication.NewInstance()
				app.OpenApplication(False)
				If (app IsNot Nothing) Then
					' The workbook is disposed when the block is left, including by the GoTo
					' closeApp and GoTo exitProc jumps.
					Using wb As ExcelWorkbook = app.NewWorkbook()
						If (wb IsNot Nothing) Then
							' Obtient la feuille en fonction de l'index.
							Dim wsh As ExcelWorksheet = wb.Feuilles(0)
							wsh.Name = "Liste des animaux"

							' Obtient les bovins.
							Dim bovins As BovinPresenteCollection = If(grp.IsAllGroup, BovinPresenteCollection.Load(evt), BovinPresenteCollection.Load(grp))
							' A null or empty collection skips the save, shows the error message
							' at exitProc, then falls into closeApp to quit Excel.
							If ((bovins Is Nothing) OrElse (bovins.Count = 0)) Then GoTo exitProc

							' Trie les bovins.
							Dim lstBovins As IEnumerable(Of BovinPresente) = From b0 As BovinPresente In bovins _
																			 Order By b0.NumeroOrdre Ascending, b0.CodeCategorie Ascending, b0.NumeroLactationEnCours Ascending, b0.DateNaissance Descending

							' idx is the sheet row last written. It starts at 1 so the header is
							' written on the first animal, and it is incremented before each data
							' row, so the first animal lands on row 2.
							Dim idx As Integer = 1
							For Each bovin As BovinPresente In lstBovins
								Dim rg As ExcelRange
								If (idx = 1) Then
									' Column 1 has an empty header because its cells hold the
									' formula built below.
									rg = wsh.GetRange(1, 1)
									rg.Value = ""
									rg = wsh.GetRange(1, 2)
									rg.Value = "DtNaiss"
									rg = wsh.GetRange(1, 3)
									rg.Value = "NumLactEnCours"
									rg = wsh.GetRange(1, 4)
									rg.Value = "DtDernierVelage"
									rg = wsh.GetRange(1, 5)
									rg.Value = "Nom"
									rg = wsh.GetRange(1, 6)
									rg.Value = "NumChepDet"
									rg = wsh.GetRange(1, 7)
									rg.Value = "VilleChepDet"
									rg = wsh.GetRange(1, 8)
									rg.Value = "Bovin"
									rg = wsh.GetRange(1, 9)
									rg.Value = "NomPere"
									rg = wsh.GetRange(1, 10)
									rg.Value = "NomGrandPereMaternel"
									rg = wsh.GetRange(1, 11)
									rg.Value = "RGLACT"
									rg = wsh.GetRange(1, 12)
									rg.Value = "Durée Lact"
									rg = wsh.GetRange(1, 13)
									rg.Value = "Lait 305"
									rg = wsh.GetRange(1, 14)
									rg.Value = "TB 305"
									rg = wsh.GetRange(1, 15)
									rg.Value = "TA 305"
									rg = wsh.GetRange(1, 16)
									rg.Value = "Date MC"
									rg = wsh.GetRange(1, 17)
									rg.Value = "NumOrdre"
									rg = wsh.GetRange(1, 18)
									rg.Value = "NumTravail"
									rg = wsh.GetRange(1, 19)
									rg.Value = "Catégorie"
									rg = wsh.GetRange(1, 20)
									rg.Value = "RaceSujet"
									rg = wsh.GetRange(1, 21)
									rg.Value = "NumMere"
									rg = wsh.GetRange(1, 22)
									rg.Value = "NomMere"
									rg = wsh.GetRange(1, 23)
									rg.Value = "AgeMois"
									rg = wsh.GetRange(1, 24)
									rg.Value = "NomChepDet"
									rg = wsh.GetRange(1, 25)
									rg.Value = "Adr1ChepDet"
									rg = wsh.GetRange(1, 26)
									rg.Value = "Adr2ChepDet"
									rg = wsh.GetRange(1, 27)
									rg.Value = "CPostChepDet"
									rg = wsh.GetRange(1, 28)
									rg.Value = "DtDerniereIA"
								End If

								idx += 1
								rg = wsh.GetRange(idx, 1)
								' In R1C1 notation, C[16] and C[17] from column 1 are columns 17
								' (NumOrdre) and 18 (NumTravail). Order 12 with work number 0345
								' gives "12 - 0345".
								rg.FormulaR1C1 = "=CONCATENATE(R[0]C[16],"" - "",R[0]C[17])"
								rg = wsh.GetRange(idx, 2)
								' The birth date is written without any check. Date drops the time
								' part.
								rg.Value = bovin.DateNaissance.Date
								rg = wsh.GetRange(idx, 3)
								' A lactation number of zero or less leaves the cell blank.
								If (bovin.NumeroLactationEnCours > 0) Then rg.Value = bovin.NumeroLactationEnCours
								rg = wsh.GetRange(idx, 4)
								' CDate(Nothing) is the default date, used here as the no-date
								' marker, which leaves the cell empty.
								If (bovin.DateDernierVelage <> CDate(Nothing)) Then rg.Value = bovin.DateDernierVelage.Date
								rg = wsh.GetRange(idx, 5)
								' Text fields are title-cased and trimmed; null or empty values
								' leave the cell blank.
								If (Not String.IsNullOrEmpty(bovin.NomBovin)) Then rg.Value = bovin.NomBovin.ToTitleCase().Trim()
								rg = wsh.GetRange(idx, 6)
								If (bovin.NumeroCheptelDetenteur IsNot Nothing) Then rg.Value = bovin.NumeroCheptelDetenteur.Numero.Trim()
								rg = wsh.GetRange(idx, 7)
								If (Not String.IsNullOrEmpty(bovin.VilleCheptelDetenteur)) Then rg.Value = bovin.VilleCheptelDetenteur.ToTitleCase().Trim()
								rg = wsh.GetRange(idx, 8)
								' The national number is written without a null check, unlike the
								' holder number above.
								rg.Value = bovin.NumeroBovin.NumeroNational.Trim()
								rg = wsh.GetRange(idx, 9)
								If (Not String.IsNullOrEmpty(bovin.NomPere)) Then rg.Value = bovin.NomPere.ToTitleCase.Trim()
								rg = wsh.GetRange(idx, 10)
								If (Not String.IsNullOrEmpty(bovin.NomGrandPereMaternel)) Then rg.Value = bovin.NomGrandPereMaternel.ToTitleCase().Trim()
								' The performance type decides which of columns 11 to 16 are
								' filled; any other value leaves them blank. MCM writes the label
								' "MMC" in column 11, the best control production in column 13 and
								' the control date in column 16.
								Select Case bovin.TypePerformanceLaitiere
									Case "MCM"
										rg = wsh.GetRange(idx, 11)
										rg.Value = "MMC"
										rg = wsh.GetRange(idx, 13)
										If (bovin.PerfLaitProdMeilleurControle > 0) Then rg.Value = bovin.PerfLaitProdMeilleurControle
										rg = wsh.GetRange(idx, 16)
										If (bovin.PerfLaitDateControle <> CDate(Nothing)) Then rg.Value = bovin.PerfLaitDateControle.Date
									Case "MLM"
										rg = wsh.GetRange(idx, 11)
										' The lactation number is prefixed with M, so lactation 3
										' gives "M3".
										If (bovin.PerfLaitNumeroLactation > 0) Then rg.Value = "M{0}".ToFormatInvariant(bovin.PerfLaitNumeroLactation)
										rg = wsh.GetRange(idx, 12)
										' Duration is capped at 305: 0 gives an empty string, 280
										' gives the number 280, and 320 gives the text "305".
										If (bovin.PerfLaitDureeLactation = 0) Then
											rg.Value = String.Empty
										ElseIf (bovin.PerfLaitDureeLactation < 305) Then
											rg.Value = bovin.PerfLaitDureeLactation
										Else
											rg.Value = "305"
										End If
										rg = wsh.GetRange(idx, 13)
										If (bovin.PerfLaitProduction305Jours > 0) Then rg.Value = bovin.PerfLaitProduction305Jours
										rg = wsh.GetRange(idx, 14)
										If (bovin.PerfLaitTB305Jours > 0) Then rg.Value = bovin.PerfLaitTB305Jours
										rg = wsh.GetRange(idx, 15)
										If (bovin.PerfLaitTA305Jours > 0) Then rg.Value = bovin.PerfLaitTA305Jours
									' FV and MC copy the type code itself into column 11, then
									' fill the same columns as MCM.
									Case "FV", "MC"
										rg = wsh.GetRange(idx, 11)
										rg.Value = bovin.TypePerformanceLaitiere
										rg = wsh.GetRange(idx, 13)
										If (bovin.PerfLaitProdMeilleurControle > 0) Then rg.Value = bovin.PerfLaitProdMeilleurControle
										rg = wsh.GetRange(idx, 16)
										If (bovin.PerfLaitDateControle <> CDate(Nothing)) Then rg.Value = bovin.PerfLaitDateControle.Date
									' ML fills the same columns as MLM, but writes the lactation
									' number as a plain number without the M prefix.
									Case "ML"
										rg = wsh.GetRange(idx, 11)
										If (bovin.PerfLaitNumeroLactation > 0) Then rg.Value = bovin.PerfLaitNumeroLactation
										rg = wsh.GetRange(idx, 12)
										If (bovin.PerfLaitDureeLactation = 0) Then
											rg.Value = String.Empty
										ElseIf (bovin.PerfLaitDureeLactation < 305) Then
											rg.Value = bovin.PerfLaitDureeLactation
										Else
											rg.Value = "305"
										End If
										rg = wsh.GetRange(idx, 13)
										If (bovin.PerfLaitProduction305Jours > 0) Then rg.Value = bovin.PerfLaitProduction305Jours
										rg = wsh.GetRange(idx, 14)
										If (bovin.PerfLaitTB305Jours > 0) Then rg.Value = bovin.PerfLaitTB305Jours
										rg = wsh.GetRange(idx, 15)
										If (bovin.PerfLaitTA305Jours > 0) Then rg.Value = bovin.PerfLaitTA305Jours
								End Select
								rg = wsh.GetRange(idx, 17)
								' Columns 17 and 18 feed the formula in column 1, so moving them
								' would break that formula.
								rg.Value = bovin.NumeroOrdre
								rg = wsh.GetRange(idx, 18)
								' The leading apostrophe makes Excel store the value as text, so a
								' work number such as 0345 keeps its leading zero.
								rg.Value = "'" & bovin.NumeroTravail
								rg = wsh.GetRange(idx, 19)
								rg.Value = bovin.CodeCategorie
								rg = wsh.GetRange(idx, 20)
								' The race and the mother's number are dereferenced without a null
								' check.
								rg.Value = bovin.RaceSujet.CodeRace
								rg = wsh.GetRange(idx, 21)
								rg.Value = bovin.NumeroMere.NumeroNational.Trim()
								rg = wsh.GetRange(idx, 22)
								If (Not String.IsNullOrEmpty(bovin.NomMere)) Then rg.Value = bovin.NomMere.ToTitleCase.Trim()
								rg = wsh.GetRange(idx, 23)
								rg.Value = bovin.AgeMois
								rg = wsh.GetRange(idx, 24)
								If (Not String.IsNullOrEmpty(bovin.NomCheptelDetenteur)) Then rg.Value = bovin.NomCheptelDetenteur.ToTitleCase.Trim()
								rg = wsh.GetRange(idx, 25)
								If (Not String.IsNullOrEmpty(bovin.Adr1CheptelDetenteur)) Then rg.Value = bovin.Adr1CheptelDetenteur.ToTitleCase.Trim()
								rg = wsh.GetRange(idx, 26)
								If (Not String.IsNullOrEmpty(bovin.Adr2CheptelDetenteur)) Then rg.Value = bovin.Adr2CheptelDetenteur.ToTitleCase.Trim()
								rg = wsh.GetRange(idx, 27)
								If (Not String.IsNullOrEmpty(bovin.CodePostalCheptelDetenteur)) Then rg.Value = bovin.CodePostalCheptelDetenteur.Trim()
								rg = wsh.GetRange(idx, 28)
								' The last insemination date uses the same default-date test as
								' the other optional dates.
								If (bovin.DateDerniereIA <> CDate(Nothing)) Then rg.Value = bovin.DateDerniereIA.Date
							Next bovin

							' Saves to the full chosen path, informs the user, then jumps past the
							' error message.
							wb.SaveAs(fichier.FullName)
							UserMessage.MessageInformation("Génération du fichier terminée !", "Le fichier '{0}' des animaux a été constitué avec succés !", fichier.FullName)
							GoTo closeApp
						End If
					End Using
				End If
' Reached through the jump when no animals were loaded, or by falling through when app or wb is
' Nothing.
exitProc:
				UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins n'a pas été généré suite à une erreur !")
closeApp:
				' Quit runs on both the success and the error path, before the Using disposes app.
				app.Quit()
			End Using
		End Sub
#End Region	' Export

	End Class

End Namespace
