' Builds a Word document that lists a show's presented animals for a quick prize list, and saves
' it to the file the user picked. For one breed group, or for every group of the event when the
' "all groups" pseudo-group is passed, it writes a centred group title. Under that title it writes
' a centred heading for each section, then one left-aligned line per animal in the section. Only
' Word output is offered: the Excel and other-format flags return False. A group with no sections,
' or a section with no animals, stops the export before saving, so no file is written.
Imports System.Drawing

Imports GallaTor.Extensions
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core

Namespace Objets.ManifElevage.Exports
    ''' <summary>Export de la liste des sujets présentés à une exposition sous Word par section (format1)</summary>
    <Serializable()> _
    Public NotInheritable Class ExportPalmaresWord67
        Inherits BaseExportManifElevage

#Region " Constructeur "
        ''' <summary>Create a new instance</summary>
        Public Sub New()
            ' The export type, menu label and description go to the base class, which stores this
            ' export's identity.
            MyBase.New(TypeExportManifestation.PalmaresWord67, _
                       "67 - Liste des animaux pour palmarès sous Word", _
                       "Liste des bovins par section pour réaliser un palmarès rapide sous Word.")
        End Sub
#End Region '"Constructeur"

#Region " Serialization "
        ''' <summary>
        ''' This is the binary deserialization path. The class has no fields of its own, so only
        ''' base state is restored.
        ''' </summary>
        Private Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context) ' Mandatory
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context) ' Mandatory
        End Sub

        ''' <summary>
        ''' Nothing of its own is written after the base data, which keeps the fast-serializer
        ''' stream identical to the base layout.
        ''' </summary>
        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            MyBase.InternalSerializeOwnedData(writer, context) ' Mandatory base call
        End Sub
#End Region '"Serialization"

#Region " Propriétés "
        ''' <summary>Indique si l'export sous Word est possible</summary>
        Public Overrides ReadOnly Property CanExportWord() As Boolean
            Get
                ' Word is the only target, so ProcessExportWord is the only export override.
                Return True
            End Get
        End Property

        ''' <summary>Indique si l'export sous Excel est possible</summary>
        Public Overrides ReadOnly Property CanExportExcel() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Indique si l'export sous un autre format est possible</summary>
        Public Overrides ReadOnly Property CanExportOther() As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>Extension du fichier à exporter</summary>
        Public Overrides ReadOnly Property FileExtension() As String
            Get
                ' "doc" agrees with the dialog filter and with the default name set in
                ' OnShowSaveFileDialog.
                Return "doc"
            End Get
        End Property

        ''' <summary>Filtre à utiliser dans la boite de dialogue de choix du fichier à exporter</summary>
        Public Overrides ReadOnly Property Filter() As String
            Get
                Return "Document Word (*.doc)|*.doc"
            End Get
        End Property

        ''' <summary>Titre de la boite de dialogue</summary>
        Public Overrides ReadOnly Property DialogTitle() As String
            Get
                Return "Enregistrer le fichier des animaux pour le palmarès sous ..."
            End Get
        End Property
#End Region '"Propriétés"

#Region " Méthodes "
        ''' <summary>
        ''' Prépare le dialogue de sauvegarde : définit le nom du fichier par défaut s'il est connu
        ''' </summary>
        ''' <param name="e">Arguments</param>
        Protected Overrides Sub OnShowSaveFileDialog(ByVal e As ExportManifestationSaveDialogEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")

            ' The proposed name is placed in e before the base call, so the base handling already
            ' sees it.
            e.NomFichier = "Liste des animaux pour le palmarès.doc"
            MyBase.OnShowSaveFileDialog(e)
        End Sub

        ''' <summary>Effectuer l'extraction Word</summary>
        ''' <param name="grp">Groupe de races visé</param>
        ''' <param name="fichier">emplacement du fichier à créer</param>
        Protected Overrides Sub ProcessExportWord( _
            ByVal grp As Groupe, ByVal fichier As System.IO.FileInfo)

            If grp Is Nothing Then Throw New ArgumentNullException("grp")
            If fichier Is Nothing Then Throw New ArgumentNullException("fichier")

            ' Using disposes the Word wrapper even if an exception escapes; an exception skips the
            ' explicit Quit at Fin.
            Using word As WordApplication = WordApplication.NewInstance()
                word.OpenApplication(False)
                Using doc As WordDocument = word.NewDocument
                    Dim grpcol As GroupeCollection
                    ' IsAllGroup is true when IdGroupe equals the pseudo-group id -99. In that
                    ' case all stored groups of the event are loaded. Otherwise a one-item
                    ' collection is built, so the loops below treat both cases alike.
                    If grp.IsAllGroup Then
                        grpcol = GroupeCollection.Load(grp.Manifestation)
                    Else
                        grpcol = GroupeCollection.NewInstance
                        grpcol.Add(grp)
                    End If
                    ' GroupeCollection.Load returns Nothing when its query yields no table. The
                    ' message is shown, then control falls through to Erreur.
                    If grpcol Is Nothing OrElse grpcol.Count = 0 Then
                        UserMessage.MessageCritical( _
                            "Pas de groupe de race défini", _
                            "Pour cette extraction, au moins un groupe doit être défini.")
                    Else
                        'Définition des marges
                        doc.HeaderDistance = 72
                        ' All six page distances get the same value, 72.
                        doc.FooterDistance = 72
                        doc.LeftMargin = 72
                        doc.RightMargin = 72
                        doc.TopMargin = 72
                        doc.BottomMargin = 72

                        'Définition des styles de paragraphe
                        Const TITRE_GROUPE_STYLE As String = "styRaces"
                        ' Each style name is passed again with every paragraph of its level.
                        Const TITRE_SECTION_STYLE As String = "stySections"
                        Const BOVIN_STYLE As String = "styBovin"

                        'Création des fontes utilisés pour le titre principal
                        Using fontRaces As New Font("Times New Roman", 26, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Point)
                            Using fontSections As New Font("Times New Roman", 20, FontStyle.Bold, GraphicsUnit.Point)
                                Using fontBovins As New Font("Times New Roman", 12, FontStyle.Regular, GraphicsUnit.Point)

                                    'Création du document Word en lui-même
                                    doc.Select() ' Activer le document

                                    ' Groups are written in collection order; GroupeCollection
                                    ' fills from its query without re-sorting.
                                    For Each grptrv As Groupe In grpcol
                                        doc.WriteParagraph( _
                                            grptrv.Titre, _
                                            TITRE_GROUPE_STYLE, _
                                            fontRaces, _
                                            TextAlign.Center, _
                                            12, 12)
                                        Dim sect As SectionCollection = SectionCollection.Load(grptrv, False)

                                        If sect Is Nothing OrElse sect.Count = 0 Then
                                            UserMessage.MessageCritical( _
                                                "Pas de section dans un groupe", _
                                                "Pour cette extraction, au moins une section doit être présente dans chaque groupe. Ce n'est pas le cas pour le groupe '{0}'", _
                                                grptrv.Titre)
                                            ' GoTo leaves the loops and the three font Using
                                            ' blocks, which still dispose the fonts. SaveAs is
                                            ' skipped, so the partly written document is never
                                            ' saved.
                                            GoTo Erreur
                                        End If
                                        For Each s As Section In sect
                                            ' The heading uses the section's NumOrdre converted by
                                            ' ToChiffresRomains, not its description.
                                            doc.WriteParagraph( _
                                                "SECTION " & s.NumOrdre.ToChiffresRomains(), _
                                                TITRE_SECTION_STYLE, _
                                                fontSections, _
                                                TextAlign.Center, _
                                                12, 12)
                                            ' Animals are loaded per section, so each section
                                            ' costs one more database load.
                                            Dim bovs As BovinPresenteCollection = BovinPresenteCollection.Load(s)
                                            If bovs Is Nothing OrElse bovs.Count = 0 Then
                                                UserMessage.MessageCritical( _
                                                    "Pas d'animaux dans une section", _
                                                    "Pour cette extraction, au moins un bovin doit être présent dans chaque section. Ce n'est pas le cas pour la section '{0} - {1}'", _
                                                    s.NumOrdre, _
                                                    s.Description)
                                                ' Same abort as an empty group: an error message,
                                                ' and no file saved.
                                                GoTo Erreur
                                            End If
                                            For Each b As BovinPresente In bovs
                                                ' Invariant formatting gives lines such as "N° 12
                                                ' Name (4567)   appartenant à Holder - Town". The
                                                ' spacing arguments 0 and 3 are much tighter than
                                                ' the 12 and 12 used for headings.
                                                doc.WriteParagraph( _
                                                    "N° {0}   {1} ({2})   appartenant à {3} - {4}".ToFormatInvariant( _
                                                        b.NumeroOrdre, b.NomBovin, b.NumeroTravail, b.NomCheptelDetenteur, b.VilleCheptelDetenteur), _
                                                    BOVIN_STYLE, _
                                                    fontBovins, _
                                                    TextAlign.Left, _
                                                    0, 3)
                                            Next
                                        Next
                                    Next

                                    'Enregistrer le document
                                    doc.SaveAs(fichier.FullName)
                                End Using
                            End Using
                        End Using

                        ' The success message is reached only after SaveAs has run.
                        UserMessage.MessageInformation( _
                            "Génération du fichier terminée !", _
                            "Le fichier '{0}' des animaux pour le palmarès a été constitué avec succés !", _
                            fichier.FullName)
                        ' Jumps past the error message. Fin lies outside the document's Using, so
                        ' the document is disposed before Word quits.
                        GoTo Fin
                    End If
' Reached by either GoTo Erreur, or by falling through after the "no group" message.
Erreur:
                    UserMessage.MessageInformation( _
                        "ERREUR !", _
                        "Le fichier du palmarès n'a pas été généré suite à une erreur !")
                End Using
' Every path without an exception ends here, so Word is quit after both success and abort.
Fin:
                word.Quit()
            End Using
        End Sub

#End Region '"Méthodes"

    End Class

End Namespace
