' Produces the catalogue list of animals entered in competition at an event, as a new Excel
' workbook with one header row, a heading row for each section and one row per animal. Animals
' come from one group or, for the all-groups group, from the whole event. They are sorted by
' section, order number, category and current lactation, then by birth date with the newest first.
' The overridden properties limit the export to .xls files through Excel and supply the dialog
' text, OnShowSaveFileDialog proposes a default file name, and ProcessExportExcel fills and saves
' the workbook for the group and file it is given. Serialization only forwards to the base class,
' since the class adds no fields.
Imports Lordaren.Elevage.Core
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.Office.Interop

Imports System.IO

Namespace Objets.ManifElevage.Exports
''' <summary>
''' Notion d'exportation de la manifestation dans un fichier d'extension *.xls (Excel 2003, ...).
''' </summary>
<Serializable> _
Public NotInheritable Class ExportCatalogueAnimauxExcel68
Inherits BaseExportManifElevage

#Region " Constructeur "
    ''' <summary>
    ''' Notion d'exportation des animaux inscrits pour catlogue.
	''' </summary>
    Public Sub New()
        ' Registers this export under the CatalogueAnimauxConcours68 kind with its label and
        ' description; no other setup is done.
        MyBase.New(TypeExportManifestation.CatalogueAnimauxConcours68, "68 - Liste des animaux en concours pour catalogue", "Liste des bovins en concours sous Excel pour la réalisation du catalogue.")
    End Sub
#End Region

#Region " Interface ISerializable "
    ''' <summary>
    ''' Constructeur utilisé pour la désérialisation de la classe.
    ''' </summary>
    ''' <param name="info"></param>
    ''' <param name="context"></param>
    ''' <remarks></remarks>
    Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
        ' Deserialization entry point for the runtime serializer; with no fields of its own, the
        ' class restores only what the base class reads.
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Sérialisation de la classe.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Security.SecurityCritical> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Only base data is written; a field added later must be written here and read back in the
        ' constructor above.
        MyBase.GetObjectData(info, context)
    End Sub
#End Region

#Region " Interface FastISerializable "
    ''' <summary>
    '''  Sérialisation des informations encapsulés de la classe dans un MemoryStream.
    ''' </summary>
    ''' <param name="writer">Mémoire</param>
    ''' <param name="context">Contexte pour la sérialisation. Utilisè dans le cas de classe parente ou de classe dépendante.</param>
    ''' <remarks></remarks>
    Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
        ' Null is rejected before delegating to the base class, so the exception names this
        ' argument.
        If (writer Is Nothing) Then Throw New ArgumentNullException("writer")
        'classe parente
        MyBase.InternalSerializeOwnedData(writer, context)
    End Sub

#End Region

#Region " Propriétés "
    ''' <summary>
    ''' Notion d'exportation active.
    ''' </summary>
    Public Overrides ReadOnly Property Active() As Boolean
        Get
            ' Always True, so the export is offered whenever exports are listed.
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Indique si l'exportation de la manifestation dans le format Word est possible.
    ''' </summary>
    Public Overrides ReadOnly Property CanExportWord() As Boolean
        Get
            ' Together with the other two capability flags, this leaves Excel as the single format
            ' this export accepts.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Indique si l'exportation de la manifestation dans le format Excel est possible.
    ''' </summary>
    Public Overrides ReadOnly Property CanExportExcel() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Indique si l'exportation de la manifestation dans un autre format est possible.
    ''' </summary>
    Public Overrides ReadOnly Property CanExportOther() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Extension du fichier à enregistrer.
    ''' </summary>
    Public Overrides ReadOnly Property FileExtension() As String
        Get
            ' The extension is given without a dot; it matches the default file name and the
            ' filter pattern.
            Return "xls"
        End Get
    End Property

    ''' <summary>
    ''' Filtre du fichier à enregistrer.
    ''' </summary>
    Public Overrides ReadOnly Property Filter() As String
        Get
            ' Save-dialog filter in the usual form: description, pipe, wildcard pattern.
            Return "Classeur Excel (*.xls)|*.xls"
        End Get
    End Property

    ''' <summary>
    ''' Titre du dialogue permettant d'enregistrer la manifestation exportée.
    ''' </summary>
    Public Overrides ReadOnly Property DialogTitle() As String
        Get
            Return "Enregistrer le fichier Excel des animaux sous ..."
        End Get
    End Property

#End Region

#Region " Méthodes "
    ''' <summary>
    ''' Evénement se produisant avant la demande du nom du fichier à sauvegarder.
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnShowSaveFileDialog(ByVal e As ExportManifestationSaveDialogEventArgs)
        ' Fails fast on a missing argument before the default name is set.
        If (e Is Nothing) Then Throw New ArgumentNullException("e")
        'le nom par défaut du fichier à enregistrer
        e.NomFichier = "Liste des animaux en concours pour catalogue.xls"
        ' The default name is set before the base handler runs, so it is already in place when the
        ' base class handles the event.
        MyBase.OnShowSaveFileDialog(e)
    End Sub

    ''' <summary>
    ''' Exportation de la manifestation sous Excel
    ''' </summary>
    ''' <param name="grp">Groupe à exporter dans Excel</param>
    ''' <param name="fichier">Fichier exporté</param>
    ''' <remarks></remarks>
    Protected Overrides Sub ProcessExportExcel(ByVal grp As Groupe, ByVal fichier As FileInfo)
        ' The group and the file are both required, and the checks run before any Excel instance
        ' is created.
        If (grp Is Nothing) Then Throw New ArgumentNullException("grp")
        If (fichier Is Nothing) Then Throw New ArgumentNullException("fichier")
        ' Used only when the group stands for the whole event.
        Dim manifestation As Evenement = grp.Manifestation
        'Exportation de la manifestation sous Excel
        Using application As GallaTor.Office.Interop.ExcelApplication = GallaTor.Office.Interop.ExcelApplication.NewInstance()
            ' If no Excel instance is available, the user gets the generic error message and no
            ' file is written.
            If (application IsNot Nothing) Then
                ' The application is opened before a workbook is created from it.
                application.OpenApplication(False)
                'Création d'un nouveau classeur
                Using classeur As GallaTor.Office.Interop.ExcelWorkbook = application.NewWorkbook()
                    ' If no workbook is returned, the user sees the error message; the application
                    ' is still quit afterwards.
                    If (classeur IsNot Nothing) Then
                        'On récupére la première feuille du classeur
                        Dim feuille As GallaTor.Office.Interop.ExcelWorksheet = classeur.Feuilles(0)
                        'on enregistre sous le nom de ...
                        feuille.Name = "Liste"

                        'Récupération des animaux pur rédaction
                        Dim bovins As BovinPresenteCollection
                        ' An all-groups group loads every animal of the event; any other group
                        ' loads only its own animals.
                        If (grp.IsAllGroup) Then bovins = BovinPresenteCollection.Load(manifestation) Else bovins = BovinPresenteCollection.Load(grp)
                        ' Nothing is saved when the list is missing or empty; only the error
                        ' message appears.
                        If (bovins Is Nothing OrElse bovins.Count = 0) Then
                            GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins n'a pas été généré suite à une erreur !")
                        Else
                            'Publication de tous les animaux pour catalogue
                            Dim compteur As Integer = 1
                            ' Reused for each cell; GetRange takes the row first and the column
                            ' second, and the header sits in row 1.
                            Dim range As ExcelRange
                            ' Section number of the last heading written; a new heading is added
                            ' only when this value changes.
                            Dim numSection As String = String.Empty
                            ' In a Visual Basic Order By clause each key has its own direction, so
                            ' Descending applies only to the birth date. Among animals with the
                            ' same section, order number, category and lactation number, the
                            ' youngest comes first.
                            For Each bovin As BovinPresente In From b As BovinPresente In bovins Order By b.NumeroSection, b.NumeroOrdre, b.CodeCategorie, b.NumeroLactationEnCours, b.DateNaissance Descending
                                'libellé des colonnes
                                If (compteur = 1) Then
                                    ' The header is written once, while compteur is still 1 on the
                                    ' first animal. The single-letter columns A to F hold labels
                                    ' such as "Père :" or ":" that are printed before the
                                    ' following value.
                                    range = feuille.GetRange(1, 1)
                                    range.Value = "N°"
                                    range = feuille.GetRange(1, 2)
                                    range.Value = "Nom"
                                    range = feuille.GetRange(1, 3)
                                    range.Value = "NomChepDet"
                                    range = feuille.GetRange(1, 4)
                                    range.Value = "VilleChepDet"
                                    range = feuille.GetRange(1, 5)
                                    range.Value = "Bovin"
                                    range = feuille.GetRange(1, 6)
                                    range.Value = "Née le"
                                    range = feuille.GetRange(1, 7)
                                    range.Value = "A"
                                    range = feuille.GetRange(1, 8)
                                    range.Value = "Père"
                                    range = feuille.GetRange(1, 9)
                                    range.Value = "B"
                                    range = feuille.GetRange(1, 10)
                                    range.Value = "GPM"
                                    range = feuille.GetRange(1, 11)
                                    range.Value = "Lact"
                                    range = feuille.GetRange(1, 12)
                                    range.Value = "Durée Lact"
                                    range = feuille.GetRange(1, 13)
                                    range.Value = "Lait 305"
                                    range = feuille.GetRange(1, 14)
                                    range.Value = "C"
                                    range = feuille.GetRange(1, 15)
                                    range.Value = "TB 305"
                                    range = feuille.GetRange(1, 16)
                                    range.Value = "D"
                                    range = feuille.GetRange(1, 17)
                                    range.Value = "TA 305"
                                    range = feuille.GetRange(1, 18)
                                    range.Value = "E"
                                    range = feuille.GetRange(1, 19)
                                    range.Value = "NumLactEnCours"
                                    range = feuille.GetRange(1, 20)
                                    range.Value = "F"
                                    range = feuille.GetRange(1, 21)
                                    range.Value = "DtDernierVelage"
                                End If
                                'on incrémente au fil du parcours
                                compteur += 1
                                'identification de chaque section
                                If (Not String.IsNullOrEmpty(bovin.NumeroSection)) AndAlso (bovin.NumeroSection <> numSection) Then
                                    ' Runs for a non-empty section number that differs from the
                                    ' last heading; AndAlso skips the comparison when the number
                                    ' is empty, so animals without a section get no heading.
                                    ' Example: the first animal in section 1 raises compteur from
                                    ' 1 to 2, the heading takes row 2, compteur becomes 3, and the
                                    ' animal row is 3.
                                    range = feuille.GetRange(compteur, 1)
                                    ' Only the section label is written here, with no numbering
                                    ' text added.
                                    range.Value = bovin.LibelleSection
                                    ' Stored so that later animals of the same section add no
                                    ' further heading.
                                    numSection = bovin.NumeroSection
                                    'on incrémente au fil du parcours
                                    compteur += 1
                                End If
                                ' The animal row sits at the current compteur, after any heading
                                ' row.
                                range = feuille.GetRange(compteur, 1)
                                ' The order number is written only when present, exactly as given.
                                If (Not String.IsNullOrEmpty(bovin.NumeroOrdre)) Then range.Value = bovin.NumeroOrdre
                                range = feuille.GetRange(compteur, 2)
                                ' Names are put in title case and trimmed, and empty names leave
                                ' the cell blank; the holder's name and town in columns 3 and 4
                                ' follow the same rule.
                                If (Not String.IsNullOrEmpty(bovin.NomBovin)) Then range.Value = bovin.NomBovin.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 3)
                                If (Not String.IsNullOrEmpty(bovin.NomCheptelDetenteur)) Then range.Value = bovin.NomCheptelDetenteur.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 4)
                                If (Not String.IsNullOrEmpty(bovin.VilleCheptelDetenteur)) Then range.Value = bovin.VilleCheptelDetenteur.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 5)
                                ' The national number is taken from the animal's number object
                                ' only when that object exists; otherwise the cell stays empty.
                                If (bovin.NumeroBovin IsNot Nothing) Then range.Value = bovin.NumeroBovin.NumeroNational
                                range = feuille.GetRange(compteur, 6)
                                ' MinValue marks a missing birth date and leaves the cell empty;
                                ' otherwise the full DateTime is written, including its time part.
                                If (bovin.DateNaissance <> DateTime.MinValue) Then range.Value = bovin.DateNaissance
                                range = feuille.GetRange(compteur, 7)
                                ' The label and the father's name share the same non-empty test,
                                ' so both cells fill or stay empty together; columns 9 and 10 do
                                ' the same for the maternal grandfather.
                                If (Not String.IsNullOrEmpty(bovin.NomPere)) Then range.Value = "Père :"
                                range = feuille.GetRange(compteur, 8)
                                If (Not String.IsNullOrEmpty(bovin.NomPere)) Then range.Value = bovin.NomPere.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 9)
                                If (Not String.IsNullOrEmpty(bovin.NomGrandPereMaternel)) Then range.Value = "GPM :"
                                range = feuille.GetRange(compteur, 10)
                                If (Not String.IsNullOrEmpty(bovin.NomGrandPereMaternel)) Then range.Value = bovin.NomGrandPereMaternel.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 11)
                                ' The short text of the milk performance type is written without
                                ' any check.
                                range.Value = bovin.LibelleCourtTypePerformanceLaitiere
                                range = feuille.GetRange(compteur, 12)
                                ' The lactation duration is written only when positive, so zero
                                ' leaves the cell empty rather than showing 0.
                                If (bovin.PerfLaitDureeLactation > 0) Then range.Value = bovin.PerfLaitDureeLactation
                                range = feuille.GetRange(compteur, 13)
                                'formattage la PerfLaitProdMeilleurControle si MC
                                If (bovin.TypePerformanceLaitiere = "MC" Or bovin.TypePerformanceLaitiere = "MCM") Then
                                    ' For types "MC" and "MCM", the cell is formatted "00.0" (at
                                    ' least two integer digits and one decimal), so 7.4 shows as
                                    ' 07.4; it receives the best-control production when that is
                                    ' positive.
                                    range.NumberFormat = "00.0"
                                    If (bovin.PerfLaitProdMeilleurControle > 0) Then
                                        range.Value = bovin.PerfLaitProdMeilleurControle
                                    End If
                                Else
                                    ' Other types show the 305-day production when it is positive,
                                    ' using the cell's default number format.
                                    If (bovin.PerfLaitProduction305Jours > 0) Then
                                        range.Value = bovin.PerfLaitProduction305Jours
                                    End If
                                End If
                                range = feuille.GetRange(compteur, 14)
                                ' The "TB :" label and its value share the same positive test.
                                If (bovin.PerfLaitTB305Jours > 0) Then
                                    range.Value = "TB :"
                                End If
                                range = feuille.GetRange(compteur, 15)
                                ' The "00.0" format is set whether or not a value follows, so an
                                ' empty cell still carries it; a value of 38.12 would display as
                                ' 38.1.
                                range.NumberFormat = "00.0"
                                If (bovin.PerfLaitTB305Jours > 0) Then
                                    range.Value = bovin.PerfLaitTB305Jours
                                End If
                                range = feuille.GetRange(compteur, 16)
                                ' The TA label and value are paired the same way as TB, in columns
                                ' 16 and 17.
                                If (bovin.PerfLaitTA305Jours > 0) Then
                                    range.Value = "TA :"
                                End If
                                range = feuille.GetRange(compteur, 17)
                                range.NumberFormat = "00.0"
                                If (bovin.PerfLaitTA305Jours > 0) Then
                                    range.Value = bovin.PerfLaitTA305Jours
                                End If

                                range = feuille.GetRange(compteur, 18)
                                ' Columns 18 to 20 together read "Vêlage N° 3 :" for a current
                                ' lactation of 3, and each cell is written only when that number
                                ' is positive.
                                If (bovin.NumeroLactationEnCours > 0) Then
                                    range.Value = "Vêlage N°"
                                End If
                                range = feuille.GetRange(compteur, 19)
                                If (bovin.NumeroLactationEnCours > 0) Then
                                    range.Value = bovin.NumeroLactationEnCours
                                End If
                                range = feuille.GetRange(compteur, 20)
                                If (bovin.NumeroLactationEnCours > 0) Then
                                    range.Value = ":"
                                End If
                                range = feuille.GetRange(compteur, 21)
                                ' The last calving date goes in column 21 unless it is MinValue,
                                ' which marks no recorded calving; this does not depend on the
                                ' lactation test above.
                                If (bovin.DateDernierVelage <> DateTime.MinValue) Then
                                    range.Value = bovin.DateDernierVelage
                                End If
                            Next

                            'enregistrement du fichier
                            classeur.SaveAs(fichier.FullName)
                            ' The full path of the saved file replaces the {0} placeholder.
                            GallaTor.UI.Core.UserMessage.MessageInformation("Génération du fichier terminée !", "Le fichier '{0}' des animaux a été constitué avec succés !", fichier.FullName)
                        End If
                    Else
                        ' Reached when NewWorkbook returns Nothing.
                        GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins n'a pas été généré suite à une erreur !")
                    End If
                End Using
            Else
                ' Reached when no Excel instance was created.
                GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins n'a pas été généré suite à une erreur !")
            End If
            ' Quit runs after the workbook's Using block has ended, on every path that finishes
            ' normally with an application instance. If an exception is thrown, Quit is skipped and
            ' only the Using disposal runs.
            If (application IsNot Nothing) Then application.Quit()
        End Using
    End Sub

#End Region
End Class
End Namespace
