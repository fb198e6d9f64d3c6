' Shows a dialog for editing one bovine alert. The constructor binds the alert to dBindMajAlerte.
' MajAffiche then fills the ID label, the button states, the release fields and the title from
' that binding and the bovine. It runs on Load and again each time the alert raises
' DataStateChanged, so the buttons follow IsDirty. Closing either saves or reloads the alert,
' depending on the user's answer.
Imports System.ComponentModel
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Elevage.Objets.ManifElevage

Public NotInheritable Class MajAlerte
    Inherits BaseForm

    ''' <summary>
    ''' WithEvents lets the alert's DataStateChanged event refresh the display.
    ''' </summary>
    Private WithEvents _Alerte As AlerteBovinPresente
    Private ReadOnly _Bovin As BovinPresente

    Public Sub New(ByVal al As AlerteBovinPresente, ByVal bov As BovinPresente)
        InitializeComponent()
        _Alerte = al
        _Bovin = bov
        ' Bound before Load, so Current is already set when MajAffiche first runs.
        Me.dBindMajAlerte.DataSource = Me._Alerte
    End Sub

    Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load
        Call MajAffiche()
    End Sub


    Private Sub MajAffiche()
        Me.dBindMajAlerte.ResetBindings(False)

        Dim al As AlerteBovinPresente = DirectCast(Me.dBindMajAlerte.Current, AlerteBovinPresente)
        If al Is Nothing Then
            Me.lblIdAlerte.Text = "ID : N/A"
            Me.btnAnnuler.Enabled = False
            Me.btnValider.Enabled = False
            Me.txtDtLevee.Visible = False
            Me.txtUserLevee.Visible = False
        Else
            Me.lblIdAlerte.Text = "ID : {0}".ToFormatInvariant(al.IdAlerte)
            ' Both buttons stay disabled until the alert holds unsaved changes.
            Me.btnAnnuler.Enabled = al.IsDirty
            Me.btnValider.Enabled = al.IsDirty
            Me.txtDtLevee.Visible = al.EstLevee
            Me.txtUserLevee.Visible = al.EstLevee
        End If

        ' The title falls back from number plus name to the number alone, then to N/A.
        If Me._Bovin Is Nothing OrElse Me._Bovin.NumeroBovin Is Nothing Then
            Me.lblTitre.Text = "Bovin : N/A"
        ElseIf String.IsNullOrEmpty(Me._Bovin.NomBovin) Then
            Me.lblTitre.Text = Me._Bovin.NumeroBovin.IdentifiantBovinFormatted
        Else
            Me.lblTitre.Text = "{0} - {1}".ToFormatInvariant(Me._Bovin.NumeroBovin.IdentifiantBovinFormatted, Me._Bovin.NomBovin)
        End If

        Me.txtCommentaire.Focus()
    End Sub


    Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
        Dim aler As AlerteBovinPresente = TryCast(Me.dBindMajAlerte.Current, AlerteBovinPresente)
        ' The user is asked only about unsaved edits to a non-deleted alert; in every other case
        ' the form simply closes.
        If aler Is Nothing = False AndAlso aler.IsDirty = True AndAlso aler.DataState <> DataState.Deleted Then
            If UserMessage.MessageQuestion(MessageQuestionType.YesNo,
                                           "Les données ont été modifiées !",
                                           "Les données de cette alerte ont été modifiées." & Environment.NewLine & _
                                           "Voulez-vous enregistrer ces modifications ?") = UserMessageResponse.Yes Then
                ' The form closes only if saving succeeds, so a failed save keeps it open.
                Call btnValider_Click(Me, EventArgs.Empty)
            Else
                Call Me.btnAnnuler_Click(Me, EventArgs.Empty)
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub btnValider_Click(sender As Object, e As EventArgs) Handles btnValider.Click
        Dim aler As AlerteBovinPresente = TryCast(Me.dBindMajAlerte.Current, AlerteBovinPresente)
        ' Short-circuit: no alert, or a deleted one, closes without saving. Otherwise a False
        ' return from SaveToDatabase keeps the dialog open.
        If aler Is Nothing OrElse aler.DataState = DataState.Deleted OrElse aler.SaveToDatabase() Then
            Me.Close()
        End If
    End Sub

    Private Sub btnAnnuler_Click(sender As Object, e As EventArgs) Handles btnAnnuler.Click
        Dim aler As AlerteBovinPresente = TryCast(Me.dBindMajAlerte.Current, AlerteBovinPresente)
        If aler Is Nothing = False AndAlso aler.DataState <> DataState.Deleted Then
            ' Reloading discards the edits, then the controls are refreshed before closing.
            aler.Reload()
            Me.dBindMajAlerte.ResetBindings(False)
        End If
        Me.Close()
    End Sub

    Private Sub Txt_Enter(sender As Object, e As EventArgs) Handles txtCommentaire.Enter
        Dim txt As GallaTor.Winforms.Krypton.Controls.LabeledTextBox = TryCast(sender, GallaTor.Winforms.Krypton.Controls.LabeledTextBox)
        If txt Is Nothing = False Then Call txt.SelectAll()
    End Sub

    Private Sub Txt_TextChanged(sender As Object, e As EventArgs) Handles txtCommentaire.TextChanged
        Dim txt As GallaTor.Winforms.Krypton.Controls.LabeledTextBox = TryCast(sender, GallaTor.Winforms.Krypton.Controls.LabeledTextBox)
        ' When a focused box reaches MaxLength, a Tab key press moves focus onward.
        If txt Is Nothing = False AndAlso (txt.Text.Length >= txt.MaxLength And txt.Focused) Then
            System.Windows.Forms.SendKeys.Send("{TAB}")
        End If
    End Sub


    Private Sub _Alerte_DataStateChanged(sender As Object, e As DataStateChangedEventArgs) Handles _Alerte.DataStateChanged
        Call MajAffiche()
    End Sub

End Class
