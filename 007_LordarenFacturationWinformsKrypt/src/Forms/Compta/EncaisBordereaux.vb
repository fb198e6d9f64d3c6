' Shows the Bordereau items of the selected year and Comptabilite in a grid, leaving out those of
' type "V" and sorting them by NumeroOrdre in descending order, and lets the user work on one of
' them in the embedded ucBordereau control. Changing the year or the Comptabilite clears that
' control and reloads the list. Double-clicking a row loads a copy of the item into the control.
' The control reports changes and detail requests back through events. The form then updates the
' matching entry in _Bordereaux, refreshes the binding and recounts the totals.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Winforms
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Winforms.Krypton.Controls
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Objets
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Core
Imports GallaTor.Winforms.Krypton.Forms

Namespace Forms.Compta
Public NotInheritable Class EncaisBordereaux
    Inherits BaseForm

    Private _Bordereaux As BordereauCollection
    ''' <summary>
    ''' When True, changes of the grid's current row leave ucBordereau untouched instead of clearing
    ''' it.
    ''' </summary>
    Private _LockControlReset As Boolean
    ''' <summary>
    ''' Handed to the DetailLot and DetailTitres dialogs, and checked for Nothing in the
    ''' constructor.
    ''' </summary>
    Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

    Public Sub New(ByVal factureUIWorker As IEditionFactureUIWorker)
        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        If factureUIWorker Is Nothing Then
            Throw New ArgumentNullException("factureUIWorker")
        End If

        Me._FactureUIWorker = factureUIWorker
    End Sub

    Private Sub For_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me._LockControlReset = False
        ' The year list runs from 2011 up to next year, so in 2024 it offers 2011 through 2025.
        Me.ctlAnnee.FillAnnees(2011, Date.Now.Year + 1)
        Me.ctlAnnee.Annee = New Annee(Date.Now.Year)

        ' Hooks the control into the base form's event handling, and the hook is removed again in
        ' FormClosing.
        Me.ConnectBaseFormEvents(Me.ucBordereau)
        Me.MajAffiche()

        Me.InitBordereaux()
        Me.ucBordereau.Reset()
    End Sub

    Private Sub GestBordereaux_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.DisconnectBaseFormEvents(Me.ucBordereau)
    End Sub

    Private Sub dGrid_Cotisations_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles dGrid_Bordereaux.DoubleClick
        Dim bord As Bordereau = TryCast(Me.dBindBordereaux.Current, Bordereau)
        If bord IsNot Nothing Then
            Me.CursorSetHourglass()
            ' The control gets a copy, so edits stay out of the grid item until BordereauUpdated
            ' puts the edited object back.
            Me.ucBordereau.LoadBordereau(bord.Copy)
            Me.CursorSetDefaut()
        End If
    End Sub

    Private Sub Btn_Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Btn_Fermer.Click
        Me.Close()
    End Sub

    Private Sub InitBordereaux()
        Me.dGrid_Bordereaux.AutoGenerateColumns = False
        Me.dGrid_Bordereaux.DataSource = Me.dBindBordereaux
    End Sub

    Private Sub MajAffiche()
        Me.CompteElements()
    End Sub

    Public Sub LoadBordereaux()
        ' Nothing is reloaded until the form has loaded and both selectors hold a value, so the
        ' grid keeps its earlier content.
        If Me.Loaded AndAlso Me.ctlAnnee.Annee IsNot Nothing AndAlso Me.ctlComptabilite.Comptabilite IsNot Nothing Then
            Me.ResetActions()

            Me.CursorSetHourglass()

            ' HandleBaseFormEvents is passed in as the callback for the loader's events. A Nothing
            ' result is swapped for an empty collection so the filtering and counting below still
            ' work.
            Me._Bordereaux = BordereauCollection.LoadTitresCompletes(Me.ctlAnnee.Annee, Me.ctlComptabilite.Comptabilite, True, False, AddressOf Me.HandleBaseFormEvents)
            If Me._Bordereaux Is Nothing Then
                Me._Bordereaux = BordereauCollection.NewInstance
            End If

            ' A fresh collection is built from the filtered, ordered query; for example,
            ' NumeroOrdre values 3, 7, 5 end up as 7, 5, 3.
            Me._Bordereaux = BordereauCollection.NewInstance((From b As Bordereau In Me._Bordereaux Where b.TypeBordereau <> "V" Order By b.NumeroOrdre Descending))
            Me.dBindBordereaux.DataSource = Me._Bordereaux
            Me.InitBordereaux()
            Me.MajAffiche()

            Me.CursorSetDefaut()
        End If
    End Sub

#Region "Recompte les éléments"

    Protected Overrides Sub OnCompteElements(ByVal e As EventArgs)
        MyBase.OnCompteElements(e)

        ' The row count comes from the binding source, while the sums come from _Bordereaux and
        ' show zero when no list has been loaded yet.
        Me.txtNbBordereaux.Value = Me.dBindBordereaux.Count
        If Me._Bordereaux Is Nothing Then
            Me.txtSommeTotale.Text = Decimal.Zero.ToCurrencyString
            Me.txtNbPaiements.Value = Decimal.Zero
        Else
            Me.txtSommeTotale.Text = Me._Bordereaux.SommeTotale.ToCurrencyString
            Me.txtNbPaiements.Value = Me._Bordereaux.NombreTotalPaiements
        End If

        Me.StatusSetInfo(FormIcons.Information, "Nb bordereaux : {0}", Me.dBindBordereaux.Count)
    End Sub

#End Region

    Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)
        MyBase.BeginExecQueryAction(e)
        Me.StatusSetInfo(FormIcons.Loupe, "Recherche des bordereaux ...")
    End Sub

    Protected Overrides Sub BeginLoadDataAction(ByVal e As BeginLoadDataEventArgs)
        MyBase.BeginLoadDataAction(e)
        Me.StatusSetInfo(FormIcons.Import, "Chargement des bordereaux ...")
    End Sub

    Private Sub ucBordereau_BordereauUpdated(sender As Object, e As BordereauUpdatedEventArgs) Handles ucBordereau.BordereauUpdated
        If e.CurrentBordereau IsNot Nothing Then
            ' The control works on a copy, so the item is found by its ObjectId Guid rather than
            ' by reference. An index of -1 means it is not in the list and nothing is refreshed.
            Dim ind As Integer = Me._Bordereaux.FindObjectIndexByGuid(e.CurrentBordereau.ObjectId)
            If ind <> -1 Then
                Select Case e.Action
                    Case ActionRealiseSurObjet.Modification
                        ' Replaces the list entry with the object the control edited.
                        Me._Bordereaux(ind) = e.CurrentBordereau

                    Case ActionRealiseSurObjet.Suppression

                End Select

                Me.dBindBordereaux.ResetCurrentItem()
                Me.CompteElements()
            End If
        End If
    End Sub

    Private Sub ucMajBordereau_BordereauActionRequested(sender As Object, e As BordereauEventArgs) Handles ucBordereau.BordereauActionRequested
        If e.CurrentBordereau IsNot Nothing Then
            Me.CursorSetHourglass()

            If e.Action = ControleBordereauAction.ShowDetail Then
                ' Both dialogs are modal, so the code below runs only after the user closes them.
                Using frm As New DetailLot(e.CurrentBordereau, Me._FactureUIWorker)
                    frm.ShowDialog(InitialFormPosition.CenterParent, Me)
                End Using
            ElseIf e.Action = ControleBordereauAction.ShowDetailTitres Then
                Using frm As New DetailTitres(e.CurrentBordereau, True, Me._FactureUIWorker)
                    frm.ShowDialog(InitialFormPosition.CenterParent, Me)
                End Using
            End If

            Dim ind As Integer = Me._Bordereaux.FindObjectIndexByGuid(e.CurrentBordereau.ObjectId)
            If ind <> -1 Then
                ' Reloads the listed item because the dialog may have changed its data.
                ' ResetBindings(False) then refreshes the displayed values without rebuilding the
                ' columns.
                Me._Bordereaux(ind).Reload()
                Me.dBindBordereaux.ResetBindings(False)
                Me.CompteElements()

                Me.CursorSetDefaut()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clearing the editor first stops it from holding an item from the previous year's list.
    ''' </summary>
    Private Sub ctlAnnee_AnneeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlAnnee.AnneeChanged
        Me.ucBordereau.Reset()
        Me.LoadBordereaux()
    End Sub

    Private Sub ctlComptabilite_ComptabiliteChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ctlComptabilite.ComptabiliteChanged
        Me.ucBordereau.Reset()
        Me.LoadBordereaux()
    End Sub

    Private Sub dBind_Bordereaux_CurrentChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dBindBordereaux.CurrentChanged
        ' Moving to another row clears the editor, so it never shows an item other than the one
        ' loaded by double-click.
        If Not Me._LockControlReset Then
            Me.ucBordereau.Reset()
        End If
    End Sub

End Class
End Namespace
