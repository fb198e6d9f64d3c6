' Builds an Excel workbook for a catalogue that lists cattle by breed group and section on one
' sheet. ProcessExportExcel starts Excel, creates a workbook, renames its first sheet and hands it
' to LitRace. LitRace calls LitSections for each group, and LitSections calls LitBovin for each
' section. All three pass a running row number down and get the next row number back. Any of them
' returns False or -1 when a group, section or animal list is empty, after showing a critical
' message, and the workbook is then left unsaved.
Imports GallaTor.Extensions
Imports GallaTor.Office
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports System.Runtime.Serialization

Namespace Objets.ManifElevage.Exports
    ''' <summary>
    ''' Export type that offers Excel output only. Its serialization constructor and overrides only
    ''' forward to the base class, since it adds no state of its own.
    ''' </summary>
    <Serializable()>
    Public NotInheritable Class ExportAnimauxEavXls
        Inherits BaseExportManifElevage

        ''' <summary>
        ''' Registers the export kind, its short title and its description with the base class.
        ''' Nothing else is set here.
        ''' </summary>
        Public Sub New()
            MyBase.New(TypeExportManifestation.EavAnimauxXls,
                       "E.A.V - Liste Excel des bovins pour catalogue.", "Liste des bovins par section pour le catalogue réalisé par l'EAV.")
        End Sub

        ''' <summary>
        ''' Deserialization constructor required by the ISerializable pattern that GetObjectData
        ''' belongs to. It restores only base state.
        ''' </summary>
        Private Sub New(info As SerializationInfo, context As StreamingContext)
            MyBase.New(info, context)
        End Sub

        <System.Security.SecurityCritical()>
        Public Overrides Sub GetObjectData(info As SerializationInfo, context As StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Fast-serializer hook. With no own fields, it only checks the writer and delegates, so
        ''' the written data is exactly the base's.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
            If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

        ''' <summary>
        ''' Of the three export flags, only CanExportExcel returns True, so Excel is the only output
        ''' this type advertises.
        ''' </summary>
        Public Overrides ReadOnly Property CanExportWord As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportExcel As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportOther As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property FileExtension As String
            Get
                Return "xls"
            End Get
        End Property

        ''' <summary>
        ''' Standard file-dialog filter of the form "label|pattern", matching the xls extension
        ''' above.
        ''' </summary>
        Public Overrides ReadOnly Property Filter As String
            Get
                Return "Fichier Excel (*.xls)|*.xls"
            End Get
        End Property

        Public Overrides ReadOnly Property DialogTitle As String
            Get
                Return "Enregistrer le fichier des animaux sous ..."
            End Get
        End Property

        ''' <summary>
        ''' The suggested file name is stored in e before the base call, so the value is already in
        ''' the event arguments when the base handles the dialog.
        ''' </summary>
        Protected Overrides Sub OnShowSaveFileDialog(e As ExportManifestationSaveDialogEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")
            e.NomFichier = "EAV - Liste des animaux.xls"
            MyBase.OnShowSaveFileDialog(e)
        End Sub

        ''' <summary>
        ''' Both arguments are checked first. All rows are then written into a new workbook, and it
        ''' is saved to fichier only if every level of the listing succeeded. Each outcome is
        ''' reported to the user: a success message, an error message, or the critical message
        ''' already shown by the writing methods.
        ''' </summary>
        Protected Overrides Sub ProcessExportExcel(grp As Objets.ManifElevage.Groupe, fichier As IO.FileInfo)
            If (grp Is Nothing) Then Throw New ArgumentNullException("grp")
            If (fichier Is Nothing) Then Throw New ArgumentNullException("fichier")
            Dim bOk As Boolean

            ' The Using blocks dispose the workbook and the Excel wrapper even when an exception
            ' escapes. Quit below runs only on the normal path.
            Using xlsApplication As ExcelApplication = ExcelApplication.NewInstance()
                xlsApplication.OpenApplication(False)

                If (xlsApplication IsNot Nothing) Then
                    Using xlsBook As ExcelWorkbook = xlsApplication.NewWorkbook()
                        If (xlsBook IsNot Nothing) Then
                            Dim xlsSheet As ExcelWorksheet = xlsBook.Feuilles.Item(0) ''0 = 1er onglet
                            xlsSheet.Name = "ListeAnimaux"  ''Renommage du 1er onglet.

                            ' When LitRace returns False, nothing is saved and no further message
                            ' is added here. The reason was already shown by LitRace, LitSections
                            ' or LitBovin.
                            bOk = LitRace(xlsSheet, grp)
                            If bOk Then
                                ' A failed save is shown as an exception message and turned into
                                ' bOk = False, so the generic error message follows instead of the
                                ' success one.
                                Try
                                    xlsBook.SaveAs(fichier.FullName)
                                Catch ex As Exception
                                    UserMessage.MessageException(ex)
                                    bOk = False
                                End Try

                                If (bOk) Then
                                    UserMessage.MessageInformation("Génération du fichier terminée !",
                                                                   "Le fichier '{0}' des animaux pour l'Est Agricole a été constitué avec succés !", fichier.FullName)
                                Else
                                    UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des animaux n'a pas été généré suite à une erreur !")
                                End If
                            End If
                        Else
                            UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des animaux n'a pas été généré suite à une erreur !")
                        End If
                    End Using
                Else
                    UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des animaux n'a pas été généré suite à une erreur !")
                End If

                ' Called on every normal path, whether or not the file was produced, before the
                ' wrapper is disposed.
                xlsApplication.Quit()
            End Using
        End Sub

        ''' <summary>
        ''' Chooses which groups to list. An "all groups" selection loads every group of the event.
        ''' Any other group is wrapped in a one-element collection, so the loop below handles both
        ''' cases the same way. Rows start at 1, as Excel rows do.
        ''' </summary>
        Private Shared Function LitRace(ByRef xlsSheet As ExcelWorksheet, grp As Groupe) As Boolean
            Dim iLine As Integer = 1
            Dim badhérentCollection As GroupeCollection

            If grp.IsAllGroup Then
                badhérentCollection = GroupeCollection.Load(grp.Manifestation)
            Else
                badhérentCollection = GroupeCollection.NewInstance()
                badhérentCollection.Add(grp)
            End If
            ' An empty or missing group list stops the export before anything is written.
            If badhérentCollection Is Nothing OrElse badhérentCollection.Count = 0 Then
                UserMessage.MessageCritical("Pas de groupe de race défini",
                                            "Pour cette extraction, au moins un groupe doit être défini.")
                Return False
            End If

            ' Each group starts on the row returned by the previous group. For example, if the
            ' first group ends with its next free row at 15, the second group's first title goes
            ' on row 15.
            For Each g As Groupe In badhérentCollection
                Dim nb As Integer = LitSections(xlsSheet, iLine, g)
                ' A negative value means a deeper level already showed its message, so LitRace
                ' only passes on the failure.
                If nb < 0 Then Return False

                iLine = nb
            Next
            Return True
        End Function

        ''' <summary>
        ''' Writes each section as a block. The block has a title row (group title in column 1, plus
        ''' "Section n" in column 10 for GL and VL), then a description row, then a blank row, then
        ''' a header row, then the animals. Trace: starting at row 1, the title is on 1, the
        ''' description on 2 and the header on 4. Three animals fill rows 5 to 7, and the next
        ''' section starts on row 9.
        ''' </summary>
        Private Shared Function LitSections(ByRef xlsSheet As ExcelWorksheet, iLine As Integer, grp As Groupe) As Integer
            Dim sectionCollection As SectionCollection = SectionCollection.Load(grp, False)
            If sectionCollection Is Nothing OrElse sectionCollection.Count = 0 Then
                UserMessage.MessageCritical("Pas de section définie",
                                            "Pour cette extraction, au moins une section doit être définie. Ce n'est pas le cas pour le groupe '{0}'", grp.Titre)
                Return -1
            End If

            For Each sect As Section In sectionCollection
                Dim strNomSection As String

                xlsSheet.GetRange(iLine, 1).Value = grp.Titre
                ' Only GL and VL sections get a numbered section label. Other categories get just
                ' the group title on this row.
                If (sect.CodeCategorie = "GL") Or (sect.CodeCategorie = "VL") Then
                    strNomSection = String.Concat("Section ", sect.NumOrdre.ToNumberInvariantString())
                    xlsSheet.GetRange(iLine, 10).Value = strNomSection
                End If
                iLine += 1

                xlsSheet.GetRange(iLine, 5).Value = sect.Description
                Select Case sect.CodeCategorie
                    Case "GL"
                        xlsSheet.GetRange(iLine, 10).Value = "Meilleure lactation de la mère (réf. 305 jours)"
                    Case "VL"
                        ' A VL section whose minimum lactation number is 1 or less gets no
                        ' subtitle in column 10.
                        If sect.NumeroLactationMinimum > 1 Then
                            xlsSheet.GetRange(iLine, 10).Value = "Meilleure lactation (réf. 305 jours)"
                        End If
                End Select
                iLine += 2

                ' GL sections and VL sections with a minimum lactation above 1 get the same nine
                ' headings in columns 2 to 10. Other VL sections have a single "Meilleur Contrôle"
                ' heading in column 5 and leave columns 6 to 8 untitled. Other categories write no
                ' headings, but the header row is still used.
                Select Case sect.CodeCategorie     ''Séquence des titres des colonnes
                    Case "GL"
                        xlsSheet.GetRange(iLine, 2).Value = "Nom"
                        xlsSheet.GetRange(iLine, 3).Value = "Parents"
                        xlsSheet.GetRange(iLine, 4).Value = "N° de lactation"
                        xlsSheet.GetRange(iLine, 5).Value = "Durée (jour)"
                        xlsSheet.GetRange(iLine, 6).Value = "Kg de lait"
                        xlsSheet.GetRange(iLine, 7).Value = "TB"
                        xlsSheet.GetRange(iLine, 8).Value = "TA"
                        xlsSheet.GetRange(iLine, 9).Value = "Date Naiss."
                        xlsSheet.GetRange(iLine, 10).Value = "Détenteur"
                    Case "VL"
                        If sect.NumeroLactationMinimum > 1 Then
                            xlsSheet.GetRange(iLine, 2).Value = "Nom"
                            xlsSheet.GetRange(iLine, 3).Value = "Parents"
                            xlsSheet.GetRange(iLine, 4).Value = "N° de lactation"
                            xlsSheet.GetRange(iLine, 5).Value = "Durée (jour)"
                            xlsSheet.GetRange(iLine, 6).Value = "Kg de lait"
                            xlsSheet.GetRange(iLine, 7).Value = "TB"
                            xlsSheet.GetRange(iLine, 8).Value = "TA"
                            xlsSheet.GetRange(iLine, 9).Value = "Date Naiss."
                            xlsSheet.GetRange(iLine, 10).Value = "Détenteur"
                        Else
                            xlsSheet.GetRange(iLine, 2).Value = "Nom"
                            xlsSheet.GetRange(iLine, 3).Value = "Parents"
                            xlsSheet.GetRange(iLine, 4).Value = "N° de lactation"
                            xlsSheet.GetRange(iLine, 5).Value = "Meilleur Contrôle"
                            xlsSheet.GetRange(iLine, 9).Value = "Date Naiss."
                            xlsSheet.GetRange(iLine, 10).Value = "Détenteur"
                        End If
                End Select

                ' LitBovin receives the header row and returns the last row it filled.
                Dim newLine = LitBovin(xlsSheet, iLine, sect)
                If newLine < 0 Then Return -1  ''cas d'erreur.

                ' Adding 2 leaves one blank row between the last animal and the next section's
                ' title.
                iLine = newLine + 2
            Next
            ' The returned row is the first free row after the trailing blank row, which LitRace
            ' uses for the next group.
            Return iLine
        End Function

        ''' <summary>
        ''' The row number is increased before each animal is written, so the first animal sits
        ''' directly under the header row. The last row written is returned: with two animals after
        ''' header row 4, it returns 6.
        ''' </summary>
        Private Shared Function LitBovin(ByRef xlsSheet As ExcelWorksheet, iLine As Integer, sect As Section) As Integer
            Dim bovinCollection As BovinPresenteCollection = BovinPresenteCollection.Load(sect)
            ' A section with no animals fails the whole export. The message names the section by
            ' its order number and description.
            If bovinCollection Is Nothing OrElse bovinCollection.Count = 0 Then
                UserMessage.MessageCritical("Pas de bovin dans une section",
                                            "Pour cette extraction, chaque section doit comporter au moins un bovin. Ce n'est pas le cas pour la section '{0} - {1}'.",
                                            sect.NumOrdre, sect.Description)
                Return -1
            End If

            For Each bovin As BovinPresente In bovinCollection
                Dim nomBovin As String
                Dim nomPere As String
                Dim nomMere As String

                iLine += 1
                nomBovin = bovin.NomBovin
                nomPere = bovin.NomPere
                nomMere = bovin.NomMere

                If String.IsNullOrEmpty(nomBovin) Then nomBovin = "          " ''Pour ajouter des espaces à gauche de la colonne.
                If String.IsNullOrEmpty(nomPere) Then nomPere = "          " ''Pour ajouter des espaces à gauche de la colonne.
                If String.IsNullOrEmpty(nomMere) Then nomMere = "          " ''Pour ajouter des espaces à gauche de la colonne.

                ' "XX" rows get name, parents, birth date and holder, but columns 4 to 8 are
                ' blanked. The only difference between the two branches is column 1: GL animals
                ' keep their order number, and all others get an empty cell.
                Select Case bovin.TypePerformanceLaitiere
                    Case "XX"
                        If (bovin.CodeCategorie = "GL") Then
                            xlsSheet.GetRange(iLine, 1).Value = bovin.NumeroOrdre
                            xlsSheet.GetRange(iLine, 2).Value = String.Concat(nomBovin.ToTitleCase(), RC, bovin.NumeroBovin.ToString())
                            xlsSheet.GetRange(iLine, 3).Value = String.Concat(nomPere.ToTitleCase(), RC, nomMere.ToTitleCase())
                            xlsSheet.GetRange(iLine, 4).Value = ""
                            xlsSheet.GetRange(iLine, 5).Value = ""
                            xlsSheet.GetRange(iLine, 6).Value = ""
                            xlsSheet.GetRange(iLine, 7).Value = ""
                            xlsSheet.GetRange(iLine, 8).Value = ""
                            xlsSheet.GetRange(iLine, 9).Value = bovin.DateNaissance
                            xlsSheet.GetRange(iLine, 10).Value =
                                String.Concat(bovin.NomCheptelDetenteur.ToTitleCase(), RC, bovin.VilleCheptelDetenteur.ToTitleCase())
                        Else
                            xlsSheet.GetRange(iLine, 1).Value = ""
                            xlsSheet.GetRange(iLine, 2).Value = String.Concat(nomBovin.ToTitleCase(), RC, bovin.NumeroBovin.ToString())
                            xlsSheet.GetRange(iLine, 3).Value = String.Concat(nomPere.ToTitleCase(), RC, nomMere.ToTitleCase())
                            xlsSheet.GetRange(iLine, 4).Value = ""
                            xlsSheet.GetRange(iLine, 5).Value = ""
                            xlsSheet.GetRange(iLine, 6).Value = ""
                            xlsSheet.GetRange(iLine, 7).Value = ""
                            xlsSheet.GetRange(iLine, 8).Value = ""
                            xlsSheet.GetRange(iLine, 9).Value = bovin.DateNaissance
                            xlsSheet.GetRange(iLine, 10).Value =
                                String.Concat(bovin.NomCheptelDetenteur.ToTitleCase(), RC, bovin.VilleCheptelDetenteur.ToTitleCase())
                        End If
                    ' Every other performance type fills the lactation columns. These values are
                    ' built in two passes over TypePerformanceLaitiere: the first sets the
                    ' duration and the 305-day figures, and the second adjusts the lactation
                    ' number and the production.
                    Case Else
                        xlsSheet.GetRange(iLine, 1).Value = bovin.NumeroOrdre
                        xlsSheet.GetRange(iLine, 2).Value = String.Concat(nomBovin.ToTitleCase(), RC, bovin.NumeroBovin.ToString())
                        xlsSheet.GetRange(iLine, 3).Value = String.Concat(nomPere.ToTitleCase(), RC, nomMere.ToTitleCase())

                        Dim strNumLact As String = bovin.PerfLaitNumeroLactation.ToNumberString()
                        Dim strDuree As String
                        Dim strProduction As String = String.Empty
                        Dim strTB As String = String.Empty
                        Dim strTP As String = String.Empty
                        ' For MC, FV and MMC, the production, TB and TA cells stay empty. Only the
                        ' fallback branch fills them.
                        Select Case bovin.TypePerformanceLaitiere
                            Case "MC"
                                ' Any comma produced by the formatting becomes a dot, so a best
                                ' control of 32,5 is written as 32.5. The same conversion is used
                                ' for the other one-decimal figures below.
                                strDuree = bovin.PerfLaitProdMeilleurControle.ToCustomString("#0.0").Replace(",", ".")
                            Case "FV"
                                strDuree = "Fraîche vêlée"
                            Case "MMC"
                                strDuree = String.Concat("Meilleur contrôle de la mère")
                            Case Else
                                ' The duration is capped at the 305-day reference: 320 days is
                                ' written as "305", and 280 days stays "280".
                                If (bovin.PerfLaitDureeLactation > 305) Then
                                    strDuree = "305"
                                Else
                                    strDuree = bovin.PerfLaitDureeLactation.ToNumberString()
                                End If
                                strProduction = bovin.PerfLaitProduction305Jours.ToCustomString("# ##0")
                                strTB = bovin.PerfLaitTB305Jours.ToCustomString("#0.0").Replace(",", ".")
                                strTP = bovin.PerfLaitTA305Jours.ToCustomString("#0.0").Replace(",", ".")
                        End Select

                        ' ML adds the current lactation on a second line, for example a lactation
                        ' number of 3 and a current lactation of 4 give "3", then "(4e)" on the
                        ' next line. MCM passes through the fallback above, so its production cell
                        ' holds the 305-day figure followed by the best control, joined with RC.
                        Select Case bovin.TypePerformanceLaitiere
                            Case "ML"
                                strNumLact = String.Concat(strNumLact, vbCrLf, "(", bovin.NumeroLactationEnCours.ToNumberString(), "e)")
                            Case "MCM"
                                strNumLact = String.Concat(strNumLact, vbCrLf, "1")
                                strProduction = String.Concat(strProduction, RC, bovin.PerfLaitProdMeilleurControle.ToCustomString("#0.0").Replace(",", "."))
                            Case "MC", "FV"
                                'Ras
                        End Select

                        ' Columns 4 to 10 are written in the same order as the header row laid out
                        ' in LitSections.
                        xlsSheet.GetRange(iLine, 4).Value = strNumLact
                        xlsSheet.GetRange(iLine, 5).Value = strDuree
                        xlsSheet.GetRange(iLine, 6).Value = strProduction
                        xlsSheet.GetRange(iLine, 7).Value = strTB
                        xlsSheet.GetRange(iLine, 8).Value = strTP
                        xlsSheet.GetRange(iLine, 9).Value = bovin.DateNaissance
                        xlsSheet.GetRange(iLine, 10).Value =
                            String.Concat(bovin.NomCheptelDetenteur.ToTitleCase(), RC, bovin.VilleCheptelDetenteur.ToTitleCase())
                End Select
            Next
            Return iLine
        End Function

    End Class
End Namespace
