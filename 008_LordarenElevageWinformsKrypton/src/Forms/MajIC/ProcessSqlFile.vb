' Lets the user choose a .sql file and a batch size, then runs the file through
' InfocentreLoader.ExecuteSqlFile and reports success or failure in a message box. The loader is
' created for each run in the WithEvents field, so its Started, Updated, Finished and Error events
' drive the status text and the progress bar while the call runs. Each handler calls DoEvents so
' the form repaints during the blocking call, which is why the buttons and file entry are disabled
' until it returns.
Namespace Forms.MajIC
''' <summary>
''' Cette classe permet à un utilisateur de récupérer un fichier SQL qui était en erreur suite
''' à un arrêt applicatif ou à un arrêt du serveur de BDD.
''' </summary>
Public NotInheritable Class ProcessSqlFile
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm


#Region "Membres privés et évènementiels FORMS"

    Private WithEvents _IC As Lordaren.Elevage.Process.MajIC.InfocentreLoader
    Private _Initialized As Boolean

#End Region

#Region "Constructeur et chargement de forms"

    Private Sub ProcessSqlFile_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        Using IC As New Lordaren.Elevage.Process.MajIC.InfocentreLoader()
            Me.ctlSqlFile.Filter = "Fichier SQL (*.sql)|*.sql"
            ' Only the shared DumpDirectory is read here, so the file dialog opens in that folder.
            Me.ctlSqlFile.InitialDirectory = Lordaren.Elevage.Process.MajIC.InfocentreLoader.DumpDirectory
        End Using

        ' The batch size accepts whole numbers from 1 to 999999, with six digits at most, and
        ' starts at 1000.
        With Me.TxtNbEnrParLot
            .MinimumValue = 1
            .MaximumValue = 999999
            .MaxLength = 6
            .MaximumDecimales = 0
            .Value = 1000
        End With
    End Sub


#End Region

#Region "Sous-Procédures/Fonctions privées de la BL"

#End Region

#Region "Sous-procédures/fonctions privées FORMS"

#End Region

#Region "Evènementiel privé FORMS"

    Private Sub Btn_Quitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Quitter.Click
        Me.Close()
    End Sub


    Private Sub btnTraitement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnTraitement.Click
        ' Rejects a blank name or a path that does not exist; Or evaluates both sides, so
        ' File.Exists runs even when the name is blank.
        If String.IsNullOrEmpty(Me.ctlSqlFile.NomFichier.Trim()) Or
            Not System.IO.File.Exists(Me.ctlSqlFile.NomFichier) Then
            GallaTor.UI.Core.UserMessage.MessageCritical("Fichier non valide", "Le fichier à traiter n'est pas défini ou n'est pas valide !")
        Else

            ' Each run gets a new loader, and assigning it to the WithEvents field wires up the
            ' handlers below; clearing _Initialized makes the first update of this run size the
            ' progress bar.
            Me._IC = New Lordaren.Elevage.Process.MajIC.InfocentreLoader()
            Me._Initialized = False
            ' DoEvents in the handlers lets clicks through during the run, so these controls are
            ' disabled to block closing, editing the path or starting a second run.
            Me.Btn_Quitter.Enabled = False
            Me.ctlSqlFile.TextEnabled = False
            Me.btnTraitement.Enabled = False

            If Me._IC.ExecuteSqlFile(Me.ctlSqlFile.NomFichier.Trim(), Convert.ToInt32(Me.TxtNbEnrParLot.Value)) Then
                GallaTor.UI.Core.UserMessage.MessageInformation("Traitement terminé", "Le traitement de récupération du fichier <{0}> est terminé est s'est déroulé correctement.",
                                                       Me.ctlSqlFile.NomFichier)
            Else
                GallaTor.UI.Core.UserMessage.MessageCritical("Traitement terminé", "Le traitement de récupération du fichier <{0}> s'est terminé en erreur. La récupération n'a pas été faite.",
                                                       Me.ctlSqlFile.NomFichier)
            End If

            ' Setting the WithEvents field to Nothing detaches the handlers from the disposed
            ' loader.
            Me._IC.Dispose()
            Me._IC = Nothing

            Me.Btn_Quitter.Enabled = True
            Me.ctlSqlFile.TextEnabled = True
            Me.btnTraitement.Enabled = True
        End If
    End Sub

#End Region

#Region "Evènementiel privé BL"

    ''' <summary>
    ''' The error and finished events only clear the status; the outcome is reported from the return
    ''' value of ExecuteSqlFile.
    ''' </summary>
    Private Sub _IC_LotSqlProcessError(sender As Object, e As EventArgs) Handles _IC.LotSqlProcessError
        Me.ResetAllStatusInfo()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub _IC_LotSqlProcessFinished(sender As Object, e As EventArgs) Handles _IC.LotSqlProcessFinished
        Me.ResetAllStatusInfo()
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub _IC_LotSqlProcessStarted(sender As Object, e As EventArgs) Handles _IC.LotSqlProcessStarted
        Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Début du traitement du fichier sql ...")
        System.Windows.Forms.Application.DoEvents()
    End Sub
    Private Sub _IC_LotSqlProcessUpdated(sender As Object, e As Lordaren.Core.Process.LotSqlProcessEventArgs) Handles _IC.LotSqlProcessUpdated
        ' The bar is sized from NombreTotalLots of the first update of each run. The flag is
        ' cleared before each run, so later updates in a run only move the bar's value.
        If Not Me._Initialized Then
            '1ère fois qu'on met à jour, on ini la barre de progression
            Me.ProgressBarInitialize(e.NombreTotalLots)
            Me._Initialized = True
        End If

        Me.StatusSetInfo(GallaTor.UI.Core.FormIcons.Processing, "Traitement du lot en cours ...")
        ' The value is the count of finished lots, so 3 finished out of a NombreTotalLots of 10
        ' puts the bar at 3 of 10.
        Me.ProgressBarSetValue(e.LotsTermines)
        System.Windows.Forms.Application.DoEvents()
    End Sub

#End Region

End Class
End Namespace
