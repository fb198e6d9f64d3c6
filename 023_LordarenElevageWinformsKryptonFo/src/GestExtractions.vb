' Runs a chosen breeding-event export to Word, Excel or another format. The user narrows a year,
' then an event, then a group, and picks an export definition from a bound list. Changing the year
' reloads the events, and changing the event reloads the groups. Selection changes and form
' activation call MajAffiche, which enables only the buttons the current export supports. Export
' attaches the export object's save-dialog event and the base-form events only for the length of
' one call.
Imports Lordaren.Elevage.Objets.ManifElevage
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized

Public NotInheritable Class GestExtractions
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        _FormLoaded = False
    End Sub

#Region " Membres "

    ''' <summary>
    ''' One value per export button; Export uses it to choose which export method to call.
    ''' </summary>
    Private Enum TypeExport
        OtherFormat
        Excel
        Word
    End Enum

    Private _ColExports As ExportManifElevageCollection
    ''' <summary>
    ''' Stays False until Form_Load has bound the collection, so MajAffiche does nothing if
    ''' Activated or CurrentChanged fires earlier.
    ''' </summary>
    Private _FormLoaded As Boolean

#End Region

#Region " Constructeurs "
#End Region

#Region " Proprietes "
#End Region

#Region " Methodes fondamentales "
#End Region

#Region " Methodes "

#End Region

#Region " Mise à jour visuelle des données "

    Private Sub Form_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        MajAffiche()
    End Sub

#End Region

#Region " Initialisation chargement feuilles "

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load


        Me.ctlAnnee.FillAnnees(2006)

        _ColExports = ExportManifElevageCollection.NewInstance

        ' With no collection, binding to the type gives an empty list, so Current stays Nothing
        ' and MajAffiche disables every button.
        If _ColExports Is Nothing Then
            dBindExports.DataSource = GetType(BaseExportManifElevage)
        Else
            ' Clears selection flags before binding; MajAffiche later marks only the current item.
            _ColExports.SelectNone()
            dBindExports.DataSource = _ColExports
        End If

        _FormLoaded = True

    End Sub

#End Region

#Region " Validation Controles "
#End Region

#Region " Exportation "

    Private Sub btnExportOther_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportOther.Click
        Export(TypeExport.OtherFormat)
    End Sub

    Private Sub btnExportExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportExcel.Click
        Export(TypeExport.Excel)
    End Sub

    Private Sub btnExportWord_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExportWord.Click
        Export(TypeExport.Word)
    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    Private Sub MajAffiche()

        If _FormLoaded Then
            ' Vérifier si la collection n'est pas à NULL et ne pas avoir de source de données
            ' à NULL non plus
            If _ColExports IsNot Nothing Then
                ' Resets every Selected flag so that, after oEx.Selected is set below, only the
                ' current export is selected.
                If _ColExports.Count > 0 Then _ColExports.SelectNone()
            End If

            Dim oEx As BaseExportManifElevage = dBindExports.Current
            Dim oRace As Groupe = cmbRace.SelectedModel
            ' Both an export and a group are required; missing either disables all three buttons
            ' and selects nothing.
            If oEx Is Nothing Or oRace Is Nothing Then
                Me.btnExportOther.Enabled = False
                Me.btnExportExcel.Enabled = False
                Me.btnExportWord.Enabled = False
                Exit Sub
            End If

            oEx.Selected = True

            ' Each button follows what the current export says it can produce.
            Me.btnExportOther.Enabled = oEx.CanExportOther
            Me.btnExportExcel.Enabled = oEx.CanExportExcel
            Me.btnExportWord.Enabled = oEx.CanExportWord

        End If

    End Sub

    Private Sub Export(ByVal tyEx As TypeExport)

        Dim oEx As BaseExportManifElevage = dBindExports.Current
        Dim oRace As Groupe = cmbRace.SelectedModel

        ' en cas de MVC, cette partie du test sera gerée dans le controleur
        If oEx Is Nothing Or oRace Is Nothing Then Exit Sub

        ' Handlers are attached per call and removed in Finally, even if the export throws, so a
        ' later export never raises the dialog twice and the export object does not keep the form
        ' referenced.
        AddHandler oEx.ShowSaveFileDialog, AddressOf Handle_ShowSaveFileDialog
        Me.ConnectBaseFormEvents(oEx)
        Try

        Select Case tyEx
            Case TypeExport.Word
                oEx.ExportWord(oRace)
            Case TypeExport.Excel
                oEx.ExportExcel(oRace)
            Case TypeExport.OtherFormat
                oEx.ExportOtherFormat(oRace)
        End Select


        Finally
        RemoveHandler oEx.ShowSaveFileDialog, AddressOf Handle_ShowSaveFileDialog
        Me.DisconnectBaseFormEvents(oEx)
        End Try

    End Sub

    ''' <summary>
    ''' Answers the export's request for a target file. The dialog is pre-filled from e.NomFichier
    ''' and from the export's extension, filter and title. On OK the chosen path is written back and
    ''' Cancel is cleared; otherwise Cancel is set.
    ''' </summary>
    Private Sub Handle_ShowSaveFileDialog(ByVal sender As Object, ByVal e As ExportManifestationSaveDialogEventArgs)
        Dim oEx As BaseExportManifElevage = sender
        ' les tests seront réalisés dans le controleur
        If oEx Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If

        Using dlg As New SaveFileDialog
            dlg.AddExtension = True
            dlg.DefaultExt = oEx.FileExtension
            dlg.Filter = oEx.Filter

            ' The dialog opens on the current user's desktop folder.
            dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

            dlg.FileName = e.NomFichier

            dlg.Title = oEx.DialogTitle
            If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                e.NomFichier = dlg.FileName
                e.Cancel = False
            Else
                e.Cancel = True
            End If
        End Using
    End Sub

#End Region

#Region " Controles ComboBox "

    Private Sub dBindExports_CurrentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dBindExports.CurrentChanged
        MajAffiche()
    End Sub

    Private Sub cmbManifestation_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbManifestation.ValueChanged
        ' TryCast gives Nothing for an empty selection or a model of another type; both cases
        ' unbind the event and empty the group list.
        Dim oManif As Evenement = TryCast(cmbManifestation.SelectedModel, Evenement)

        If oManif Is Nothing Then
            Me.dBindManifestation.DataSource = GetType(Evenement)
            cmbRace.Clear()
        Else
            Me.dBindManifestation.DataSource = oManif

            Dim col As New IntegerComboItemCollection
            ' Each item is keyed by group id, shows the title and carries the group, so
            ' cmbRace.SelectedModel returns it to MajAffiche and Export.
            For Each oG As Groupe In GroupeCollection.Load(oManif, True)
                col.Add(oG.IdGroupe, oG.Titre, oG)
            Next
            Me.cmbRace.Initialize(col)
        End If


        ' The group list has changed, so the button states are recomputed.
        MajAffiche()
    End Sub

    Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlAnnee.AnneeChanged

        ' Without a year, the event list is emptied and no events are loaded.
        If Me.ctlAnnee.Annee Is Nothing Then
            Me.cmbManifestation.Clear()
            Exit Sub
        End If

        ' Items carry the event as their model, so cmbManifestation_ValueChanged can read it back
        ' through SelectedModel.
        Dim col As New IntegerComboItemCollection
        For Each oEv As Evenement In EvenementCollection.Load(Me.ctlAnnee.Annee)
            col.Add(oEv.IdEvenement, oEv.Titre, oEv)
        Next
        Me.cmbManifestation.Initialize(col)


    End Sub

#End Region


End Class
