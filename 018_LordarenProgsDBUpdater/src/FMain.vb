' Builds the main window that shows one status control per database and lets the user upgrade
' them. The constructor reads the execution context that Programme.Run stores beforehand. It then
' creates three upgraders, records each one's current version in _DbDic, and wraps each upgrader
' in a CtlDatabaseStatus stacked in panDatabases. Each upgrader receives the same _DbDic. When any
' status control raises UpgradeCompleted, Handle_UpgradeCompleted writes the new version into that
' dictionary and refreshes every status control. The Quitter button detaches the base-form events
' attached in ConnectEvents before closing.
Imports GallaTor.Common
Imports GallaTor.Config
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.Update
Imports Lordaren.Belterex.Data
Imports Lordaren.Core.Data
Imports Lordaren.Elevage.Data
Imports Lordaren.Core.Update
Imports Lordaren.InterServices.Data
Imports Lordaren.Krypton
Imports Lordaren.Progs.Objets.Security
Imports Lordaren.Winforms.Krypton.Forms

Friend NotInheritable Class FMain
#Region "Constructeur"
    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' Programme.Run must store this key before the form is built. If it is absent, CType
        ' yields Nothing and reading myCtxt.Mode below throws a NullReferenceException.
        Dim myCtxt As ContexteExecution = CType(ApplicationContext.GetContextValue("DBUPDATER_CONTEXT"), ContexteExecution)

        _DbDic = New DBVersionDictionary
        Dim myPrgInfo As New ProgramInfo
        Dim preprodString As String = String.Empty
        ' Only PreProd mode adds the tag. Any other mode leaves an empty string, so the title
        ' shows two consecutive spaces before the parenthesised architecture name.
        If myCtxt.Mode = ModeExecProg.PreProd Then
            preprodString = "[PRE-PRODUCTION]"
        End If
        Me.Text = "DB Updater - v. {0} {1} ({2})".ToFormatInvariant(myPrgInfo.ExeSemanticVersion, preprodString, myPrgInfo.ArchitectureName)

        ' Each upgrader is built with the shared dictionary, and its version is added right after.
        ' When the Belterex upgrader is constructed, the dictionary already holds the Ede version,
        ' and the InterServices upgrader sees both.
        Dim edeUpgrader As New EdeDataUpgrader(LordarenDatabases.EdeSchemaPasBelterex, _DbDic) : _DbDic.Add(LordarenDatabases.EdeSchemaPasBelterex, edeUpgrader.CurrentDatabaseVersion)
        Dim belterexUpgrader As New BelterexDataUpgrader(LordarenDatabases.EdeSchemaBelterex, _DbDic) : _DbDic.Add(LordarenDatabases.EdeSchemaBelterex, belterexUpgrader.CurrentDatabaseVersion)
        Dim interServicesUpgrader As New InterServicesDataUpgrader(LordarenDatabases.InterServices, _DbDic) : _DbDic.Add(LordarenDatabases.InterServices, interServicesUpgrader.CurrentDatabaseVersion)

        ' Events are connected before the control is added to the panel, so an upgrade can never
        ' complete unobserved.
        Dim ctlEde As New CtlDatabaseStatus(edeUpgrader)
        ConnectEvents(ctlEde)
        ctlEde.Dock = DockStyle.Top
        Dim ctlBelterex As New CtlDatabaseStatus(belterexUpgrader)
        ConnectEvents(ctlBelterex)
        ctlBelterex.Dock = DockStyle.Top
        Dim ctlInterServices As New CtlDatabaseStatus(interServicesUpgrader)
        ConnectEvents(ctlInterServices)
        ctlInterServices.Dock = DockStyle.Top
        ' Controls docked Top stack with the last one added at the top. Adding them in reverse
        ' order shows Ede first, then Belterex, then InterServices.
        Me.panDatabases.Controls.Add(ctlInterServices)
        Me.panDatabases.Controls.Add(ctlBelterex)
        Me.panDatabases.Controls.Add(ctlEde)

        ' The current user is cast to LordarenUser because IsVelbeTro is defined only there.
        Dim usr As LordarenUser = TryCast(Me.CurrentUser, LordarenUser)
        ' Users without IsVelbeTro still see and upgrade the databases, but they cannot use the
        ' three administration buttons.
        Me.btnGestionUsers.Enabled = usr.IsVelbeTro
        Me.btnGestionProfils.Enabled = usr.IsVelbeTro
        Me.btnSyncTypeDroits.Enabled = usr.IsVelbeTro
    End Sub
#End Region

#Region "Privés"
    ''' <summary>
    ''' Maps a database unique ID to its current version. The constructor fills it and
    ''' Handle_UpgradeCompleted keeps it current.
    ''' </summary>
    Private ReadOnly _DbDic As DBVersionDictionary
#End Region

#Region "Evènements"
    ''' <summary>
    ''' The dialog is modal and centred on screen; Using disposes it once it closes.
    ''' </summary>
    Private Sub btnGestionUsers_Click(sender As Object, e As EventArgs) Handles btnGestionUsers.Click
        Using frm As New Lordaren.Winforms.Krypton.Forms.Security.GestionUsers
            frm.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterScreen, Me)
        End Using
        Return
    End Sub

    Private Sub btnGestionProfils_Click(sender As Object, e As EventArgs) Handles btnGestionProfils.Click
        Using frm As New Lordaren.Winforms.Krypton.Forms.Security.GestionProfils
            frm.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterScreen, Me)
        End Using
        Return
    End Sub

    ''' <summary>
    ''' UpdateDB returns a Boolean that selects between the information and critical messages;
    ''' nothing is retried on failure.
    ''' </summary>
    Private Sub btnSyncTypeDroits_Click(sender As Object, e As EventArgs) Handles btnSyncTypeDroits.Click
        Dim usrUpdater As New DBUpdaterDroitUpdater(CType(Me.CurrentUser, LordarenUser))
        If usrUpdater.UpdateDB() Then
            UserMessage.MessageInformation("Synchronisation terminée.", "Les types de droits définis pour ce logiciel ont été synchronisés avec la base de données.")
        Else
            UserMessage.MessageCritical("Synchronisation en erreur.", "Les types de droits définis pour ce logiciel n'ont pas été synchronisés avec la base de données car une erreur s'est produite dans le processus de mise à jour.")
        End If
        Return
    End Sub

#Region "Boutons communs"
    ''' <summary>
    ''' Every child of panDatabases must be a CtlDatabaseStatus, since DirectCast throws for any
    ''' other control. Detaching here mirrors ConnectBaseFormEvents in ConnectEvents.
    ''' </summary>
    Private Sub btnQuitter_Click(sender As Object, e As EventArgs) Handles btnQuitter.Click
        For Each ctl As Control In panDatabases.Controls
            DisconnectBaseFormEvents(DirectCast(ctl, CtlDatabaseStatus).Upgrader)
        Next

        Me.Close()
        Return
    End Sub
#End Region

    ''' <summary>
    ''' A known ID has its version overwritten through the indexer, and an unknown ID is inserted.
    ''' For example, an upgrade of InterServices replaces the version stored for it in the
    ''' constructor. All controls are refreshed afterwards, not only the sender.
    ''' </summary>
    Private Sub Handle_UpgradeCompleted(sender As Object, e As UpgradeCompletedEventArgs)
        If _DbDic.ContainsKey(e.DatabaseUniqueID) Then
            _DbDic(e.DatabaseUniqueID) = e.NewVersion
        Else
            _DbDic.Add(e.DatabaseUniqueID, e.NewVersion)
        End If
        Me.RefreshControls()
    End Sub
#End Region

#Region "Méthodes privées"
    ''' <summary>
    ''' Attaches both the form's completion handler and the base form's handlers for the upgrader,
    ''' the pair that btnQuitter_Click undoes.
    ''' </summary>
    Private Sub ConnectEvents(ctl As CtlDatabaseStatus)
        AddHandler ctl.UpgradeCompleted, AddressOf Handle_UpgradeCompleted
        ConnectBaseFormEvents(ctl.Upgrader)
        Return
    End Sub

    ''' <summary>
    ''' Calls RefreshControls on each status control in the panel so that each one re-reads its
    ''' state after another database's version changed.
    ''' </summary>
    Private Sub RefreshControls()
        For Each ctl As Control In panDatabases.Controls
            Dim status As CtlDatabaseStatus = TryCast(ctl, CtlDatabaseStatus)
            If ctl IsNot Nothing Then
                status.RefreshControls()
            End If
        Next
        Return
    End Sub
#End Region

End Class
