Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.References
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.Elevage.Winforms.Krypton.Forms.Print
Imports GallaTor.Data
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports System.IO

Namespace Elevage.Winforms.Krypton.Forms.Statistiques
''' <summary>
''' Screen that previews the livestock-unit rows of one Excel sheet for one département, then
''' replaces that département's data for the chosen year in a single transaction.
''' </summary>
Public NotInheritable Class ImportationCalculUbe
    Inherits BaseForm

    ' Declaration des variables de classe
    Private _DonneesGeremie As ImportCalculUbeCollection

    ''' <summary>
    ''' The year list runs from 2008 to last year, so the current year cannot be chosen.
    ''' </summary>
    Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Rempli le controle selecteur des annees
        ctlAnnee.FillAnnees(2008, DateTime.Now.Year - 1)

        ' Valorisation du controle départemental
        ctlDepartement.InitializeFromZone(Departement.Quarelia)

        ' Paramétrages de la recherche des fichiers
        TxtFile_FichierUbeGeremie.Filter = "Fichier Excel (*.xls)|*.xls"
    End Sub

    Private Sub dGrid_Cotisations_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Cotisations.CurrentCellDirtyStateChanged
        ' Simulation du click sur la case de sélection
        If TypeOf DirectCast(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
            ' A check box change stays pending until the cell is left, so it is committed here for
            ' Selected and the count to update at once.
            dGrid_Cotisations.CommitEdit(DataGridViewDataErrorContexts.Commit)
            CompteElements()
            dBind_DonneesUbeGeremie.ResetCurrentItem()
        End If
    End Sub

    Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
        Close()
    End Sub

    Private Sub Btn_Rechercher_Click(sender As Object, e As EventArgs) Handles Btn_Rechercher.Click
        ' Sélection des données sur le fichier Excel en cours
        LoadDonneesBrutesUBE()
    End Sub

    Private Sub Btn_Integration_Click(sender As Object, e As EventArgs) Handles Btn_Integration.Click
        ' Intégration des données sélectionnées dans la base
        IntegrationDonnees()
    End Sub

    ''' <summary>
    ''' Resetting the source to the type keeps the grid's columns with no rows. The new empty
    ''' collection makes the count zero, which disables integration.
    ''' </summary>
    Private Sub ClearListe()
        ' Vide la liste des données à l'ecran
        dBind_DonneesUbeGeremie.DataSource = GetType(ImportCalculUbe)
        _DonneesGeremie = ImportCalculUbeCollection.NewInstance()

        ' Compte les éléments
        CompteElements()
    End Sub

    ''' <summary>
    ''' Needs a département and an existing file. Only rows of that département are kept, ordered by
    ''' NumeroCheptel, and all start selected.
    ''' </summary>
    Private Sub LoadDonneesBrutesUBE()
        ' Verification du département
        If ctlDepartement.Departement = Departement.AUCUN Then
            UserMessage.MessageCritical("Département non défini !", "Le département correspondant aux cheptels du fichier doit être défini .")
            Exit Sub
        End If

        ' Verification du chemin d'accès au fichier
        If Not File.Exists(TxtFile_FichierUbeGeremie.NomFichier) Then
            UserMessage.MessageCritical("Erreur d'accès au fichier Excel !", "Le chemin d'accès au fichier Excel n'est pas défini ou est non valide.")
            Exit Sub
        End If

        ' Changement du curseur
        CursorSetHourglass()

        ' Chargement en une seule requete de la collection des donnees utiles
        Dim Donnees As ImportCalculUbeCollection = Nothing
        Try
            Donnees = ImportCalculUbeCollection.Load(TxtFile_FichierUbeGeremie.NomFichier, Txt_NomFeuille.Text, AddressOf HandleBaseFormEvents)
        Catch ex As TypeLoadException
            ' Exit Sub skips the cursor reset at the end, so it is done here.
            CursorSetDefaut()
            UserMessage.MessageCritical("Format de fichier incorrect !", "Certaines données du fichier Excel d'importation sont absentes ou non valides pour l'importation." + Environment.NewLine + Environment.NewLine + "ERREUR INTERNE :" + Environment.NewLine +
                            ex.InnerException.Message)
            Exit Sub
        End Try

        ' Vidage de l'ecran
        If Donnees Is Nothing Then
            ClearListe()

        Else
            ' Selection des UBE du département courant
            Dim DonneesDepartement = From ube In Donnees
                                     Where ube.Departement = ctlDepartement.Departement

            ' Ordre des cheptels
            Dim DonneesTriees = From ube In DonneesDepartement
                                Order By ube.NumeroCheptel

            ' Si aucune donnée de facturation
            If Not DonneesTriees.Any() Then
                ClearListe()

            Else
                ' Création de la nouvelle collection d'objets à intégrer
                _DonneesGeremie = ImportCalculUbeCollection.NewInstance(DonneesTriees)

                ' Selection des données
                _DonneesGeremie.SelectAll()

                ' Données en mode liaison
                dBind_DonneesUbeGeremie.DataSource = _DonneesGeremie
            End If
        End If

        ' Compte des éléments
        CompteElements()

        ' Suppression du curseur blocage
        CursorSetDefaut()
    End Sub

    ''' <summary>
    ''' Deletes the data of the chosen year and département, then saves each selected row. Any
    ''' failure goes to the rollback.
    ''' </summary>
    Private Sub IntegrationDonnees()
        ' Confirmation de la part de l'utilisateur sur le lancement du traitement
        If UserMessage.MessageQuestion(MessageQuestionType.YesNo, "Importer les données de GEREMIE ?", "Vous êtes sur le point d'importer les données UBE de GEREMIE pour le département {0} pour {1}. Cette procédure écrasera les données importées précédemment pour ce département et cette année." + Environment.NewLine + "Voulez-vous vraiment continuer ?", ctlDepartement.LibelleDepartement, ctlAnnee.Annee) = UserMessageResponse.No Then
            Exit Sub
        End If

        ' Declaration des variables pour le compte rendu
        Dim NombreImportation As Integer = 0

        ' Controle de validite des informations annee et departement
        If _DonneesGeremie.SelectedItems.Count = 0 OrElse ctlAnnee.Annee Is Nothing Then
            ' Runs after the confirmation, so answering Yes with no selected row or no year ends
            ' without a message.
            Exit Sub
        End If

        ' Passage du curseur en mode blocage
        CursorSetHourglass()

        ' Initialisations
        Dim PremiereSuppression As Boolean = True

        ' Lancement d'une transaction
        Dim uTransac As IDatabaseTransaction = ImportCalculUbe.UbeStorage
        ' A new transaction is begun only when none is already running.
        Dim TransacInProgress As Boolean = uTransac.IsTransactionRunning
        Dim TransactionGuid As Guid = Nothing

        If Not TransacInProgress Then
            TransactionGuid = uTransac.BeginTransaction()
        End If

        ' Importation des données Ube de GEREMIE du département en cours
        For Each uBE As ImportCalculUbe In _DonneesGeremie

            ' Destruction des Ube existants pour cette campagne et ce departement
            If PremiereSuppression Then
                ' Runs once, on the first row whether selected or not, before any save. It sits
                ' inside the transaction, so a later failure is followed by a rollback.
                If Not uBE.DeleteCalculUbe(ctlAnnee.Annee, ctlDepartement.Departement) Then
                    GoTo ErreurImportation
                End If
                PremiereSuppression = False
            End If

            ' Sauvegarde de l'objet si bien selectionné
            If uBE.Selected And uBE.Departement = ctlDepartement.Departement Then
                ' Rattachement a l'annee selectionnee
                uBE.Annee = ctlAnnee.Annee

                ' Enregistrement du produit en base
                If Not uBE.SaveToDatabase() Then
                    ' One failed save abandons the whole import, deletion included.
                    GoTo ErreurImportation
                End If

                ' Nombre de ce type d'import
                NombreImportation += 1
            End If
        Next
        ' Skips the error block when every row was saved.
        GoTo ValidationImportation

ErreurImportation:
        ' Remise à "normale" du curseur
        CursorSetDefaut()
        UserMessage.MessageCritical("IMPORTATION EN ERREUR !", "L'importation des données UBE de GEREMIE pour le département {0} en {1} n'a pas pû se faire suite à une erreur.", ctlDepartement.LibelleDepartement, ctlAnnee.Annee.Notation4Chiffres)

        ' Annulation de la transaction
        uTransac.RollbackTransaction(TransactionGuid)
        Exit Sub

' Clearing after the commit empties the list and disables the button until the next load.
ValidationImportation:
        ' Validation des modifications 
        uTransac.CommitTransaction(TransactionGuid)

        ' Nettoyage de l'ecran de saisie
        ClearListe()

        ' Remise à "normale" du curseur
        CursorSetDefaut()
        UserMessage.MessageInformation("IMPORTATION TERMINEE !", "L'importation des donnée UBE de GEREMIE pour le département {0} en {1} est terminée. Cette importation a généré {2} enregistrements.", ctlDepartement.LibelleDepartement, ctlAnnee.Annee.Notation4Chiffres, NombreImportation)
    End Sub

    Protected Overrides Sub OnCompteElements(e As EventArgs)
        ' Event de base
        MyBase.OnCompteElements(e)

        ' Mise à jour des infos
        If _DonneesGeremie Is Nothing OrElse _DonneesGeremie.Count = 0 Then
            StatusSetInfo(FormIcons.Information, "Nb données Ube de GEREMIE récupérées : {0}", 0)
            Btn_Integration.Enabled = False

        Else
            StatusSetInfo(FormIcons.Information, "Nb données Ube de GEREMIE récupérées : {0}", _DonneesGeremie.Count)
            ' The sheet name is checked only when the count is refreshed, so editing it afterwards
            ' leaves the button state unchanged.
            Btn_Integration.Enabled = _DonneesGeremie.NombreTotalSelectionne > 0 And Not String.IsNullOrEmpty(Txt_NomFeuille.Text)
        End If
    End Sub

    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        StatusSetInfo(FormIcons.Import, "Chargement des données Ube de GEREMIE ...")
    End Sub

    Protected Overrides Sub DataLoadingAction(e As DataLoadingEventArgs)
        MyBase.DataLoadingAction(e)
        StatusSetInfo(FormIcons.Import, "Chargement des données Ube de GEREMIE en cours ...")
    End Sub

    Protected Overrides Sub EndLoadDataAction(e As EndLoadDataEventArgs)
        ' Event de base
        StatusSetInfo(FormIcons.Import, "Chargement des données Ube de GEREMIE terminé.")
        MyBase.EndLoadDataAction(e)
    End Sub

    ''' <summary>
    ''' Clearing on change keeps the preview limited to rows of the shown département, the same
    ''' filter the save applies.
    ''' </summary>
    Private Sub ctlDepartement_DepartementChanged(sender As Object, e As EventArgs) Handles ctlDepartement.DepartementChanged
        ' Vidage de l'ecran
        ClearListe()
    End Sub

End Class
End Namespace
