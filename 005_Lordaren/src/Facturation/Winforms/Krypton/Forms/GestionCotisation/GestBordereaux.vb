' Shows the bordereaux of one organisme for one accounting year in a grid, with an editing control
' that works on copies of them. Changing the year or organisme resets the editor and reloads the
' list, sorted by descending NumeroOrdre. Double-clicking a row sends a copy to the editor. The
' editor then raises update events, which are merged back into the in-memory collection, and
' action requests, which open detail dialogs and reload the affected item. Counts and totals are
' recomputed after each reload or update.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Winforms.Krypton.Controls
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Forms

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
  Partial Public NotInheritable Class GestBordereaux
    Inherits BaseForm

    ''' <summary>
    ''' Collection bound to the grid, or Nothing before the first load; OnCompteElements then shows
    ''' zero totals.
    ''' </summary>
    Private _Bordereaux As BordereauCollection
    ''' <summary>
    ''' True only while rebinding after an update, so the CurrentChanged handler does not reset the
    ''' editor that just saved.
    ''' </summary>
    Private _LockControlReset As Boolean
    Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker


    Public Sub New(factureUIWorker As IEditionFactureUIWorker)
      MyBase.New()
      InitializeComponent()
      If factureUIWorker Is Nothing Then Throw New ArgumentNullException("factureUIWorker")
      _FactureUIWorker = factureUIWorker
    End Sub

    Private Sub For_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      _LockControlReset = False
      ' Year list runs from 2000 through the year after the current one, and the current year is
      ' preselected.
      ctlAnnee.FillAnnees(2000, Date.Now.Year + 1)
      ctlAnnee.Annee = New GallaTor.Objets.References.Annee(Date.Now.Year)
      ' Editor events are connected here and disconnected in FormClosing, so the pair must stay
      ' balanced.
      ConnectBaseFormEvents(ucMajBordereau)
      MajAffiche()
      InitBordereaux()
      ucMajBordereau.Reset()
    End Sub

    Private Sub GestBordereaux_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
      DisconnectBaseFormEvents(ucMajBordereau)
    End Sub

    Private Sub dGrid_Cotisations_DoubleClick(sender As Object, e As System.EventArgs) Handles dGrid_Bordereaux.DoubleClick
      Dim bord As Bordereau = TryCast(dBindBordereaux.Current, Bordereau)
      If bord Is Nothing Then Return
      CursorSetHourglass()
      ' A copy is loaded so edits in the control do not touch the bound row until BordereauUpdated
      ' merges them.
      ucMajBordereau.LoadBordereau(bord.Copy())
      CursorSetDefaut()
    End Sub

    Private Sub Btn_Fermer_Click(sender As Object, e As System.EventArgs) Handles Btn_Fermer.Click
      Me.Close()
    End Sub

    Private Sub InitBordereaux()
      ' Columns are defined in the designer; auto-generation would add every public property.
      dGrid_Bordereaux.AutoGenerateColumns = False
      dGrid_Bordereaux.DataSource = dBindBordereaux
    End Sub

    Private Sub MajAffiche()
      Dim affMuse As Boolean
      Dim affGDS As Boolean
      If ctlOrganisme.Organisme IsNot Nothing AndAlso ctlAnnee.Annee IsNot Nothing Then
        Dim Comptabilite = ctlOrganisme.Organisme.GetOptions(ctlAnnee.Annee.PremierJour)
        ' Muse columns appear only for years 2011 onward whose organisme options, read at the
        ' year's first day, mark Muse accounting.
        affMuse = ctlAnnee.Annee >= 2011 And Comptabilite.EstComptabiliteMuse
        affGDS = Comptabilite.EstComptabiliteGDS
      Else
        affMuse = False
        affGDS = False
      End If

      colIconeEnvoiFichierCompta.Visible = affMuse
      colNombreTitresRenseignes.Visible = affMuse
      colTitresCompletes.Visible = affMuse
      colNumeroRemise.Visible = affGDS
      CompteElements()
    End Sub

    Public Sub LoadBordereaux()
      ' Ignores year or organisme changes raised before the form has finished loading.
      If Not Loaded Then Return
      If ctlAnnee.Annee Is Nothing Then Return
      If ctlOrganisme.Organisme Is Nothing Then Return
      CursorSetHourglass()
      ucMajBordereau.CodeAnneeComptable = ctlAnnee.Annee.Notation2Chiffres
      ucMajBordereau.CodeOrganisme = ctlOrganisme.Organisme.IdOrganisme

      ResetActions()

      ' The loader receives HandleBaseFormEvents, through which this form can be notified while
      ' the load runs.
      Dim bords = BordereauCollection.Load(ctlAnnee.Annee, ctlOrganisme.Organisme, False, AddressOf HandleBaseFormEvents)
      ' A fresh collection is always built, so a Nothing result empties the grid instead of
      ' leaving the previous list.
      _Bordereaux = BordereauCollection.NewInstance
      If bords IsNot Nothing Then
        ' Newest order numbers first; for example, order numbers 3, 7 and 5 display as 7, 5, 3.
        _Bordereaux.Fill(True, False, From b In bords Order By b.NumeroOrdre Descending, False)
      End If
      dBindBordereaux.DataSource = _Bordereaux

      InitBordereaux()

      MajAffiche()
      CursorSetDefaut()
    End Sub


    Protected Overrides Sub OnCompteElements(e As System.EventArgs)
      MyBase.OnCompteElements(e)
      txtNbBordereaux.Value = dBindBordereaux.Count
      If _Bordereaux Is Nothing Then
        ' With nothing loaded, the total shows as zero formatted to two decimals.
        txtSommeTotale.Text = 0D.ToCurrencyString(2)
        txtNbPaiements.Value = 0D
      Else
        txtSommeTotale.Text = _Bordereaux.SommeTotale.ToCurrencyString(2)
        txtNbPaiements.Value = _Bordereaux.NombreTotalPaiements
      End If
      StatusSetInfo(FormIcons.Information, "Nb bordereaux : {0}", dBindBordereaux.Count)
    End Sub

    Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
      MyBase.BeginExecQueryAction(e)
      StatusSetInfo(FormIcons.Loupe, "Recherche des bordereaux ...")
    End Sub

    Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
      MyBase.BeginLoadDataAction(e)
      StatusSetInfo(FormIcons.Import, "Chargement des bordereaux ...")
    End Sub

    Private Sub ucMajBordereau_BordereauUpdated(sender As Object, e As BordereauUpdatedEventArgs) Handles ucMajBordereau.BordereauUpdated
      Try
        If e.Action <> ActionRealiseSurObjet.Aucune Then
          ' The change is applied, then the collection is rebuilt from its active items in
          ' descending NumeroOrdre, so an added bordereau with the highest number appears at the
          ' top.
          _Bordereaux.UpdateElement(e.CurrentBordereau, e.Action)
          _Bordereaux = BordereauCollection.NewInstance(_Bordereaux.ActiveItems.OrderByDescending(Function(b) b.NumeroOrdre))
        End If

        ' The guard must wrap the rebinding because ResetBindings can move Current and raise
        ' CurrentChanged.
        _LockControlReset = True
        dBindBordereaux.DataSource = _Bordereaux
        dBindBordereaux.ResetBindings(False)
        _LockControlReset = False

        CompteElements()
      Catch ex As ArgumentNullException
        UserMessage.MessageException(ex)
      Catch ex As UpdateEntityCollectionException(Of Bordereau)
        UserMessage.MessageException(ex)
      End Try
    End Sub

    Private Sub ucMajBordereau_BordereauActionRequested(sender As Object, e As BordereauEventArgs) Handles ucMajBordereau.BordereauActionRequested
      If e.CurrentBordereau Is Nothing Then Return
      CursorSetHourglass()

      Select Case e.Action
        Case ControleBordereauAction.ShowDetail
          Using frm As New Forms.Compta.DetailLot(e.CurrentBordereau, _FactureUIWorker)
            frm.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent, Me)
          End Using

        Case ControleBordereauAction.ShowDetailTitres
          Using frm As New Forms.Compta.DetailTitres(e.CurrentBordereau, False, _FactureUIWorker)
            frm.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.CenterParent, Me)
          End Using

        Case ControleBordereauAction.NonDefini
      End Select

      ' After a dialog closes, the matching row is found by ObjectId and reloaded; -1 means it is
      ' not in the current list, so nothing is refreshed.
      Dim idx = _Bordereaux.FindObjectIndexByGuid(e.CurrentBordereau.ObjectId)

      If idx <> -1 Then
        _Bordereaux(idx).Reload()
        dBindBordereaux.ResetBindings(False)
        CompteElements()
      End If
      CursorSetDefaut()
    End Sub

    Private Sub ctlAnnee_AnneeChanged(sender As Object, e As EventArgs) Handles ctlAnnee.AnneeChanged
      ' The editor is reset before the new year code is assigned, so it never holds a bordereau
      ' from another year.
      ucMajBordereau.Reset()
      ucMajBordereau.CodeAnneeComptable = ctlAnnee.Annee.Notation2Chiffres
      LoadBordereaux()
    End Sub

    Private Sub ctlOrganisme_OrganismeChanged(sender As Object, e As EventArgs) Handles ctlOrganisme.OrganismeChanged
      ucMajBordereau.Reset()
      ucMajBordereau.CodeOrganisme = ctlOrganisme.Organisme.IdOrganisme
      LoadBordereaux()
    End Sub

    Private Sub dBind_Bordereaux_CurrentChanged(sender As Object, e As EventArgs) Handles dBindBordereaux.CurrentChanged
      ' Any other change of selected row clears the editor, so it only edits a row chosen by
      ' double-click.
      If _LockControlReset Then Return
      ucMajBordereau.Reset()
    End Sub

  End Class
End Namespace
