Imports GallaTor.Data
Imports GallaTor.UI.Core
Imports Lordaren.InterServices.Objets

Namespace Forms.Compta
''' <summary>
''' Recherche, en lecture seule, du n° de compta. (CodeBellemex) des tiers : par n° de compta., par
''' n° de détenteur (à une date si elle est saisie), par n° de tiers, ou par nom et commune.
''' </summary>
Public NotInheritable Class RechNumCompta

#Region " Evenements form "

    Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sans date, la recherche par n° de détenteur porte sur toutes les périodes.
        dtRech.Value = Date.MinValue
        Me.CompteElements()
    End Sub

    ''' <summary>
    ''' Seules les zones du critère choisi sont saisissables.
    ''' </summary>
    Private Sub rdo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles rdoCodeCompta.CheckedChanged, rdoNumDetenteur.CheckedChanged, rdoNumTiers.CheckedChanged, rdoNomCommune.CheckedChanged
        txtCodeCompta.Enabled = rdoCodeCompta.Checked
        txtNumDetenteur.Enabled = rdoNumDetenteur.Checked
        dtRech.Enabled = rdoNumDetenteur.Checked
        ctlTiers.Enabled = rdoNumTiers.Checked
        txtNom.Enabled = rdoNomCommune.Checked
        txtCommune.Enabled = rdoNomCommune.Checked
    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub
    Private Sub Btn_Rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Rechercher.Click
        Me.LoadTiers()
    End Sub

#End Region

#Region " Evenements grille "

    ''' <summary>
    ''' Le n° de détenteur vient du n° du tiers ; une activité sans fin n'affiche pas de date de fin.
    ''' </summary>
    Private Sub dGridTiers_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dGridTiers.CellFormatting
        Dim ti As Tiers = TryCast(dGridTiers.Rows(e.RowIndex).DataBoundItem, Tiers)
        If ti Is Nothing Then Exit Sub
        If e.ColumnIndex = colNumDetenteur.Index Then
            e.Value = ti.NumeroTiers?.NumeroDetenteur
            e.FormattingApplied = True
        ElseIf e.ColumnIndex = colDtFin.Index AndAlso ti.DateFinActivite = Date.MinValue Then
            e.Value = String.Empty
            e.FormattingApplied = True
        End If
    End Sub

#End Region

#Region " Recherche "

    ''' <summary>
    ''' Charge les tiers du critère choisi ; un critère non renseigné est refusé.
    ''' </summary>
    Private Sub LoadTiers()

        Dim col As TiersCollection
        If rdoCodeCompta.Checked AndAlso txtCodeCompta.Text.Trim.Length > 0 Then
            col = TiersCollection.LoadCodeBellemex(txtCodeCompta.Text.Trim, AddressOf Me.HandleBaseFormEvents)
        ElseIf rdoNumDetenteur.Checked AndAlso txtNumDetenteur.Text.Trim.Length > 0 Then
            If dtRech.Value = Date.MinValue Then
                col = TiersCollection.LoadNumDetenteur(txtNumDetenteur.Text.Trim, AddressOf Me.HandleBaseFormEvents)
            Else
                col = TiersCollection.LoadNumDetenteur(txtNumDetenteur.Text.Trim, dtRech.Value, AddressOf Me.HandleBaseFormEvents)
            End If
        ElseIf rdoNumTiers.Checked AndAlso ctlTiers.NumeroTiersComplete Then
            col = TiersCollection.LoadNumTiers(ctlTiers.NumeroTiers, AddressOf Me.HandleBaseFormEvents)
        ElseIf rdoNomCommune.Checked AndAlso (txtNom.Text.Trim.Length > 0 OrElse txtCommune.Text.Trim.Length > 0) Then
            col = TiersCollection.LoadNomCommune(txtNom.Text, txtCommune.Text, AddressOf Me.HandleBaseFormEvents)
        Else
            UserMessage.MessageWarning("Recherche impossible", "Le critère de recherche choisi n'est pas renseigné.")
            Exit Sub
        End If

        dBindTiers.DataSource = If(CObj(col), GetType(Tiers))
        Me.CompteElements()

    End Sub

#End Region

#Region " Pied de la page "

    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)
        MyBase.OnCompteElements(e)
        Me.StatusSetInfo(FormIcons.Information, "Nb tiers : {0}", dBindTiers.Count)
    End Sub

    Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des tiers ...")
    End Sub

#End Region

End Class
End Namespace
