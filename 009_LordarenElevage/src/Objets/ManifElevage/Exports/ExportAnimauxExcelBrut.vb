Imports System.IO
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports Lordaren.Elevage.Data
Imports Microsoft.Data.SqlClient

Namespace Objets.ManifElevage.Exports

	''' <summary>
	''' Classe permettant d'effectuer l'export brut des animaux d'une manifestation d'élevage vers Excel.
	''' </summary>
	<Serializable()>
	Public NotInheritable Class ExportAnimauxExcelBrut
		Inherits BaseExportManifElevage

#Region "Constructeurs"
		Public Sub New()
			MyBase.New(TypeExportManifestation.AnimauxExcelBrut, "Fichier brut - Liste des animaux sous Excel", "Liste des bovins sous Excel (Fichier brut).")
		End Sub
		''' <summary>
		''' Deserialization constructor. The serialization runtime calls it, so it must stay even
		''' though nothing in this class calls it.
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
			If (writer Is Nothing) Then Throw New ArgumentNullException("writer")

			MyBase.InternalSerializeOwnedData(writer, context)
		End Sub
#End Region	' Serialisation

#Region "Propriétés"
		''' <summary>
		''' Obtient un booléen indiquant si l'export Word peut-être effectué.
		''' </summary>
		''' <returns>Retourne toujours faux.</returns>
		Public Overrides ReadOnly Property CanExportWord() As Boolean
			Get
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
			If (e Is Nothing) Then Throw New ArgumentNullException("e")

			' Définit le nom du fichier par défaut.
			e.NomFichier = "Liste des animaux (Fichier brut).xls"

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

			Dim evt As Evenement = grp.Manifestation
			Using app As ExcelApplication = ExcelApplication.NewInstance()
				app.OpenApplication(False)
				If (app IsNot Nothing) Then
					Using wb As ExcelWorkbook = app.NewWorkbook()
						If (wb IsNot Nothing) Then
							' Obtient la feuille en fonction de l'index.
							Dim wsh As ExcelWorksheet = wb.Feuilles(0)
							wsh.Name = "Liste des animaux"

							Dim tblDonnees As DataTable
							Using worker As EdeDataWorker = EdeDataWorker.NewInstance()
								' The all-animals group is filtered on the event id and any other
								' group on its own id. Both queries sort by section, then birth
								' date, which fixes the row order in the sheet.
								If (grp.IsAllGroup) Then
									tblDonnees = worker.GetDataTable(Nothing, CommandType.Text, "SELECT * FROM ede.V_MANELEV_BOVIN_DONNEES WHERE (CdEvenement=@CdEvenement) ORDER BY CdSection ASC, DtNaiss ASC;", New SqlParameter("@CdEvenement", evt.IdEvenement))
								Else
									tblDonnees = worker.GetDataTable(Nothing, CommandType.Text, "SELECT * FROM ede.V_MANELEV_BOVIN_DONNEES WHERE (CdGroupe=@CdGroupe) ORDER BY CdSection ASC, DtNaiss ASC;", New SqlParameter("@CdGroupe", grp.IdGroupe))
								End If
							End Using

							' Only a missing table reports an error. An empty table still produces
							' a saved file holding just the header row.
							If (tblDonnees Is Nothing) Then GoTo exitProc
							' These identifier columns are left out of both the header row and the
							' data rows. Skipping them in both loops keeps each value under its
							' own header.
							Dim ignoredColumnNames = New HashSet(Of String) From {"IDBovin", "CdEvenement", "CdSection", "CdGroupe"}
							' String columns listed here are trimmed but not title-cased.
							Dim cpColumnNames = New HashSet(Of String) From {"CpBovin", "Categorie", "CpMere", "CpPere", "CpChepDet", "TypePerfLait", "UCRE", "UMAJ"}

							' Ecrit les noms des colonnes.
							Dim colIndex = 1
							Dim rowIndex = 1
							' colIndex advances only for written columns, so the sheet has no gaps
							' where ignored columns were.
							For Each col As DataColumn In tblDonnees.Columns
								If (ignoredColumnNames.Contains(col.ColumnName) = True) Then Continue For

								Dim rg As ExcelRange = wsh.GetRange(rowIndex, colIndex)
								rg.Value = col.ColumnName

								colIndex = colIndex + 1
							Next

							rowIndex = 2
							Dim index As Integer
							For Each row As DataRow In tblDonnees.Rows
								' Ecrit la ligne.
								colIndex = 1
								index = -1
								' ItemArray follows the order of Table.Columns, so index maps each
								' value back to its column name.
								For Each o As Object In row.ItemArray
									index = index + 1
									Dim col As DataColumn = row.Table.Columns(index)
									If (ignoredColumnNames.Contains(col.ColumnName) = True) Then Continue For

									Dim rg As ExcelRange = wsh.GetRange(rowIndex, colIndex)
									' Every string value gets a leading apostrophe so Excel stores
									' it as text. DBNull becomes an empty string through ToString.
									' Other types are written as the raw value.
									Select Case col.DataType.FullName
										Case "System.String"
											If (cpColumnNames.Contains(col.ColumnName) = True) Then
												rg.Value = "'" & o.ToString().Trim()
											Else
												rg.Value = "'" & o.ToString.ToTitleCase().Trim()
											End If
										Case Else
											rg.Value = o
									End Select

									colIndex = colIndex + 1
								Next o

								rowIndex = rowIndex + 1
							Next row

							wb.SaveAs(fichier.FullName)
							UserMessage.MessageInformation("Génération du fichier terminée !", "Le fichier '{0}' des animaux a été constitué avec succés !", fichier.FullName)
							GoTo closeApp
						End If
					End Using
				End If
exitProc:
				UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins n'a pas été généré suite à une erreur !")
closeApp:
				app.Quit()
			End Using
		End Sub
#End Region	' Export

	End Class

End Namespace
