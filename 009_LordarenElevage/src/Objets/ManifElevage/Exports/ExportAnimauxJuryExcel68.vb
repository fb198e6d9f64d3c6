' Builds the jury list for an event as a new Excel workbook. The animals of one group, or of the
' whole event when the group stands for all groups, are sorted by section and order number and
' written one row each under a single header row, with a heading row added whenever the section
' changes. The properties tell the shared BaseExportManifElevage machinery that only Excel output
' in .xls form is offered, and they supply the dialog title and file filter. OnShowSaveFileDialog
' proposes a default file name, and ProcessExportExcel takes the group and the chosen file and
' produces the workbook. The class keeps no state of its own, so both serialization paths only
' hand over to the base class.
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
Public NotInheritable Class ExportAnimauxJuryExcel68
Inherits BaseExportManifElevage

#Region " Constructeur "
    ''' <summary>
    ''' Notion d'exportation des animaux pour le cahier du jury.
	''' </summary>
    Public Sub New()
        ' Passes the export kind Jury68, its label and its description to the base class; these
        ' identify this export among the others, and nothing else is set up here.
        MyBase.New(TypeExportManifestation.Jury68, "68 - Liste des animaux pour jury sous Excel", "Liste des bovins pour jury sous Excel.")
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
        ' Deserialization constructor for the runtime serializer; it stays private because only
        ' the serializer calls it, and it restores nothing beyond what the base class reads.
        MyBase.New(info, context)
    End Sub

    ''' <summary>
    ''' Sérialisation de la classe.
    ''' </summary>
    ''' <remarks></remarks>
    <System.Security.SecurityCritical> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Writes only the base class data; any field added to this class must be written here and
        ' read back in the deserialization constructor, or it will be lost on a round trip.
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
        ' A null writer is rejected here before the base class is reached, so the exception names
        ' this argument.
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
            ' Always True, so this export is never treated as inactive.
            Return True
        End Get
    End Property


    ''' <summary>
    ''' Indique si l'exportation de la manifestation dans le format Word est possible.
    ''' </summary>
    Public Overrides ReadOnly Property CanExportWord() As Boolean
        Get
            ' Word and other formats are refused and Excel is accepted, so Excel is the only
            ' output route; ProcessExportExcel is the only export method this class overrides.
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
            ' The extension is given without a leading dot; it must agree with the default name
            ' set in OnShowSaveFileDialog and with the Filter pattern.
            Return "xls"
        End Get
    End Property

    ''' <summary>
    ''' Filtre du fichier à enregistrer.
    ''' </summary>
    Public Overrides ReadOnly Property Filter() As String
        Get
            ' Standard save-dialog filter syntax: the text shown to the user, a pipe, then the
            ' wildcard pattern that selects files.
            Return "Classeur Excel (*.xls)|*.xls"
        End Get
    End Property

    ''' <summary>
    ''' Titre du dialogue permettant d'enregistrer la manifestation exportée.
    ''' </summary>
    Public Overrides ReadOnly Property DialogTitle() As String
        Get
            Return "Enregistrer le fichier Excel des animaux pour le jury sous ..."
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
        ' A missing argument is rejected before anything is written into it.
        If (e Is Nothing) Then Throw New ArgumentNullException("e")
        'le nom par défaut du fichier à enregistrer
        e.NomFichier = "Liste des animaux pour jury.xls"
        ' The base handler runs after the default name is set, so it receives "Liste des animaux
        ' pour jury.xls" as the proposal.
        MyBase.OnShowSaveFileDialog(e)
    End Sub

    ''' <summary>
    ''' Exportation de la manifestation sous Excel
    ''' </summary>
    ''' <param name="grp">Groupe à exporter dans Excel</param>
    ''' <param name="fichier">Fichier exporté</param>
    ''' <remarks></remarks>
    Protected Overrides Sub ProcessExportExcel(ByVal grp As Groupe, ByVal fichier As System.IO.FileInfo)
        ' Both arguments are checked first, so nothing is started in Excel for an unusable call.
        If (grp Is Nothing) Then Throw New ArgumentNullException("grp")
        If (fichier Is Nothing) Then Throw New ArgumentNullException("fichier")
        ' Needed only when the group covers the whole event, because the animals are then loaded
        ' from the event rather than from the group.
        Dim manifestation As Evenement = grp.Manifestation
        'Exportation de la manifestation sous Excel
        Using application As GallaTor.Office.Interop.ExcelApplication = GallaTor.Office.Interop.ExcelApplication.NewInstance()
            ' When no Excel instance can be created, the user gets the generic error message and
            ' no file is written.
            If (application IsNot Nothing) Then
                ' The application is opened before any workbook is requested from it, since
                ' NewWorkbook goes through this instance.
                application.OpenApplication(False)
                'Création d'un nouveau classeur
                Using classeur As GallaTor.Office.Interop.ExcelWorkbook = application.NewWorkbook()
                    ' A failed workbook creation leads to the same error message, and Quit still
                    ' runs afterwards.
                    If (classeur IsNot Nothing) Then
                        'On récupére la première feuille du classeur
                        Dim feuille As ExcelWorksheet = classeur.Feuilles(0)
                        'on enregistre sous le nom de ...
                        feuille.Name = "Liste des animaux"

                        'Récupération des animaux pur rédaction
                        Dim bovins As BovinPresenteCollection
                        ' An all-groups group loads every animal presented at the event; any other
                        ' group loads only its own animals.
                        If (grp.IsAllGroup) Then bovins = BovinPresenteCollection.Load(manifestation) Else bovins = BovinPresenteCollection.Load(grp)
                        ' A missing or empty list produces the error message and skips SaveAs, so
                        ' no file is created for a group without animals.
                        If (bovins Is Nothing OrElse bovins.Count = 0) Then
                            GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins pour le jury n'a pas été généré suite à une erreur !")
                        Else
                            'Publication de tous les animaux pour jury
                            Dim compteur As Integer = 1
                            ' One range variable is reused for every cell; GetRange takes the row
                            ' first and the column second, and the header sits in row 1.
                            Dim range As ExcelRange
                            ' Holds the section number of the last heading written, so each run of
                            ' animals from the same section gets a single heading.
                            Dim numSection As String = String.Empty
                            ' Animals are sorted by section, then by order number within each
                            ' section.
                            For Each bovin As BovinPresente In From b As BovinPresente In bovins Order By b.NumeroSection, b.NumeroOrdre
                                'libellé des colonnes
                                If (compteur = 1) Then
                                    ' The header row is written only for the first animal, while
                                    ' compteur is still 1. The single-letter columns A to E hold
                                    ' printed labels such as "Père :" that come before the value
                                    ' in the next column.
                                    range = feuille.GetRange(1, 1)
                                    range.Value = "N° cat-N° travail"
                                    range = feuille.GetRange(1, 2)
                                    range.Value = "Date Naissance"
                                    range = feuille.GetRange(1, 3)
                                    range.Value = "Rang de vêlage"
                                    range = feuille.GetRange(1, 4)
                                    range.Value = "Dernier Vêlage"
                                    range = feuille.GetRange(1, 5)
                                    range.Value = "Nom"
                                    range = feuille.GetRange(1, 6)
                                    range.Value = "Eleveur"
                                    range = feuille.GetRange(1, 7)
                                    range.Value = "Commune"
                                    range = feuille.GetRange(1, 8)
                                    range.Value = "Bovin"
                                    range = feuille.GetRange(1, 9)
                                    range.Value = "mère"
                                    range = feuille.GetRange(1, 10)
                                    range.Value = "A"
                                    range = feuille.GetRange(1, 11)
                                    range.Value = "Père"
                                    range = feuille.GetRange(1, 12)
                                    range.Value = "B"
                                    range = feuille.GetRange(1, 13)
                                    range.Value = "GPM"
                                    range = feuille.GetRange(1, 14)
                                    range.Value = "Lact"
                                    range = feuille.GetRange(1, 15)
                                    range.Value = "Durée Lact"
                                    range = feuille.GetRange(1, 16)
                                    range.Value = "Lait 305"
                                    range = feuille.GetRange(1, 17)
                                    range.Value = "C"
                                    range = feuille.GetRange(1, 18)
                                    range.Value = "TB 305"
                                    range = feuille.GetRange(1, 19)
                                    range.Value = "D"
                                    range = feuille.GetRange(1, 20)
                                    range.Value = "TA 305"
                                    range = feuille.GetRange(1, 21)
                                    range.Value = "E"
                                End If
                                'on incrémente au fil du parcours
                                compteur += 1
                                'identification de chaque section
                                If (numSection <> bovin.NumeroSection) And (Not String.IsNullOrEmpty(bovin.NumeroSection)) Then
                                    ' Reached when the animal has a non-empty section number that
                                    ' differs from the previous heading; because animals are
                                    ' sorted by section, each section gets one heading. Example:
                                    ' the first animal of section 2 takes compteur from 1 to 2,
                                    ' the heading goes in row 2, compteur becomes 3, and the
                                    ' animal lands in row 3.
                                    range = feuille.GetRange(compteur, 1)
                                    ' Section "1" gives "1ère section : " followed by the section
                                    ' label; any other number, say "3", gives "3ème section : "
                                    ' followed by the label.
                                    range.Value = If(bovin.NumeroSection = "1", "1ère section : " & bovin.LibelleSection, bovin.NumeroSection & "ème section : " & bovin.LibelleSection)
                                    ' The section is remembered so that the following animals of
                                    ' the same section add no heading.
                                    numSection = bovin.NumeroSection
                                    'on incrémente au fil du parcours
                                    compteur += 1
                                End If
                                ' Animal row; compteur now points past the header and past any
                                ' section heading just written.
                                range = feuille.GetRange(compteur, 1)
                                ' The leading apostrophe makes Excel keep the cell as text, so
                                ' order 12 with work number 0345 appears as "12 - 0345" and is
                                ' never converted to a number or a date.
                                range.Value = "'" & bovin.NumeroOrdre & " - " & bovin.NumeroTravail
                                range = feuille.GetRange(compteur, 2)
                                ' Taking the Date part drops any time of day, so the cell holds
                                ' only the birth day.
                                range.Value = bovin.DateNaissance.Date
                                range = feuille.GetRange(compteur, 3)
                                ' Zero or negative lactation numbers are written as a Short zero,
                                ' so the calving rank column always holds a number.
                                range.Value = If(bovin.NumeroLactationEnCours > 0, bovin.NumeroLactationEnCours, 0S)
                                range = feuille.GetRange(compteur, 4)
                                ' DateTime.MinValue marks an unknown last calving; the cell is
                                ' then left empty instead of showing that sentinel date.
                                If (bovin.DateDernierVelage <> DateTime.MinValue) Then range.Value = bovin.DateDernierVelage.Date
                                range = feuille.GetRange(compteur, 5)
                                ' Names are converted to title case and then trimmed, and empty
                                ' names leave the cell blank; the holder's name and town in the
                                ' next two columns follow the same rule.
                                If (Not String.IsNullOrEmpty(bovin.NomBovin)) Then range.Value = bovin.NomBovin.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 6)
                                If (Not String.IsNullOrEmpty(bovin.NomCheptelDetenteur)) Then range.Value = bovin.NomCheptelDetenteur.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 7)
                                If (Not String.IsNullOrEmpty(bovin.VilleCheptelDetenteur)) Then range.Value = bovin.VilleCheptelDetenteur.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 8)
                                ' The full animal number and mother number are written as
                                ' provided, with no emptiness check.
                                range.Value = bovin.NumeroBovinComplet
                                range = feuille.GetRange(compteur, 9)
                                range.Value = bovin.NumeroMereComplet
                                range = feuille.GetRange(compteur, 10)
                                ' The "Père :" label appears only when a father's name is present.
                                If (Not String.IsNullOrEmpty(bovin.NomPere)) Then range.Value = "Père :"
                                range = feuille.GetRange(compteur, 11)
                                range.Value = bovin.NomPere.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 12)
                                ' The maternal grandfather follows the same pattern, with the
                                ' label in column 12 and the name in column 13.
                                If (Not String.IsNullOrEmpty(bovin.NomGrandPereMaternel)) Then range.Value = "GPM :"
                                range = feuille.GetRange(compteur, 13)
                                range.Value = bovin.NomGrandPereMaternel.ToTitleCase().Trim()
                                range = feuille.GetRange(compteur, 14)
                                ' The short text of the milk performance type goes in the "Lact"
                                ' column.
                                range.Value = bovin.LibelleCourtTypePerformanceLaitiere
                                range = feuille.GetRange(compteur, 15)
                                ' As with the calving rank, a non-positive lactation duration is
                                ' written as zero.
                                range.Value = If(bovin.PerfLaitDureeLactation > 0, bovin.PerfLaitDureeLactation, 0S)
                                range = feuille.GetRange(compteur, 16)
                                'formattage la PerfLaitProdMeilleurControle si MC
                                Select Case bovin.TypePerformanceLaitiere
                                    ' For types "MC" and "MMC", the "Lait 305" column shows the
                                    ' best-control production; a value of zero or below leaves the
                                    ' cell empty.
                                    Case "MC", "MMC"
                                        If (bovin.PerfLaitProdMeilleurControle > 0) Then
                                            range.Value = bovin.PerfLaitProdMeilleurControle
                                        End If
                                    Case Else
                                        ' Every other type shows the 305-day production, again
                                        ' only when it is positive.
                                        If (bovin.PerfLaitProduction305Jours > 0) Then
                                            range.Value = bovin.PerfLaitProduction305Jours
                                        End If
                                End Select
                                range = feuille.GetRange(compteur, 17)
                                ' The fat-content label and its value share the same positive
                                ' test, so they appear or stay empty together; TA follows the same
                                ' rule in columns 19 and 20.
                                If (bovin.PerfLaitTB305Jours > 0) Then
                                    range.Value = "TB :"
                                End If
                                range = feuille.GetRange(compteur, 18)
                                If (bovin.PerfLaitTB305Jours > 0) Then
                                    range.Value = bovin.PerfLaitTB305Jours
                                End If
                                range = feuille.GetRange(compteur, 19)
                                If (bovin.PerfLaitTA305Jours > 0) Then
                                    range.Value = "TA :"
                                End If
                                range = feuille.GetRange(compteur, 20)
                                If (bovin.PerfLaitTA305Jours > 0) Then
                                    range.Value = bovin.PerfLaitTA305Jours
                                End If
                                range = feuille.GetRange(compteur, 21)
                                ' Only the "Vêlage N°" label is written in column 21, and only
                                ' when the current lactation number is positive.
                                If (bovin.NumeroLactationEnCours > 0) Then
                                    range.Value = "Vêlage N°"
                                End If
                            Next

                            'enregistrement du fichier
                            classeur.SaveAs(fichier.FullName)
                            ' The {0} placeholder receives the full path of the saved file.
                            GallaTor.UI.Core.UserMessage.MessageInformation("Génération du fichier terminée !", "Le fichier '{0}' des animaux pour le jury a été constitué avec succés !", fichier.FullName)
                        End If
                    Else
                        ' Reached when NewWorkbook returns Nothing.
                        GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins pour le jury n'a pas été généré suite à une erreur !")
                    End If
                End Using
            Else
                ' Reached when no Excel instance could be created.
                GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins pour le jury n'a pas été généré suite à une erreur !")
            End If
            ' Quit is called after the workbook has been disposed, on the success path and on both
            ' message-only failure paths, so Excel is closed before the wrapper itself is
            ' disposed.
            If (application IsNot Nothing) Then application.Quit()
        End Using
    End Sub

#End Region
End Class
End Namespace
