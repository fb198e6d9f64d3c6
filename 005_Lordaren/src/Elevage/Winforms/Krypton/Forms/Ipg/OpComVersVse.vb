Imports System.IO

Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton

Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.OpCom

Namespace Elevage.Winforms.Krypton.Forms.Ipg

    ''' <summary>
    ''' Génération d'un fichier VSE à partir des fichiers de mouvements des opérateurs commerciaux :
    ''' recherche des fichiers rangés par année et semaine, lecture des mouvements des fichiers
    ''' cochés, un VSE ENTR ou SORT par mouvement dans le dossier des VSE, puis archivage des
    ''' fichiers traités.
    ''' </summary>
    Partial Public NotInheritable Class OpComVersVse
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        ''' <summary>
        ''' Holds the user settings. Load copies them into the controls, EnregistrerReglages writes
        ''' them back before each search or generation, and Generer sets LastPickedFileName after
        ''' writing a VSE file.
        ''' </summary>
        Private ReadOnly _Settings As New OpComUserSettings()
        ''' <summary>
        ''' Starts as an empty collection so that Generer can read NombreTotalSelectionne before any
        ''' search has run. Rechercher replaces it with each search result, and it is the list bound
        ''' to dBindFichiers.
        ''' </summary>
        Private _Fichiers As FichierOpComCollection = FichierOpComCollection.NewInstance()

        Public Sub New()

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

        End Sub

        ''' <summary>
        ''' The settings only fill the controls here. Nothing is saved back until a search or a
        ''' generation runs.
        ''' </summary>
        Private Sub OpComVersVse_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            txtDossierFichiers.Text = _Settings.SeekFilesFolder
            txtNomEntrees.Text = _Settings.NomFichierEntrees
            txtNomSorties.Text = _Settings.NomFichierSorties
            numDecalage.Value = _Settings.DecalageSemaine
            txtDossierVse.Text = _Settings.VseStorageFolder
            ' Sans fichier enregistré, le réglage donne le dossier du bureau.
            If File.Exists(_Settings.LastPickedFileName) Then Me.StatusSetInfo(FormIcons.Information, "Dernier fichier VSE : {0}", _Settings.LastPickedFileName)
        End Sub

        Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
            Me.Close()
        End Sub

        ''' <summary>
        ''' A Click handler has to be an Async Sub to await. The work itself lives in Task-returning
        ''' functions.
        ''' </summary>
        Private Async Sub btnRechercher_Click(sender As Object, e As EventArgs) Handles btnRechercher.Click
            Await Rechercher()
        End Sub

        Private Async Sub btnGenerer_Click(sender As Object, e As EventArgs) Handles btnGenerer.Click
            Await Generer()
        End Sub

        Private Async Function Rechercher() As Task

            ' The folder is checked before the settings are saved, so a missing folder is neither
            ' searched nor stored.
            If Not Directory.Exists(txtDossierFichiers.Text) Then
                UserMessage.MessageCritical("Dossier introuvable !", "Le dossier des fichiers '{0}' n'existe pas.", txtDossierFichiers.Text)
                Return
            End If
            EnregistrerReglages()
            Me.StatusSetInfo(FormIcons.Loupe, "Recherche des fichiers ...")
            ' Files are looked up under a year and week folder structure, using the entry and exit
            ' file names typed in the two text boxes.
            _Fichiers = Await FichierOpComCollection.LoadAsync(New DirectoryInfo(txtDossierFichiers.Text), txtNomEntrees.Text, txtNomSorties.Text, FindFilesOpComMode.StructureAnneeSemaine)
            dBindFichiers.DataSource = _Fichiers
            ' The movement grid is emptied, because any movements shown belonged to the previous
            ' file list.
            dBindMouvements.DataSource = MvtOpComCollection.NewInstance()
            Me.StatusSetInfo(FormIcons.Information, "Nb fichiers : {0}", _Fichiers.Count)

        End Function

        Private Async Function Generer() As Task

            ' Generation needs at least one checked file and an existing VSE folder. If either is
            ' missing, it stops before the settings are saved.
            If _Fichiers.NombreTotalSelectionne = 0 OrElse Not Directory.Exists(txtDossierVse.Text) Then
                UserMessage.MessageCritical("Génération impossible !", "Cochez au moins un fichier et indiquez un dossier des fichiers VSE existant.")
                Return
            End If
            EnregistrerReglages()

            ' Les statuts des fichiers changent pendant la lecture, hors du thread de l'écran.
            dBindFichiers.RaiseListChangedEvents = False
            ' The week offset is passed as an Integer. Each progress report rewrites the status
            ' line with the file name and its position, for example "Lecture de X (2/5) ...". The
            ' Progress object is created on the form's thread, so its callback is posted back to
            ' that thread.
            Dim mvts As MvtOpComCollection = Await MvtOpComCollection.LoadAsync(_Fichiers, CInt(numDecalage.Value), New Progress(Of ProgressInfo)(
                Sub(p) Me.StatusSetInfo(FormIcons.Import, "Lecture de {0} ({1}/{2}) ...", p.Message, p.Valeur, p.Total)))
            ' Events are switched back on before ResetBindings, so the grid redraws once and shows
            ' the statuses set during reading.
            dBindFichiers.RaiseListChangedEvents = True
            dBindFichiers.ResetBindings(False)
            dBindMouvements.DataSource = mvts
            Me.StatusClearInfo()
            ' When no movement was read, no VSE file is written and no file is archived. The
            ' message gives the number of files in error.
            If mvts.Count = 0 Then
                UserMessage.MessageCritical("Aucun mouvement lu !", "{0} fichier(s) en erreur.", _Fichiers.NombreFichiersEnErreur)
                Return
            End If

            ' The file name carries the local date and time to the second, formatted with the
            ' invariant culture. WriteAllLines then writes one line per movement, in the
            ' collection's order.
            Dim fichierVse As String = Path.Combine(txtDossierVse.Text, "VSE_{0:yyyyMMdd_HHmmss}.txt".ToFormatInvariant(Date.Now))
            File.WriteAllLines(fichierVse, mvts.Select(Function(m) NouveauVse(m).ToString()).ToArray())
            _Settings.LastPickedFileName = fichierVse

            ' The error count is taken before archiving, so the final message reports the errors
            ' found while reading.
            Dim enErreur As Integer = _Fichiers.NombreFichiersEnErreur
            Dim archives As Integer = 0
            ' Archiver is called on every file in the list, checked or not. Only the calls that
            ' return True are counted as archived.
            For Each f As FichierOpCom In _Fichiers
                If f.Archiver() Then archives += 1
            Next
            dBindFichiers.ResetBindings(False)
            UserMessage.MessageInformation("Fichier VSE créé", "{0} mouvement(s) écrit(s) dans le fichier '{1}' ; {2} fichier(s) archivé(s), {3} en erreur.", mvts.Count, fichierVse, archives, enErreur)

        End Function

        ''' <summary>
        ''' Le VSE de création (cahier des charges LL - BDNI) d'un mouvement. Seules les zones que le
        ''' mouvement renseigne sont écrites ; les autres restent à blanc.
        ''' </summary>
        Private Shared Function NouveauVse(ByVal mvt As MvtOpCom) As Vse
            ' An entry movement gives ENTR and any other type gives SORT. Every record is a
            ' creation (CRE) under the LLBdni specification.
            Dim enreg As New Vse(If(mvt.TypeMouvement = TypeMouvementOpCom.Entree, "ENTR", "SORT"), "CRE", CdcBdni.LLBdni)
            enreg.WriteZone("C1", mvt.Bovin.CodePays)
            enreg.WriteZone("C2", mvt.Bovin.NumeroNational)
            enreg.WriteZone("C4", mvt.DateMouvement)
            ' Exploitation notifiant : l'Op'Com ; provenance (entrée) ou destination (sortie) : le client.
            enreg.WriteZone("C6", mvt.OpCom.CodePays)
            enreg.WriteZone("C7", mvt.OpCom.NumeroSansEntete)
            enreg.WriteZone("C8", mvt.Client.CodePays)
            enreg.WriteZone("C9", mvt.Client.NumeroSansEntete)
            enreg.WriteZone("C10", mvt.DenominationClient)
            Return enreg
        End Function

        ''' <summary>
        ''' Copies the five controls back into the settings. It runs before each search and
        ''' generation, so the stored values are the ones actually used.
        ''' </summary>
        Private Sub EnregistrerReglages()
            _Settings.SeekFilesFolder = txtDossierFichiers.Text
            _Settings.NomFichierEntrees = txtNomEntrees.Text
            _Settings.NomFichierSorties = txtNomSorties.Text
            _Settings.DecalageSemaine = CInt(numDecalage.Value)
            _Settings.VseStorageFolder = txtDossierVse.Text
        End Sub

    End Class

End Namespace
