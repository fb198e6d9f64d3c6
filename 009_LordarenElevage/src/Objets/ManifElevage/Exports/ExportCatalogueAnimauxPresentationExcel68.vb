' Builds an Excel workbook listing the animals presented at an event for producing a catalogue,
' with one row per animal and a label row above each section. The constructor registers the export
' under its TypeExportManifestation value with a label and a description. The properties enable
' only the Excel route and supply the .xls extension, filter and dialog title, and
' OnShowSaveFileDialog proposes a default file name. ProcessExportExcel then receives the chosen
' group and target file, loads the animals, fills a single sheet, saves it and tells the user the
' outcome through message boxes.
Imports Lordaren.InterServices.Objets
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions
Imports System.IO

Namespace Objets.ManifElevage.Exports

    ''' <summary>
    ''' Serializable and paired with the info/context constructor and GetObjectData; the class
    ''' declares no fields of its own, so all state goes through BaseExportManifElevage.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ExportCatalogueAnimauxPresentationExcel68 : Inherits BaseExportManifElevage

#Region " Constructeurs "

        Public Sub New()
            MyBase.New(TypeExportManifestation.CatalogueAnimauxPresentation68, _
                       "68 - Liste des animaux en présentation pour catalogue", _
                       "Liste des bovins en présentation sous Excel pour la réalisation du catalogue.")
        End Sub

#Region " Code spécifique à la sérialisation "

        ''' <summary>
        ''' Deserialization constructor called by the runtime when it rebuilds the object; the base
        ''' constructor restores everything.
        ''' </summary>
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Rejects a missing writer before delegating; the class has nothing to write beyond what
        ''' the base writes.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

#End Region

#End Region

#Region " Accesseurs "

        Public Overrides ReadOnly Property Active() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportWord() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportExcel() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportOther() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property FileExtension() As String
            Get
                Return "xls"
            End Get
        End Property

        Public Overrides ReadOnly Property Filter() As String
            Get
                Return "Classeur Excel (*.xls)|*.xls"
            End Get
        End Property

        Public Overrides ReadOnly Property DialogTitle() As String
            Get
                Return "Enregistrer le fichier Excel des animaux sous ..."
            End Get
        End Property

#End Region

#Region " Fonctions "

        Protected Overrides Sub OnShowSaveFileDialog(ByVal e As ExportManifestationSaveDialogEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            ' Set before the base call, so the suggested name is already in the event arguments
            ' when the base handler runs.
            e.NomFichier = "Liste des animaux en présentation pour catalogue.xls"

            MyBase.OnShowSaveFileDialog(e)
        End Sub

        Protected Overrides Sub ProcessExportExcel(ByVal grp As Groupe, ByVal fichier As FileInfo)
            If (grp Is Nothing) Then Throw New ArgumentNullException("grp")
            If (fichier Is Nothing) Then Throw New ArgumentNullException("fichier")

            Dim evt = grp.Manifestation

            ' Quit is called near the end of this block, before the Using disposes the application
            ' wrapper.
            Using app As ExcelApplication = ExcelApplication.NewInstance
                app.OpenApplication(False)

                If (app IsNot Nothing) Then
                    Using book As ExcelWorkbook = app.NewWorkbook

                        If (book IsNot Nothing) Then

                            Dim wks = book.Feuilles.Item(0)
                            wks.Name = "Liste"

                            ' The all-groups pseudo group loads every animal of the event; any
                            ' other group loads only its own animals.
                            Dim bovins = If(grp.IsAllGroup, BovinPresenteCollection.Load(evt), BovinPresenteCollection.Load(grp))
                            ' An empty or missing list skips both writing and saving and falls
                            ' through to the error message, so no file is produced.
                            If Not (bovins Is Nothing OrElse bovins.Count = 0) Then

                                ' Sections sort in ascending order, and only DateNaissance is
                                ' descending, so the youngest animal comes first within a section;
                                ' animals with a null or empty NumeroSection sort before all
                                ' others.
                                Dim sortedBovins = From b0 In bovins Order By b0.NumeroSection, b0.DateNaissance Descending

                                ' index is the last row written: it starts on the header row and
                                ' is advanced before each label or animal row. Example: two
                                ' animals in section A then one in section B give the header on
                                ' row 1, label A on row 2, the animals on rows 3 and 4, label B on
                                ' row 5 and the last animal on row 6.
                                Dim index As Integer = 1
                                Dim range As ExcelRange
                                ' Section number of the last label written; an animal with an
                                ' empty section number leaves it unchanged and gets no label row.
                                Dim section As String = String.Empty
                                For Each bov In sortedBovins

                                    ' The header is written only on the first pass.
                                    If (index = 1) Then
                                        ' Ligne d'entete
                                        range = wks.GetRange(1, 1) : range.Value = "NOM"
                                        range = wks.GetRange(1, 2) : range.Value = "NUMERO"
                                        range = wks.GetRange(1, 3) : range.Value = "PERE"
                                        range = wks.GetRange(1, 4) : range.Value = "NAISSANCE"
                                        range = wks.GetRange(1, 5) : range.Value = "ELEVEUR"
                                        range = wks.GetRange(1, 6) : range.Value = "COMMUNE"
                                    End If

                                    index += 1

                                    ' A label row is inserted only when the section number differs
                                    ' from the previous label's, which relies on the sort keeping
                                    ' each section together.
                                    If Not String.IsNullOrEmpty(bov.NumeroSection) AndAlso bov.NumeroSection <> section Then
                                        range = wks.GetRange(index, 1) : range.Value = bov.LibelleSection
                                        section = bov.NumeroSection
                                        index += 1
                                    End If

                                    ' Each cell is filled only when its value exists and is left
                                    ' blank otherwise; text values are title-cased and trimmed.
                                    range = wks.GetRange(index, 1) : If Not String.IsNullOrEmpty(bov.NomBovin) Then range.Value = bov.NomBovin.ToTitleCase.Trim
                                    range = wks.GetRange(index, 2) : If (bov.NumeroBovin IsNot Nothing) Then range.Value = bov.NumeroBovin.NumeroNational
                                    range = wks.GetRange(index, 3) : If Not String.IsNullOrEmpty(bov.NomPere) Then range.Value = bov.NomPere.ToTitleCase.Trim
                                    ' Date.MinValue counts as an unknown birth date and leaves the
                                    ' cell empty.
                                    range = wks.GetRange(index, 4) : If (bov.DateNaissance <> Date.MinValue) Then range.Value = bov.DateNaissance
                                    range = wks.GetRange(index, 5) : If Not String.IsNullOrEmpty(bov.NomCheptelDetenteur) Then range.Value = bov.NomCheptelDetenteur.ToTitleCase.Trim
                                    range = wks.GetRange(index, 6) : If Not String.IsNullOrEmpty(bov.VilleCheptelDetenteur) Then range.Value = bov.VilleCheptelDetenteur.ToTitleCase.Trim

                                Next

                                ' Saved inside the workbook's Using block, before the workbook
                                ' wrapper is disposed and before the application quits.
                                book.SaveAs(fichier.FullName)

                                GallaTor.UI.Core.UserMessage.MessageInformation("Génération du fichier terminée !", "Le fichier '{0}' des animaux a été constitué avec succés !", fichier.FullName)
                            Else
                                GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins n'a pas été généré suite à une erreur !")
                            End If
                        Else
                            GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins n'a pas été généré suite à une erreur !")
                        End If
                    End Using
                Else
                    GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins n'a pas été généré suite à une erreur !")
                End If

                ' Reached on every branch, including the error ones, after the workbook block has
                ' closed.
                app.Quit()
            End Using
        End Sub

#End Region

    End Class

End Namespace
