Imports System.IO
Imports System.Runtime.Serialization
Imports System.Security
Imports System.Text
Imports GallaTor.FastSerializer
Imports Lordaren.Elevage.Core.Enums
Imports GallaTor.Extensions
Imports GallaTor.UI.Core

Namespace Objets.ManifElevage.Exports

    ''' <summary>Classe d'export pour une requête tierce : liste des animaux pour l'Est Agricole.</summary>
    <Serializable()>
    Public NotInheritable Class ExportAnimauxEav
        Inherits BaseExportManifElevage

#Region " Constructeurs "

        Public Sub New()
            MyBase.New(TypeExportManifestation.EavAnimaux, "E.A.V - Liste (*.txt) des bovins pour catalogue.", "Liste des bovins par section pour le catalogue réalisé par l'EAV.")
        End Sub

        ''' <summary>Constructeur protégé et sécurisé nécessaire à la désérialisation de l'objet lors d'un StandAlone serialization.</summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks>Le constructeur doit protégé (ou privé) pour les futures classes dérivées</remarks>
        Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            MyBase.New(info, context)
        End Sub

#End Region

#Region " StandAlone Serialization "

        ''' <summary>Lors de l'implémentation de l'ISerializable dans une classe dérivée de BaseExportManifestation et pour des raisons de sécurité, il est obligatoire de surcharger la méthode GetObjectData.</summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks>La méthode doit obligatoirement déclarée pour une classe scellée avec le modifier Overrides, pour les autres, NotOverridable Overrides.</remarks>
        <SecurityCritical()>
        Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' The class declares no fields of its own, so the base data is all there is to store.
            MyBase.GetObjectData(info, context)
        End Sub

#End Region

#Region " FastSerializer Serialization "

        ''' <summary>Sérialise les propriétés internes et les objets possédés de la classe.</summary>
        ''' <param name="writer">Writer propre utilisé pour la sérialisation des propriétés internes et des objets possédés</param>
        ''' <param name="context">Paramètre de contexte de sérializatoin non utilisé dans cette implémentation</param>
        Protected Overrides Sub InternalSerializeOwnedData(writer As SerializationWriter, context As Object)
            ' The writer is checked before the base call, so a null writer fails here with the
            ' parameter name.
            If writer Is Nothing Then Throw New ArgumentNullException("writer")
            ' [OBLIGATOIRE] Cette opération doit être la première et, en fonction des classes, est soit obligatoire (classe de premier niveau directement dérivée de BaseExportManifestation) soit hérité (toutes les autres classes dérivées de BaseExportManifestation)
            MyBase.InternalSerializeOwnedData(writer, context)
        End Sub

#End Region

#Region " Export Methods "

        ''' <summary>
        ''' Only the "other format" export is offered. Word and Excel exports are switched off here.
        ''' </summary>
        Public Overrides ReadOnly Property CanExportWord As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportExcel As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property CanExportOther As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property FileExtension As String
            Get
                Return "txt"
            End Get
        End Property

        Public Overrides ReadOnly Property Filter As String
            Get
                Return "Fichier texte (*.txt)|*.txt"
            End Get
        End Property

        Public Overrides ReadOnly Property DialogTitle As String
            Get
                Return "Enregistrer le fichier des animaux sous ..."
            End Get
        End Property

        Protected Overrides Sub OnShowSaveFileDialog(e As ExportManifestationSaveDialogEventArgs)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            ' The default file name is set before the base class shows the dialog, so the user
            ' starts from this name.
            e.NomFichier = "EAV - Liste des animaux.txt"
            MyBase.OnShowSaveFileDialog(e)
        End Sub

        Protected Overrides Sub ProcessExportOtherFormat(grp As Groupe, fichier As FileInfo)
            If grp Is Nothing Then Throw New ArgumentNullException("grp")
            If fichier Is Nothing Then Throw New ArgumentNullException("fichier")
            Dim result As Boolean
            ' The file is overwritten, not appended to, and Encoding.UTF8 writes a byte-order mark
            ' at the start. The file is created before any check runs, so a stopped export leaves
            ' whatever was already written.
            Using strFile As New StreamWriter(fichier.FullName, False, System.Text.Encoding.UTF8)
                ' ------------------------------------------------------------------------------------------------------------------------
                result = LitRace(strFile, grp)
                ' ------------------------------------------------------------------------------------------------------------------------
                If result Then
                    Try
                        ' A flush failure is caught here and shown as a message, and the export is
                        ' then reported as failed.
                        strFile.Flush()
                    Catch ex1 As ObjectDisposedException
                        UserMessage.MessageException(ex1)
                        result = False
                    Catch ex2 As IOException
                        UserMessage.MessageException(ex2)
                        result = False
                    End Try
                End If
            End Using
            ' Success and failure are both reported through the information message. Failure is
            ' marked only by its title.
            If result = True Then
                UserMessage.MessageInformation("Génération du fichier terminée !", "Le fichier '{0}' des animaux pour l'Est Agricole a été constitué avec succés !", fichier.FullName)
            Else
                UserMessage.MessageInformation("ERREUR !", "Le fichier des animaux n'a pas été généré suite à une erreur !")
            End If
        End Sub

        Private Shared Function LitRace(ByRef strFile As StreamWriter, ByVal grp As Groupe) As Boolean
            Dim groupes As IList(Of Groupe)
            ' With the "all groups" entry, every group of the show is exported. Otherwise only the
            ' selected group is exported, wrapped in a one-item list.
            If (grp.IsAllGroup) Then
                groupes = GroupeCollection.Load(grp.Manifestation)
            Else
                groupes = GroupeCollection.NewInstance
                groupes.Add(grp)
            End If
            ' Without any group there is nothing to export, so the user is told and no group
            ' heading is written.
            If groupes Is Nothing OrElse groupes.Count = 0 Then
                UserMessage.MessageCritical("Pas de groupe de race défini", "Pour cette extraction, au moins un groupe doit être défini.")
                Return False
            End If
            For Each unGroupe As Groupe In groupes
                ' Two empty lines before and after each group title separate the groups in the
                ' catalogue.
                strFile.WriteLine(String.Empty)
                strFile.WriteLine(String.Empty)
                strFile.WriteLine(unGroupe.Titre)
                strFile.WriteLine(String.Empty)
                strFile.WriteLine(String.Empty)
                ' The first group that fails stops the whole export. Groups already written stay
                ' in the file.
                If Not LitSections(strFile, unGroupe) Then Return False

            Next
            Return True
        End Function

        Private Shared Function LitSections(ByRef strFile As StreamWriter, ByVal grp As Groupe) As Boolean
            Dim line As StringBuilder = New StringBuilder
            ' Animals are not loaded with the sections. LitBovin loads them one section at a time.
            Dim sections As SectionCollection = SectionCollection.Load(grp, False) ' Pas de load automatique des bovins

            ' ------------------------------------------------------------------------------------------------------------------------
            ' S'il n'y a pas de sections, pas de bovin, rien à imprimer !
            ' ------------------------------------------------------------------------------------------------------------------------
            If (sections Is Nothing OrElse sections.Count = 0) Then
                ' A group without sections stops the export. The group title has already been
                ' written at this point.
                UserMessage.MessageCritical("Pas de section définie", "Pour cette extraction, au moins une section doit être définie. Ce n'est pas le cas pour le groupe '{0}'", grp.Titre)
                Return False
            End If

            ' ------------------------------------------------------------------------------------------------------------------------
            ' Lecture de toutes les sections du ... niveau
            ' ------------------------------------------------------------------------------------------------------------------------
            For Each sect As Section In sections
                ' Only GL and VL sections get a "Section n" title line. Sections of any other
                ' category are still exported.
                If sect.CodeCategorie = "GL" Or sect.CodeCategorie = "VL" Then
                    line.Clear()
                    line.Append(RC)
                    line.Append("Section " & sect.NumOrdre.ToNumberInvariantString & vbTab)
                    line.Append(sect.Description & RC)
                    line.Append(RC)
                    strFile.Write(line.ToString)
                End If

                ' ------------------------------------------------------------------------------------------------------------------------
                ' l'en tête des bêtes est imprimé soit :
                '   primipare   = meilleure lactation de la mère
                '   multipare   = meilleure lactation
                ' ------------------------------------------------------------------------------------------------------------------------
                line.Clear()
                Select Case sect.CodeCategorie
                    Case "GL"
                        line.Append("Meilleure lactation de la mère (réf. 305 jours)" & vbCrLf)
                        line.Append(vbTab)
                        line.Append("Nom" & vbTab)
                        line.Append("Parents" & vbTab)
                        line.Append("N° de lactation" & vbTab)
                        line.Append("Durée (jour)" & vbTab)
                        line.Append("Kg de lait" & vbTab)
                        line.Append("TB" & vbTab)
                        line.Append("TA" & vbTab)
                        line.Append("Date Naiss." & vbTab)
                        line.Append("Détenteur" & vbCrLf)
                    Case "VL"
                        ' Sections with a minimum lactation number above 1 get the same 10-column
                        ' header as GL. Otherwise the four 305-day columns are replaced by a
                        ' single "Meilleur Contrôle" column, giving 7 columns.
                        If sect.NumeroLactationMinimum > 1 Then
                            line.Append("Meilleure lactation (réf. 305 jours)" & vbCrLf)
                            line.Append(vbTab)
                            line.Append("Nom" & vbTab)
                            line.Append("Parents" & vbTab)
                            line.Append("N° de lactation" & vbTab)
                            line.Append("Durée (jour)" & vbTab)
                            line.Append("Kg de lait" & vbTab)
                            line.Append("TB" & vbTab)
                            line.Append("TA" & vbTab)
                            line.Append("Date Naiss." & vbTab)
                            line.Append("Détenteur" & vbCrLf)
                        Else
                            line.Append(vbTab)
                            line.Append("Nom" & vbTab)
                            line.Append("Parents" & vbTab)
                            line.Append("N° de lactation" & vbTab)
                            line.Append("Meilleur Contrôle" & vbTab)
                            line.Append("Date Naiss." & vbTab)
                            line.Append("Détenteur" & vbCrLf)
                        End If
                End Select
                ' For a category other than GL or VL the builder is empty at this point, so
                ' nothing is written. The section's animals are still listed, without a section
                ' title or header.
                strFile.Write(line.ToString)

                ' ------------------------------------------------------------------------------------------------------------------------
                ' Lecture des bêtes de la section
                ' ------------------------------------------------------------------------------------------------------------------------
                If Not LitBovin(strFile, sect) Then Return False

            Next

            Return True

        End Function

        Private Shared Function LitBovin(ByRef strFile As StreamWriter, ByVal sect As Section) As Boolean
            Dim line As StringBuilder = New StringBuilder
            ' Only the animals of this section are loaded, once per call.
            Dim bovins As BovinPresenteCollection = BovinPresenteCollection.Load(sect)
            ' ------------------------------------------------------------------------------------------------------------------------
            ' S'il n'y a pas de bovin, pas de bovin, rien à imprimer, erreur !
            ' ------------------------------------------------------------------------------------------------------------------------
            If (bovins Is Nothing) OrElse (bovins.Count = 0) Then
                UserMessage.MessageCritical("Pas de bovin dans une section", "Pour cette extraction, chaque section doit comporter au moins un bovin. Ce n'est pas le cas pour la section '{0} - {1}'.", sect.NumOrdre, sect.Description)
                Return False
            End If


            ' ----------------------------------------------------------------------------
            '   PARCOURS DES BOVINS
            ' ----------------------------------------------------------------------------

            For Each bovin As BovinPresente In bovins

                ' ------------------------------------------------------------------------------------------------------------------------
                ' Préparation des données
                ' ------------------------------------------------------------------------------------------------------------------------
                line.Clear()
                Dim nom As String = bovin.NomBovin
                Dim pere As String = bovin.NomPere
                Dim mere As String = bovin.NomMere
                ' Missing names become ten spaces, so ToTitleCase is never called on a null or
                ' empty string and the cell is never blank.
                If String.IsNullOrEmpty(nom) Then nom = "          "
                If String.IsNullOrEmpty(pere) Then pere = "          "
                If String.IsNullOrEmpty(mere) Then mere = "          "

                ' ------------------------------------------------------------------------------------------------------------------------
                ' pas de performance chiffrée pour le bovin
                ' ------------------------------------------------------------------------------------------------------------------------
                If bovin.TypePerformanceLaitiere = "XX" Then

                    ' ------------------------------------------------------------------------------------------------------------------------
                    ' Les primipares
                    ' ------------------------------------------------------------------------------------------------------------------------
                    If bovin.CodeCategorie = "GL" Then

                        ' ------------------------------------------------------------------------------------------------------------------------
                        ' n° d'ordre
                        ' nom du bovin
                        ' nom du père
                        ' n° de lactation
                        ' durée de lactation
                        ' production 305 jours
                        ' TB 305 jours
                        ' TA 305 jours
                        ' date de naissance
                        ' nom du détenteur au Contrôle terminal
                        ' ------------------------------------------------------------------------------------------------------------------------
                        line.Append(bovin.NumeroOrdre & vbTab)
                        ' With no figured performance ("XX") in a GL section, each animal takes
                        ' two rows laid out like the GL header. The performance cells are left
                        ' empty.
                        line.Append(nom.ToTitleCase & vbTab)
                        line.Append(pere.ToTitleCase & vbTab)
                        ' These five empty cells fall under the lactation number, duration, kg, TB
                        ' and TA headings. They keep the birth date and keeper under their own
                        ' headings in the 10-column GL header.
                        line.Append(vbTab)
                        line.Append(vbTab)
                        line.Append(vbTab)
                        line.Append(vbTab)
                        line.Append(vbTab)
                        line.Append(bovin.DateNaissance.ToShortDateString & vbTab)
                        line.Append(bovin.NomCheptelDetenteur.ToTitleCase & RC)

                        ' ------------------------------------------------------------------------------------------------------------------------
                        ' numéro matricule français
                        ' nom de la mère
                        ' n° de lactation de la mère
                        ' durée de lactation
                        ' production 305 jours
                        ' TB 305 jours
                        ' TA 305 jours
                        ' VIDE
                        ' ville du détenteur au Contrôle terminal
                        ' ------------------------------------------------------------------------------------------------------------------------
                        line.Append(vbTab)
                        ' The second row starts with an empty cell, so the national number sits
                        ' under "Nom" and the dam under "Parents". Six empty cells follow, which
                        ' puts the keeper's town in the last of the 10 columns.
                        line.Append(bovin.NumeroBovin.ToString & vbTab)
                        line.Append(mere.ToTitleCase & vbTab)
                        line.Append(vbTab)
                        line.Append(vbTab)
                        line.Append(vbTab)
                        line.Append(vbTab)
                        line.Append(vbTab)
                        line.Append(vbTab)
                        line.Append(bovin.VilleCheptelDetenteur.ToTitleCase & RC)

                        ' ------------------------------------------------------------------------------------------------------------------------
                        ' Les autres cas de bovin
                        ' ------------------------------------------------------------------------------------------------------------------------
                    Else

                        ' With no figured performance outside GL, the rows use labels ("Père : ",
                        ' "Mère : ", "Né le : ") instead of the header's column layout.
                        line.Append(nom.ToTitleCase & vbTab)
                        line.Append("Père : " & pere.ToTitleCase & vbTab)
                        line.Append("Né le : " & bovin.DateNaissance.ToShortDateString & vbTab)
                        line.Append(bovin.NomCheptelDetenteur.ToTitleCase & RC)
                        line.Append(bovin.NumeroBovin.ToString & vbTab)
                        line.Append("Mère : " & mere.ToTitleCase & vbTab)
                        line.Append(vbTab)
                        line.Append(bovin.VilleCheptelDetenteur.ToTitleCase & RC)

                    End If

                Else

                    ' ------------------------------------------------------------------------------------------------------------------------
                    ' les multipares ie les bovins possédant au moins une performance à un contrôle non fictif, jamais primipare ou mère de
                    ' primipare
                    ' ------------------------------------------------------------------------------------------------------------------------

                    line.Append(bovin.NumeroOrdre & vbTab)
                    ' Performance-bearing animals also take two rows. The cells added between the
                    ' lactation number and the birth date depend on TypePerformanceLaitiere.
                    line.Append(nom.ToTitleCase & vbTab)
                    line.Append(pere.ToTitleCase & vbTab)
                    line.Append(bovin.PerfLaitNumeroLactation.ToNumberString & vbTab)

                    ' ------------------------------------------------------------------------------------------------------------------------
                    ' s'il n'y a qu'une seule production en mode MC, imprimer la production de cette lactation unique
                    ' s'il n'y a qu'une seule production en mode FV, afficher 'Fraîche vêlée'
                    ' s'il y a au moins deux productions sur deux lactations, afficher les performances issues de la meilleure lactation
                    ' ------------------------------------------------------------------------------------------------------------------------

                    Select Case bovin.TypePerformanceLaitiere
                        Case "MC"
                            ' Any comma in the formatted figure becomes a point, so "32,5" is
                            ' written as "32.5" whatever the current culture.
                            line.Append(bovin.PerfLaitProdMeilleurControle.ToCustomString("#0.0").Replace(",", ".") & vbTab)
                        Case "FV"
                            line.Append("Fraîche vêlée" & vbTab)
                        Case "MMC" 'Meilleur contrôle de la mère
                            line.Append("Meilleur contrôle de la mère" & vbTab)
                            line.Append(vbTab)
                            line.Append(vbTab)
                            line.Append(vbTab)
                        Case Else
                            ' durée de lactation
                            If (bovin.PerfLaitDureeLactation > 305) Then
                                line.Append("305" & vbTab)
                            Else
                                line.Append(bovin.PerfLaitDureeLactation.ToNumberString & vbTab)
                            End If
                            ' production 305 jours
                            line.Append(bovin.PerfLaitProduction305Jours.ToCustomString("# ##0") & vbTab)
                            ' TB 305 jours
                            line.Append(bovin.PerfLaitTB305Jours.ToCustomString("#0.0").Replace(",", ".") & vbTab)
                            ' TA 305 jours
                            line.Append(bovin.PerfLaitTA305Jours.ToCustomString("#0.0").Replace(",", ".") & vbTab)
                    End Select

                    ' ToShortDateString follows the current culture, so the date layout depends on
                    ' the machine that runs the export.
                    line.Append(bovin.DateNaissance.ToShortDateString & vbTab)
                    line.Append(bovin.NomCheptelDetenteur.ToTitleCase & RC)

                    ' ------------------------------------------------------------------------------------------------------------------------
                    ' la ligne de la mère est imprimée avec les informations suivantes, spécifiques à la mère du bovin :
                    '   - numéro bovin français
                    '   - nom de la mère
                    '   selon le mode de traitement par la procédure, (MMC, MC, FV, ou ML)
                    '       - n° de lactation de la mère
                    '       - durée de lactation
                    '       - production 305 jours
                    '       - TB 305 jours
                    '       - TA 305 jours
                    ' en valeur par défaut
                    '       - ville du détenteur au Contrôle terminal
                    ' ------------------------------------------------------------------------------------------------------------------------
                    line.Append(vbTab)
                    line.Append(bovin.NumeroBovin.ToString & vbTab)
                    line.Append(mere.ToTitleCase & vbTab)

                    ' ------------------------------------------------------------------------------------------------------------------------
                    ' si la performance enregistrée est à un contrôle non fictif, imprimer le n° et la lactation, puis passer à l'enregistrement
                    ' suivant
                    ' si la performance enregistrée ne correspond pas à un contrôle non fictif, imprimer la première performance disponible
                    ' ------------------------------------------------------------------------------------------------------------------------

                    Select Case bovin.TypePerformanceLaitiere
                        ' An ML animal shows its current lactation number on the second row, as
                        ' "(3e)" for the third. The remaining performance cells stay empty.
                        Case "ML"
                            ' n° et âge de lactation
                            line.Append("(" & bovin.NumeroLactationEnCours.ToNumberString & "e)" & vbTab)
                            ' durée de lactation
                            line.Append(vbTab)
                            ' production 305 jours
                            line.Append(vbTab)
                            ' TB 305 jours
                            line.Append(vbTab)
                            ' TA 305 jours
                            line.Append(vbTab)
                            ' VIDE
                            line.Append(vbTab)
                        ' An MCM animal always shows lactation number 1 on the second row,
                        ' followed by the best-control production.
                        Case "MCM"
                            ' n° et âge de lactation
                            line.Append("1" & vbTab)
                            ' durée de lactation
                            line.Append(vbTab)
                            ' production 305 jours
                            line.Append(bovin.PerfLaitProdMeilleurControle.ToCustomString("#0.0").Replace(",", ".") & vbTab)
                            ' TB 305 jours
                            line.Append(vbTab)
                            ' TA 305 jours
                            line.Append(vbTab)
                            ' VIDE
                            line.Append(vbTab)
                        ' MC and FV rows use the short 7-column header, so only three empty cells
                        ' come before the town here. The other cases use six so the row still
                        ' reaches 10 columns.
                        Case "MC", "FV"
                            line.Append(vbTab)
                            line.Append(vbTab)
                            line.Append(vbTab)
                        ' Any type not handled above gets six empty cells, keeping the town in the
                        ' tenth column.
                        Case Else
                            line.Append(vbTab)
                            line.Append(vbTab)
                            line.Append(vbTab)
                            line.Append(vbTab)
                            line.Append(vbTab)
                            line.Append(vbTab)
                    End Select


                    line.Append(bovin.VilleCheptelDetenteur.ToTitleCase & RC)

                End If

                ' The whole two-row block for an animal is written at once, after both rows are
                ' complete.
                strFile.Write(RC & line.ToString)

            Next

            Return True

        End Function

#End Region

    End Class

End Namespace
