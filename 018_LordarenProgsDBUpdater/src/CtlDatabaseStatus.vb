' A user control that shows one database upgrader's state and lets the user test or run its update
' and check its stored modules. The constructor stores the upgrader and fills the display through
' MajAffiche, which RefreshControls also calls for owners. A real update that succeeds refreshes
' the display and raises UpgradeCompleted with the database's unique ID and version. A test update
' only reports its outcome in a message box.
Imports Lordaren.Elevage.Core

Friend NotInheritable Class CtlDatabaseStatus
	Public Event UpgradeCompleted As EventHandler(Of UpgradeCompletedEventArgs)

	Private Sub OnUpgradeCompleted(ByVal e As UpgradeCompletedEventArgs)
		RaiseEvent UpgradeCompleted(Me, e)
	End Sub

	Public Sub New(ByVal upgrader As GallaTor.Data.IDatabaseUpgrader)
		InitializeComponent()
		' The check comes before MajAffiche, which reads the upgrader's properties with no null
		' guard.
		If upgrader Is Nothing Then Throw New ArgumentNullException("upgrader")
		_Upgrader = upgrader
		MajAffiche()
	End Sub

	Private Sub btnUpdate_Click(sender As Object, e As System.EventArgs) Handles btnUpdate.Click
		If Me.Upgrader Is Nothing Then Return
		' False asks for the real update; the test button passes True to the same call.
		If Me.Upgrader.UpdateDatabase(False) Then
			Me.MajAffiche()
			' The event arguments are read after MajAffiche, so they carry the version as it
			' stands after the update.
			Me.OnUpgradeCompleted(New UpgradeCompletedEventArgs(Me.Upgrader.DatabaseUniqueID, Me.Upgrader.CurrentDatabaseVersion))
		Else
			GallaTor.UI.Core.UserMessage.MessageCritical("Erreur de mise à jour !", "Le traitement de mise à jour a rencontré une erreur. Veuillez rectifier le script avant de refaire une mise à jour.")
		End If
	End Sub

	Private Sub btnTestUpdate_Click(sender As Object, e As System.EventArgs) Handles btnTestUpdate.Click
		If Me.Upgrader Is Nothing Then Return
		If Me.Upgrader.UpdateDatabase(True) Then
			GallaTor.UI.Core.UserMessage.MessageInformation("Test OK !", "Le test de mise à jour s'est correctement déroulé.")
		Else
			GallaTor.UI.Core.UserMessage.MessageWarning("Test KO !", "Le test de mise à jour a rencontré une erreur. Veuillez rectifier le script avant de refaire une mise à jour.")
		End If
	End Sub

	Private Sub btnTestStoredModules_Click(sender As Object, e As System.EventArgs) Handles btnTestStoredModules.Click
		If Me.Upgrader Is Nothing Then Return
		Me.Upgrader.CheckModules()
		' MajAffiche clears these labels, so any later refresh erases the module check results.
		Me.lblModulesOK.Text = Me.Upgrader.ModuleCheckOkText
		Me.lblModulesError.Text = Me.Upgrader.ModuleCheckErrorText
	End Sub

	Public ReadOnly Property Upgrader() As GallaTor.Data.IDatabaseUpgrader

	Public Sub RefreshControls()
		Me.MajAffiche()
	End Sub

	Private Sub MajAffiche()
		grpDatabase.Text = Me.Upgrader.Libelle
		txtVersionActuelle.Text = Me.Upgrader.LibelleCurrentDatabaseVersion
		txtVersionDLL.Text = Me.Upgrader.LibelleCurrentLibraryVersion
		txtAction.Text = Me.Upgrader.Action
		lblConditions.Text = Me.Upgrader.LibelleNeighborDbRequirements
		' And is not short-circuiting, so both properties are read even when no update is needed.
		btnTestUpdate.Enabled = Me.Upgrader.NeedUpdate And Me.Upgrader.CanRunUpdate
		btnUpdate.Enabled = Me.Upgrader.NeedUpdate And Me.Upgrader.CanRunUpdate
		btnTestStoredModules.Enabled = Me.Upgrader.SupportsModuleCheck
		' The action box turns pink when an update is pending and green otherwise.
		txtAction.TextBackColor = If(Me.Upgrader.NeedUpdate, Color.MistyRose, Color.Honeydew)
		lblModulesOK.Text = String.Empty
		lblModulesError.Text = String.Empty
	End Sub


End Class
