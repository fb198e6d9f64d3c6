' A form for keeping up the events of a chosen year. A grid lists the year's events, and one event
' at a time is edited through a separate entry binding. Changing the year loads `_ColEvents` into
' the list binding. The New button or a double-click on the grid puts an event into the entry
' binding and sets `_ModeMajEvent`. Add, modify and delete save to the database, update
' `_ColEvents` in place and end with `ResetMajManif`. `MajAfficheManifestation` derives the
' visible fields and enabled buttons from the mode and the selected year.
Imports GallaTor
Imports GallaTor.Winforms.Krypton
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.ManifElevage
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core
Imports GallaTor.Winforms.Krypton.Extensions
Imports GallaTor.Winforms.Krypton.Controls

Public NotInheritable Class MajEvenement
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region " Champs privés "
    ''' <summary>
    ''' Events of the selected year, or Nothing when no year is chosen. After a successful save it
    ''' is updated in place, so the grid shows the change without a reload.
    ''' </summary>
    Private _ColEvents As Objets.ManifElevage.EvenementCollection
    ''' <summary>
    ''' Entry mode: Aucun, Nouveau or Modifier. `MajAfficheManifestation` reads it to decide which
    ''' fields and buttons are active.
    ''' </summary>
    Private _ModeMajEvent As ModeMajObjet
#End Region

#Region " Constructeur "
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
#End Region

#Region " Gestionnaire évènement de la classe "
    Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Call ctlAnnee.FillAnnees(2006)
        Call MajAffiche()
    End Sub

    Private Sub ResetMajManif()
        ' Binding the entry source to the type rather than an instance leaves it with no current
        ' object, so the entry fields hold no event.
        dBindMajManifestation.DataSource = GetType(Evenement)
        ' Aucun means no entry in progress, which hides the entry fields.
        _ModeMajEvent = ModeMajObjet.Aucun
        Call MajAffiche()
    End Sub

    ''' <summary>
    ''' Aucun mode or no year hides the fields and disables every button except New, which needs a
    ''' year. Nouveau allows Add only. Modifier allows Modify, and allows Delete only for an event
    ''' that is not in use.
    ''' </summary>
    Private Sub MajAfficheManifestation()
        Dim Evenement As Evenement
        Dim Annee As Annee

        Annee = ctlAnnee.Annee
        ' Refreshes the bound fields from the current entry object before the controls are shown.
        dBindMajManifestation.ResetBindings(False)
        If _ModeMajEvent = ModeMajObjet.Aucun Or Annee Is Nothing Then
            txtDtManifestation.Visible = False
            txtNomManifestation.Visible = False
            btnAddManif.Enabled = False
            btnModifManif.Enabled = False
            btnSupprManif.Enabled = False
            btnEffacerManif.Enabled = False

            If Annee Is Nothing Then
                btnNewManif.Enabled = False
            Else
                btnNewManif.Enabled = True
                btnNewManif.Focus()
            End If
        Else
            btnNewManif.Enabled = False
            btnEffacerManif.Enabled = True

            If _ModeMajEvent = ModeMajObjet.Nouveau Then
                txtDtManifestation.Enabled = True
                btnAddManif.Enabled = True
                btnModifManif.Enabled = False
                btnSupprManif.Enabled = False
            Else
                Evenement = TryCast(dBindMajManifestation.Current, Evenement)
                btnAddManif.Enabled = False
                btnModifManif.Enabled = True
                ' An event already in use keeps its date locked and cannot be deleted, but its
                ' name stays editable.
                If Evenement Is Nothing OrElse Evenement.EstUtilise Then
                    btnSupprManif.Enabled = False
                    txtDtManifestation.Enabled = False
                Else
                    btnSupprManif.Enabled = True
                    txtDtManifestation.Enabled = True
                End If
            End If
            txtDtManifestation.Visible = True
            txtNomManifestation.Visible = True
            ' A new event starts on its date, while an edited one starts on its name.
            If _ModeMajEvent = ModeMajObjet.Nouveau Then
                txtDtManifestation.Focus()
            Else
                txtNomManifestation.Focus()
            End If
        End If
    End Sub

    Private Sub MajAffiche()
        'Evènement
        MajAfficheManifestation()
    End Sub

#Region " Gestion des manifestations "

    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' New is enabled only when a year is selected, so `ctlAnnee.Annee` is set here.
    ''' </summary>
    Private Sub btnNewManif_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNewManif.Click
        Dim Evenement As New Evenement

        Evenement.Annee = ctlAnnee.Annee
        ' Defaults to now when the selected year is the current one, otherwise to that year's
        ' first day. Either way the date falls within the picker range set on year change.
        Evenement.DateManifestation =
         If(New Annee(DateTime.Now) = ctlAnnee.Annee, DateTime.Now, ctlAnnee.Annee.PremierJour)
        dBindMajManifestation.DataSource = Evenement
        _ModeMajEvent = ModeMajObjet.Nouveau
        Call MajAfficheManifestation()
    End Sub

    Private Sub btnEffacerManif_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEffacerManif.Click
        Call ResetMajManif()
    End Sub

    ''' <summary>
    ''' Only a successful save reloads the event and adds it to the collection. Once validation
    ''' passes, the entry is cleared whatever the save returns.
    ''' </summary>
    Private Sub btnAddManif_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddManif.Click
        Dim Evenement As Evenement

        Evenement = TryCast(dBindMajManifestation.Current, Evenement)
        If Evenement IsNot Nothing AndAlso Evenement.Validate Then
            If Evenement.SaveToDatabase Then
                Evenement.Reload()
                _ColEvents.Add(Evenement)
            End If
            Call ResetMajManif()
        End If
    End Sub

    ''' <summary>
    ''' The entry holds a copy, so the listed original is found by `ObjectId` and replaced at its
    ''' index after saving. If it is not found, nothing is saved and the entry stays open.
    ''' </summary>
    Private Sub btnModifManif_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnModifManif.Click
        Dim Evenement As Evenement
        Dim IndexEvent As Integer

        Evenement = TryCast(dBindMajManifestation.Current, Evenement)
        If Evenement IsNot Nothing AndAlso Evenement.Validate Then
            IndexEvent = _ColEvents.FindObjectIndexByGuid(Evenement.ObjectId)
            If IndexEvent <> -1 Then
                If Evenement.SaveToDatabase Then
                    Evenement.Reload()
                    _ColEvents.Item(IndexEvent) = Evenement
                End If
                Call ResetMajManif()
            End If
        End If
    End Sub

    ''' <summary>
    ''' `Delete` only marks the event; the save runs only if its state became `ToDelete`, and
    ''' otherwise the entry stays open. The row is removed only when the save succeeds.
    ''' </summary>
    Private Sub Btn_Supprimer_Race_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSupprManif.Click
        Dim Evenement As Evenement
        Dim IndexEvent As Integer

        Evenement = TryCast(dBindMajManifestation.Current, Evenement)
        If Evenement IsNot Nothing Then
            IndexEvent = _ColEvents.FindObjectIndexByGuid(Evenement.ObjectId)
            If IndexEvent <> -1 Then
                Evenement.Delete()
                If Evenement.DataState = DataState.ToDelete Then
                    If Evenement.SaveToDatabase Then
                        _ColEvents.RemoveAt(IndexEvent)
                    End If
                    Call ResetMajManif()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moving the grid selection abandons any entry in progress.
    ''' </summary>
    Private Sub dBindListeManifestations_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dBindListeManifestations.CurrentChanged
        Call ResetMajManif()
    End Sub

    ''' <summary>
    ''' Column 3 holds the button cell made visible in `CellFormatting`; header clicks have a row
    ''' index of -1 and are ignored. After the criteria dialog closes, the list is rebound so
    ''' changes it made appear.
    ''' </summary>
    Private Sub dGridManifestations_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dGridManifestations.CellClick
        Dim Evenement As Evenement

        If e.ColumnIndex = 3 AndAlso e.RowIndex >= 0 Then
            Evenement = DirectCast(dBindListeManifestations.Current, Evenement)
            If Evenement IsNot Nothing Then
                Using Frm As New MajCriteres(Evenement)
                    Call Frm.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent)
                End Using
                dBindListeManifestations.ResetBindings(True)
            End If
        End If
    End Sub

    Private Sub dGridManifestations_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
     Handles dGridManifestations.CellDoubleClick
        Dim Evenement As Evenement

        ' Clears any entry in progress before switching to the clicked event.
        If _ModeMajEvent <> ModeMajObjet.Aucun Then
            Call ResetMajManif()
        End If
        Evenement = TryCast(dBindListeManifestations.Current, Evenement)
        If Evenement IsNot Nothing Then
            _ModeMajEvent = ModeMajObjet.Modifier
            ' A copy is edited so that abandoning the entry leaves the listed event unchanged.
            ' `btnModifManif_Click` writes the copy back into the collection.
            dBindMajManifestation.DataSource = Evenement.Copy
            Call MajAfficheManifestation()
        End If
    End Sub

    Private Sub dGridManifestations_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) _
     Handles dGridManifestations.CellFormatting
        ' Sets the button of column 3 visible on every data row, skipping header cells.
        If Not (e.ColumnIndex < 0 Or e.RowIndex < 0) Then
            If e.ColumnIndex = 3 Then
                CType(Me.dGridManifestations.Rows(e.RowIndex).Cells(e.ColumnIndex),
                      DataGridViewEnhancedButtonCell).ButtonVisible = True
            End If
        End If
    End Sub
#End Region

#Region " Gestionnaires d'évènements liés aux champs de saisie "
    Private Sub Txt_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles txtNomManifestation.Enter
        Dim txt As ComponentFactory.Krypton.Toolkit.KryptonTextBox

        txt = TryCast(sender, ComponentFactory.Krypton.Toolkit.KryptonTextBox)
        If txt IsNot Nothing Then
            ' Selecting all on entry makes typing replace the existing name.
            txt.SelectAll()
        End If
    End Sub

    Private Sub Txt_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtNomManifestation.TextChanged
        Dim txt As ComponentFactory.Krypton.Toolkit.KryptonTextBox

        txt = TryCast(sender, ComponentFactory.Krypton.Toolkit.KryptonTextBox)
        ' When a focused box reaches its maximum length, a Tab moves on to the next control. The
        ' focus check keeps text set through binding from moving the focus.
        If txt IsNot Nothing AndAlso (txt.Text.Length >= txt.MaxLength And txt.Focused()) Then
            SendKeys.Send("{TAB}")
        End If
    End Sub
#End Region

#Region " Autres gestionnaires d'évènements "

    Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlAnnee.AnneeChanged
        If ctlAnnee.Annee Is Nothing Then
            _ColEvents = Nothing
            dBindListeManifestations.DataSource = GetType(Evenement)
        Else
            ' Loads the chosen year's events and makes them the grid's source.
            _ColEvents = Objets.ManifElevage.EvenementCollection.Load(ctlAnnee.Annee)
            dBindListeManifestations.DataSource = _ColEvents
            ' The picker rejects a `MaxDate` below its current `MinDate`. Lowering `MinDate` first
            ' means a move to an earlier year cannot fail when the new `MaxDate` is set, and then
            ' `MinDate` is raised to the year's first day.
            txtDtManifestation.MinDate = New DateTime(1900, 1, 1)
            txtDtManifestation.MaxDate = ctlAnnee.Annee.DernierJour
            txtDtManifestation.MinDate = ctlAnnee.Annee.PremierJour
        End If
        Call MajAffiche()
    End Sub

#End Region

#End Region

End Class
