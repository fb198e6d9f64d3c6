' Writes a UTF-8 text file listing the exhibitors of an event for a catalogue, grouped under group
' titles. Only the other-format route is enabled, with a .txt extension, filter and proposed file
' name. ProcessExportOtherFormat opens the target file and hands the writer to LitRace, which
' decides which groups to cover and writes each title block. LitRace calls LitExposants for each
' group to write one entry per exhibitor, sorted by town and then by name. A False result from any
' step, or a failure while flushing, ends with an error message instead of the success message.
Imports Lordaren.InterServices.Objets
Imports GallaTor.Extensions
Imports System.IO
Imports System.Text

Namespace Objets.ManifElevage.Exports

    ''' <summary>
    ''' No fields of its own: serialization goes entirely through BaseExportManifElevage.
    ''' </summary>
    <Serializable()> _
    Public NotInheritable Class ExportExposantsEav : Inherits BaseExportManifElevage

#Region " Constructeurs "

        Public Sub New()
            MyBase.New(TypeExportManifestation.EavExposants, _
                       "E.A.V - Liste des exposants pour catalogue.", _
                       "Liste des exposants pour le catalogue réalisé par l'EAV.")
        End Sub

#Region " Code spécifique à la sérialisation "

        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub

        <Security.SecurityCritical()> _
        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
        End Sub

        Protected Overrides Sub InternalSerializeOwnedData(ByVal writer As GallaTor.FastSerializer.SerializationWriter, ByVal context As Object)
            If (writer Is Nothing) Then
                Throw New ArgumentNullException("writer")
            End If
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

#End Region

#End Region

#Region " Accesseurs "

        Public Overrides ReadOnly Property CanExportWord() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportExcel() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportOther() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property FileExtension() As String
            Get
                Return "txt"
            End Get
        End Property

        Public Overrides ReadOnly Property Filter() As String
            Get
                Return "Fichier texte (*.txt)|*.txt"
            End Get
        End Property

        Public Overrides ReadOnly Property DialogTitle() As String
            Get
                Return "Enregistrer le fichier des exposants sous ..."
            End Get
        End Property

#End Region

#Region " Fonctions "

        Protected Overrides Sub OnShowSaveFileDialog(ByVal e As ExportManifestationSaveDialogEventArgs)
            If (e Is Nothing) Then Throw New ArgumentNullException("e")

            ' Set before delegating so the base receives it as the suggested name.
            e.NomFichier = "EAV - Liste des exposants.txt"

            MyBase.OnShowSaveFileDialog(e)
        End Sub

        Protected Overrides Sub ProcessExportOtherFormat(ByVal grp As Groupe, ByVal fichier As FileInfo)
            If (grp Is Nothing) Then Throw New ArgumentNullException("grp")
            If (fichier Is Nothing) Then Throw New ArgumentNullException("fichier")

            Dim res As Boolean = False
            ' False makes the writer overwrite the file rather than append; Encoding.UTF8 makes it
            ' start the file with a byte-order mark.
            Using strFile As New IO.StreamWriter(fichier.FullName, False, Encoding.UTF8)
                res = LitRace(strFile, grp)

                ' Flush is attempted only when every group was written; its disposal and I/O
                ' exceptions are shown to the user and turn the result into a failure.
                If (res) Then
                    Try
                        strFile.Flush()

                    Catch ex As ObjectDisposedException
                        GallaTor.UI.Core.UserMessage.MessageException(ex)
                        res = False

                    Catch ex As IO.IOException
                        GallaTor.UI.Core.UserMessage.MessageException(ex)
                        res = False

                    End Try
                End If
            End Using

            ' Reported after the Using block, so the writer is already closed when the user sees
            ' the message.
            If (res) Then
                GallaTor.UI.Core.UserMessage.MessageInformation("Génération du fichier terminée !", "Le fichier '{0}' des exposants pour l'Est Agricole et Viticole a été constitué avec succés !", fichier.FullName)
            Else
                GallaTor.UI.Core.UserMessage.MessageInformation("ERREUR !", "Le fichier des exposants n'a pas été généré suite à une erreur !")
            End If
        End Sub

        Private Shared Function LitRace(ByRef strFile As IO.StreamWriter, ByVal grp As Groupe) As Boolean
            ' For the all-groups pseudo group, every group of the event is loaded; otherwise a new
            ' collection holds just the given group.
            Dim groupes As IList(Of Groupe)
            If grp.IsAllGroup Then
                groupes = GroupeCollection.Load(grp.Manifestation)
            Else
                groupes = GroupeCollection.NewInstance()
                groupes.Add(grp)
            End If

            ' With no groups at all, the exhibitors are written once for the whole event, without
            ' a title block.
            If (groupes Is Nothing OrElse groupes.Count = 0) Then
                If Not LitExposants(strFile, Groupe.AllGroup(grp.Manifestation)) Then Return False
            Else
                For Each item In groupes
                    ' Each group's title has two empty lines above it and two below it.
                    strFile.WriteLine(String.Empty)
                    strFile.WriteLine(String.Empty)
                    strFile.WriteLine(item.Titre)
                    strFile.WriteLine(String.Empty)
                    strFile.WriteLine(String.Empty)

                    ' Stops at the first group without exhibitors; groups written before it stay
                    ' in the file, and the caller reports an error.
                    If Not LitExposants(strFile, item) Then Return False
                Next
            End If

            Return True
        End Function

        Private Shared Function LitExposants(ByRef strFile As IO.StreamWriter, ByVal grp As Groupe) As Boolean
            Dim sb As New StringBuilder

            ' The all-groups pseudo group and any group whose CodeRace is "XX" both list every
            ' exhibitor of the event rather than those of the group.
            Dim exposants =
                If((grp.IsAllGroup Or grp.CodeRace = "XX"), ExposantCollection.Load(grp.Manifestation), ExposantCollection.Load(grp.Manifestation, grp))

            ' An empty group stops the export: the user is told which group is empty, and False
            ' propagates up through LitRace.
            If (exposants Is Nothing OrElse exposants.Count = 0) Then
                GallaTor.UI.Core.UserMessage.MessageCritical("Pas d'exposant dans un groupe", "Pour cette extraction, au moins un exposant (donc au moins un bovin) doit être présent dans chaque groupe. Ce n'est pas le cas pour le groupe '{0}'", grp.Titre)
                Return False
            End If

            ' Ordered by town first, then by holding name within each town.
            Dim qryEx = From ex In exposants Order By ex.VilleCheptelDetenteur, ex.NomCheptelDetenteur Select ex

            For Each ex In qryEx
                ' The builder is reused for every exhibitor, so it is cleared first.
                sb.Clear()
                sb.Append(ex.NomCheptelDetenteur.ToTitleCase & vbTab)
                sb.Append(ex.VilleCheptelDetenteur.ToTitleCase & RC)
                ' Each entry is the name and the town separated by a tab, with RC written both
                ' before and after it.
                strFile.Write(RC & sb.ToString)
            Next

            Return True
        End Function

#End Region

    End Class

End Namespace
