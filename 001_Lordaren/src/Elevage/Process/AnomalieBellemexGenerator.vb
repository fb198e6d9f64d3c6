' Rebuilds the cheptel/Bellemex anomaly list for the Vienne department. It loads the active
' cheptels, checks each one against the anomalies already stored with statut "X", and saves the
' failures. The save and a finalizing stored procedure run inside one transaction. Progress,
' status text and cursor changes are not drawn here but raised as IUserInterfaceEvents, so
' whichever form handles those events displays them. Each Return path first calls OnStatusClear to
' undo the hourglass, status and progress set up at the start.
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports GallaTor.Data.SqlServer
Imports GallaTor.Objets.Core
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Data
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.InterServices.Objets
Imports Lordaren.Bellemex.Process

Namespace Elevage.Process
  Public Class AnomalieBellemexGenerator
    Implements IUserInterfaceEvents

    ''' <summary>
    ''' Returns True when there is nothing to save or after a successful commit. Returns False,
    ''' after a critical message, when the active list is missing or empty or when saving fails.
    ''' </summary>
    Public Function RegenererAnomalies() As Boolean
      OnStatusSetInfo(FormIcons.Processing, "Chargement des cheptels actifs en cours ...")
      OnCursorSetHourglass()
      Dim oActifs As CheptelCollection = CheptelCollection.LoadActifsBrut(Departement.Vienne)
      ' An empty active list is handled like a load failure, so a department with no active
      ' cheptel ends as an error rather than as success.
      If oActifs Is Nothing OrElse oActifs.Count = 0 Then
        OnStatusClear()
        UserMessage.MessageCritical("Génération des anomalies cheptels/Bellemex", "Erreur de chargement de la liste des cheptels actifs.")
        Return False
      End If
      ' Stored anomalies with statut "X" are indexed by cheptel and anomaly code in oAnoSet, which
      ' is handed to every check. A Nothing or empty result leaves the set empty.
      Dim oAnoExistantes As CheptelAnoBellemexCollection = CheptelAnoBellemexCollection.LoadOnlyStatut("X")
      Dim oAnoSet As New AnomalieTiersSet()
      If oAnoExistantes IsNot Nothing AndAlso oAnoExistantes.Count > 0 Then
        For Each oAno As CheptelAnoBellemex In oAnoExistantes
          oAnoSet.Add(oAno.Cheptel, oAno.CodeAnomalie)
        Next
      End If

      OnStatusSetInfo(FormIcons.Processing, "Recalcul des anomalies cheptels/bellemex en cours ...")
      OnProgressBarInitialize(oActifs.Count)
      Dim i As Integer = 0
      Dim oAnos As CheptelAnoBellemexCollection = CheptelAnoBellemexCollection.NewInstance()
      For Each oCheptel As Cheptel In oActifs
        ' The value is set before incrementing, so with 3 cheptels the bar receives 0, 1 and 2
        ' against a maximum of 3.
        OnProgressBarSetValue(i)
        i += 1
        Dim oResultat As TiersBellemexCheckResult = TiersBelterexBellemexChecker.CheckTiers(oCheptel, oAnoSet)
        ' Only failing checks produce an anomaly row; a cheptel that passes adds nothing.
        If Not oResultat.Passed Then
          oAnos.Add(New CheptelAnoBellemex(oCheptel, oResultat))
        End If
      Next
      ' With no new anomaly the method succeeds without opening a transaction, so the finalizing
      ' procedure does not run either.
      If oAnos.Count = 0 Then
        OnStatusClear()
        Return True
      End If
      OnStatusSetInfo(FormIcons.Disquette, "Enregistement des anomalies en cours ...")
      Using oWork As EdeDataWorker = EdeDataWorker.NewInstance()
        ' The returned Guid identifies this transaction and must be passed back to
        ' RollbackTransaction or CommitTransaction.
        Dim gTrans As Guid = oWork.BeginTransaction()
        If Not oAnos.SaveToDatabase Then
          OnStatusClear()
          UserMessage.MessageCritical("Génération des anomalies cheptels/Bellemex", "Une erreur s'est produite dans l'enregistrement des anomalies.")
          oWork.RollbackTransaction(gTrans)
          Return False
        End If
        ' The procedure runs only after a successful save. Its failure rolls back the same
        ' transaction, so the commit below is reached only when both steps succeed.
        If Not oWork.ExecuteNonQuery(System.Data.CommandType.StoredProcedure, "stats.sp_Finalize_ANO_CHEP_BELLEMEX").Success Then
          OnStatusClear()
          UserMessage.MessageCritical("Génération des anomalies cheptels/Bellemex", "Une erreur s'est produite dans l'enregistrement des anomalies.")
          oWork.RollbackTransaction(gTrans)
          Return False
        End If
        ' The commit happens before the Using block disposes the worker.
        oWork.CommitTransaction(gTrans)
      End Using

      OnStatusClear()
      Return True
    End Function

#Region " Gestion des Evènements de l'User Interface "

    Private Sub OnCursorSetHourglass()
      RaiseEvent UICursorSetHourglass(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Extra args go unchanged into StatusSetInfoEventArgs; the calls in this class pass none.
    ''' </summary>
    Private Sub OnStatusSetInfo(ByVal iconIndex As Integer, ByVal message As String, ByVal ParamArray args() As Object)
      RaiseEvent UIStatusSetInfo(Me, New StatusSetInfoEventArgs(iconIndex, message, args))
    End Sub

    ''' <summary>
    ''' Resets the progress bar, clears the status text and restores the default cursor. This
    ''' reverses what RegenererAnomalies set up before loading and looping.
    ''' </summary>
    Private Sub OnStatusClear()
      RaiseEvent UIProgressBarReset(Me, EventArgs.Empty)
      RaiseEvent UIStatusClearInfo(Me, EventArgs.Empty)
      RaiseEvent UICursorSetDefaut(Me, EventArgs.Empty)
    End Sub

    Private Sub OnProgressBarInitialize(ByVal iMaximum As Integer)
      RaiseEvent UIProgressBarInitialize(Me, New ProgressBarInitializeEventArgs(iMaximum))
    End Sub

    Private Sub OnProgressBarSetValue(ByVal iValeur As Integer)
      RaiseEvent UIProgressBarSetValue(Me, New ProgressBarSetValueEventArgs(iValeur))
    End Sub

    Public Event UIChoosePrinterUI(ByVal sender As System.Object, ByVal e As GallaTor.UI.Core.ChoosePrinterEventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UIChoosePrinterUI

    Public Event UIChooseOptionsUI(ByVal sender As System.Object, ByVal e As GallaTor.UI.Core.ChooseOptionsEventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UIChooseOptionsUI
    Public Event UICompteElements(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UICompteElements
    ''' <summary>
    ''' Raised only through OnStatusClear, which undoes the hourglass raised through
    ''' UICursorSetHourglass.
    ''' </summary>
    Public Event UICursorSetDefaut(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UICursorSetDefaut
    Public Event UICursorSetHourglass(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UICursorSetHourglass
    ''' <summary>
    ''' Receives the number of active cheptels as its maximum before the check loop starts.
    ''' </summary>
    Public Event UIProgressBarInitialize(ByVal sender As System.Object, ByVal e As GallaTor.UI.Core.ProgressBarInitializeEventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UIProgressBarInitialize
    Public Event UIProgressBarReset(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UIProgressBarReset
    Public Event UIProgressBarSetValue(ByVal sender As System.Object, ByVal e As GallaTor.UI.Core.ProgressBarSetValueEventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UIProgressBarSetValue
    Public Event UIResetAllStatusInfo(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UIResetAllStatusInfo
    Public Event UIStatusClearInfo(ByVal sender As System.Object, ByVal e As System.EventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UIStatusClearInfo
    Public Event UIStatusSetInfo(ByVal sender As System.Object, ByVal e As GallaTor.UI.Core.StatusSetInfoEventArgs) Implements GallaTor.UI.Core.IUserInterfaceEvents.UIStatusSetInfo
    Public Event UIRefresh(sender As Object, e As EventArgs) Implements IUserInterfaceEvents.UIRefresh

#End Region

  End Class
End Namespace
