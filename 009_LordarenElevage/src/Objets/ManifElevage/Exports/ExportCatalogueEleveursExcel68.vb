' Builds an Excel workbook for producing a catalogue, counting how many animals each breeder
' holding presents at an event. The constructor registers the export with its
' TypeExportManifestation value, label and description. The properties restrict the export to
' Excel with the .xls extension and filter, and OnShowSaveFileDialog proposes a default file name.
' ProcessExportExcel loads the animals of the chosen group or of the whole event and tallies them
' per holding in a dictionary. It then writes a title block, one sorted row per holding with its
' count and a final total, saves the file and tells the user the outcome.
Imports Lordaren.InterServices.Objets
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions
Imports System.IO

Namespace Objets.ManifElevage.Exports

    ''' <summary>
    ''' Declares no fields of its own, so both serialization routes simply hand over to
    ''' BaseExportManifElevage.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ExportCatalogueEleveursExcel68 : Inherits BaseExportManifElevage

#Region " Constructeurs "

        Public Sub New()
            MyBase.New(TypeExportManifestation.CatalogueEleveurs68, _
                       "68 - Liste des éleveurs participants au concours pour catalogue", _
                       "Liste des éleveurs participants au concours sous Excel pour la réalisation du catalogue.")
        End Sub

#Region " Code spécifique à la sérialisation "

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        ''' <summary>
        ''' Only guards against a missing writer; the base writes all serialized state.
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

            ' Assigned ahead of the base call so the base handler sees this name as the proposal.
            e.NomFichier = "Liste des éleveurs inscrits au concours pour catalogue.xls"

            MyBase.OnShowSaveFileDialog(e)
        End Sub

        Protected Overrides Sub ProcessExportExcel(ByVal grp As Groupe, ByVal fichier As FileInfo)
            If (grp Is Nothing) Then Throw New ArgumentNullException("grp")
            If (fichier Is Nothing) Then Throw New ArgumentNullException("fichier")

            Dim evt = grp.Manifestation

            Using app As ExcelApplication = ExcelApplication.NewInstance
                app.OpenApplication(False)

                If (app IsNot Nothing) Then
                    Using book As ExcelWorkbook = app.NewWorkbook

                        If (book IsNot Nothing) Then

                            Dim wks = book.Feuilles.Item(0)
                            wks.Name = "Liste"

                            ' Choosing between the whole event and a single group here decides
                            ' both which animals are counted and, later, which title block is
                            ' written.
                            Dim bovins = If(grp.IsAllGroup, BovinPresenteCollection.Load(evt), BovinPresenteCollection.Load(grp))
                            If Not (bovins Is Nothing OrElse bovins.Count = 0) Then

                                ' Maps a holding label to its number of animals, while bovCount
                                ' accumulates the overall total, which ends equal to the number of
                                ' animals loaded.
                                Dim dic As New Dictionary(Of String, Integer)
                                Dim bovCount As Integer = 0
                                For Each bov In bovins
                                    ' Holdings without a NumeroCheptelDetenteur share the prefix
                                    ' "00000000", so two such holdings with the same name and town
                                    ' merge into one row.
                                    Dim key = If(bov.NumeroCheptelDetenteur IsNot Nothing, bov.NumeroCheptelDetenteur.Numero, "00000000")
                                    ' The label starts with the holding number, so sorting the
                                    ' keys orders the rows by that number; name and town are
                                    ' trimmed so leading or trailing spaces do not split a holding
                                    ' into two keys.
                                    key = key & " " & bov.NomCheptelDetenteur.ToTitleCase.Trim & " - " & bov.VilleCheptelDetenteur.ToTitleCase.Trim
                                    If dic.ContainsKey(key) Then
                                        dic(key) += 1
                                    Else
                                        dic.Add(key, 1)
                                    End If

                                    bovCount += 1
                                Next

                                Dim index As Integer = 1
                                Dim keyList As List(Of String) = dic.Keys.ToList
                                ' List.Sort uses the default culture-aware string comparison over
                                ' the whole label text.
                                keyList.Sort()

                                For Each txt In keyList
                                    ' First pass only: writes the two title lines and the count
                                    ' column heading on rows 1 to 3, then moves index to row 4 for
                                    ' the first holding.
                                    If (index = 1) Then
                                        ' The whole-event export is titled after the event, and a
                                        ' single group is titled after its race.
                                        If grp.IsAllGroup Then
                                            wks.GetRange(1, 1).Value = evt.Titre.ToUpperInvariant
                                            wks.GetRange(2, 1).Value = "ELEVEURS INSCRITS"
                                        Else
                                            wks.GetRange(1, 1).Value = grp.RaceLibelleDetaille.ToUpperInvariant
                                            wks.GetRange(2, 1).Value = "ELEVEURS INSCRITS POUR LE CONCOURS " & grp.RaceLibelle
                                        End If
                                        wks.GetRange(3, 2).Value = "Nombre de bovins"
                                        index += 3
                                    End If

                                    wks.GetRange(index, 1).Value = txt
                                    wks.GetRange(index, 2).Value = dic(txt)
                                    index += 1
                                Next

                                ' Total written directly under the last holding. Example: holding
                                ' A with 2 animals and holding B with 1 give A on row 4, B on row
                                ' 5 and the total 3 in column 2 of row 6.
                                wks.GetRange(index, 2).Value = bovCount

                                book.SaveAs(fichier.FullName)

                                GallaTor.UI.Core.UserMessage.MessageInformation("Génération du fichier terminée !", "Le fichier '{0}' des éleveurs a été constitué avec succés !", fichier.FullName)
                            Else
                                GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des éleveurs n'a pas été généré suite à une erreur !")
                            End If
                        Else
                            GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des éleveurs n'a pas été généré suite à une erreur !")
                        End If
                    End Using
                Else
                    GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier Excel des bovins n'a pas été généré suite à une erreur !")
                End If

                ' Called on every branch once the workbook block has closed, before the
                ' application wrapper is disposed.
                app.Quit()
            End Using
        End Sub

#End Region

    End Class

End Namespace
