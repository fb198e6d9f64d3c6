' Lets the user choose a date period, load the matching BilanBoucBovinElec records into a grid,
' tick some of them and print the ticked ones through the worker's Publipostage. The form keeps
' the loaded collection in _Resultats, and every count, selection change and print reads from it.
' OnCompteElements then updates the status text, the print button and the multi-selection control
' from that collection. After each record is printed it is unticked, so the same records are not
' sent again by the next print.
Imports Lordaren.Elevage.UIWorkers
Imports Lordaren.Elevage.Objets.Statistiques
Imports Lordaren.Elevage.Objets
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports System.ComponentModel
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.Core

Namespace Facturation.Winforms.Krypton.Forms.Extractions
Public NotInheritable Class ExtrListBouclesBovElec
  Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

#Region " Constructeur "

  ''' <summary>
  ''' A worker is required; passing Nothing raises ArgumentNullException after the designer controls
  ''' are built.
  ''' </summary>
  Public Sub New(uiWorker As IBilanBoucBovinElecUIWorker)
    InitializeComponent()
    If uiWorker Is Nothing Then
      Throw New ArgumentNullException("uiWorker")
    End If
    _UIWorker = uiWorker
  End Sub
#End Region

#Region " Attributs "

  ''' <summary>
  ''' Never Nothing after Load, because EffacerResultats replaces it with an empty collection;
  ''' OnCompteElements and the selection handlers read it without checking.
  ''' </summary>
  Private _Resultats As BilanBoucBovinElecCollection
  Private ReadOnly _UIWorker As IBilanBoucBovinElecUIWorker

#End Region

#Region " Handlers "

  ' -------------------------------------------------------------------------------------------------------------------
  Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load
    ' Default period is a half year: when the current month is 1 to 6 it is 1 July to 31 December
    ' of the previous year, otherwise 1 January to 30 June of the current year (month 9 gives
    ' January to June of the same year).
    Dim d As DateTime
    Dim datedebut As DateTime
    Dim datefin As DateTime
    ' date du jour
    d = DateTime.Now
    ' année fiscale
    If d.Month <= 6 Then
      ' On est dans la 2eme moitié de l'année d'avant
      datedebut = New DateTime(d.Year - 1, 7, 1)
      datefin = New DateTime(d.Year - 1, 12, 31)
    Else
      ' On est dans la 1ere moitié de l'année
      datedebut = New DateTime(d.Year, 1, 1)
      datefin = New DateTime(d.Year, 6, 30)
    End If
    ' Date début et date fin
    dtPickDebut.Value = datedebut
    dtPickFin.Value = datefin
    ' Réinitialiser la liste des résultats
    EffacerResultats()
    ' Recounts so the status bar shows zero elements and the print button starts disabled.
    MyBase.CompteElements()
  End Sub
  ' -------------------------------------------------------------------------------------------------------------------
  Private Sub btnFermer_Click(sender As Object, e As EventArgs) Handles btnFermer.Click
    Me.Close()
  End Sub
  ' -------------------------------------------------------------------------------------------------------------------
  Private Sub btnRechercher_Click(sender As Object, e As EventArgs) Handles btnRechercher.Click

    ' Initialisation des variables
    Dim datedebut As DateTime = dtPickDebut.Value
    Dim datefin As DateTime = dtPickFin.Value
    ' On ne déclare pas la variable dataperiode dès le début'
    ' sinon elle est automatiquement remplie avec les dates minimum et maximum du système
    ' Contrôle de date minimum
    If datedebut = Date.MinValue Then
      UserMessage.MessageCritical("Date de début de période obligatoire", "La date de début de période doit être renseignée dans les critères de recherche.")
      Exit Sub
    End If
    If datefin = Date.MinValue Then
      UserMessage.MessageCritical("Date de fin de période obligatoire", _
                                  "La date de fin de période doit être renseignée dans les critères de recherche.")
      Exit Sub
    End If
    ' Equal dates are rejected as well, so the period always spans at least one tick.
    If datefin <= datedebut Then
      UserMessage.MessageCritical("Incohérence de dates de recherche", "La date de fin de période ne peut être inférieure ou égale à la date de début de période dans les critères de recherche.")
      Exit Sub
    End If
    ' Recherche là ou utilisation du sous programme de recherche
    _Resultats = BilanBoucBovinElecCollection.Load(New Periode(datedebut, datefin), AddressOf HandleBaseFormEvents)
    ' A Nothing or empty result resets the grid to the empty collection instead of binding
    ' Nothing, which keeps the _Resultats rule intact.
    If _Resultats Is Nothing OrElse _Resultats.Count = 0 Then
      EffacerResultats()
      ' Aucun élément trouvé
      GallaTor.UI.Core.UserMessage.MessageInformation("Pas d'éléments trouvés !", "Aucun élément n'a été trouvé pour cette recherche.")
      Exit Sub
    End If
    ' Rechargement des données
    Me.dBindResultats.DataSource = _Resultats
    ' False means the columns stay as they are and only the rows are rebound.
    Me.dBindResultats.ResetBindings(False)
    MyBase.CompteElements()
  End Sub
  ' -------------------------------------------------------------------------------------------------------------------
  Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

    ' Without a mail-merge target there is nothing to print to, so nothing is queued.
    If _UIWorker.Publipostage Is Nothing Then Exit Sub

    MyBase.ConnectBaseFormEvents(_UIWorker.Publipostage)
    ' Subscribed just for this print run so each printed record is unticked as it goes out.
    AddHandler _UIWorker.Publipostage.RecordPrinted, AddressOf HandleRecordPrinted
    Try
      ' Remplir la liste d'impression avec les éléments sélectionnés
      For Each stat As BilanBoucBovinElec In _Resultats
        If stat.Selected = True Then
          _UIWorker.Ajouter(stat)
        End If
      Next
      ' Lancer l'impression
      _UIWorker.Publipostage.Print(False)
    Finally
      ' Runs even when Print throws, so the handlers never pile up over repeated clicks.
      MyBase.DisconnectBaseFormEvents(_UIWorker.Publipostage)
      RemoveHandler _UIWorker.Publipostage.RecordPrinted, AddressOf HandleRecordPrinted
    End Try

    MyBase.CursorSetDefaut()
    ' The count drops by the number of printed records, which may disable the print button again.
    MyBase.CompteElements()

  End Sub
  ' -------------------------------------------------------------------------------------------------------------------
  Private Sub btnEffacer_Click(sender As Object, e As EventArgs) Handles btnEffacer.Click
    EffacerResultats()
  End Sub
  ' -------------------------------------------------------------------------------------------------------------------
  Private Sub MultiSel_Liste_SelectAll(sender As Object, e As EventArgs) Handles MultiSel_Liste.SelectAll
    Me.CursorSetHourglass()
    ' Suppressing list notifications avoids one grid update per item during the bulk change.
    _Resultats.RaiseListChangedEvents = False
    _Resultats.SelectAll()
    _Resultats.RaiseListChangedEvents = True
    ' Needed because the suppressed notifications never told the grid that the rows changed.
    Me.dGridMvt.Refresh()
    Me.CompteElements()
    Me.CursorSetDefaut()
  End Sub
  ' -------------------------------------------------------------------------------------------------------------------
  Private Sub MultiSel_Liste_SelectNone(sender As Object, e As EventArgs) Handles MultiSel_Liste.SelectNone
    Me.CursorSetHourglass()
    _Resultats.RaiseListChangedEvents = False
    _Resultats.SelectNone()
    _Resultats.RaiseListChangedEvents = True
    Me.dGridMvt.Refresh()
    MyBase.CompteElements()
    Me.CursorSetDefaut()
  End Sub
  ' -------------------------------------------------------------------------------------------------------------------
  Private Sub dGridMvt_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles dGridMvt.CurrentCellDirtyStateChanged
    ' A checkbox only updates its bound Selected value when the edit is committed; committing here
    ' makes the count reflect the click at once rather than after the cell loses focus.
    If TypeOf CType(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell Is DataGridViewCheckBoxCell Then
      dGridMvt.CommitEdit(DataGridViewDataErrorContexts.Commit)
      Me.CompteElements()
      ' Pushes the committed value of the current row back through the binding source.
      Me.dBindResultats.ResetCurrentItem()
    End If
  End Sub

#End Region

#Region " Méthodes "

  ' -------------------------------------------------------------------------------------------------------------------
  Protected Overrides Sub OnCompteElements(e As EventArgs)
    MyBase.OnCompteElements(e)

    ' An empty collection shows zero counts and keeps printing disabled.
    If _Resultats.Count = 0 Then
      MyBase.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, "Nb éléments : {0}  -  Nb éléments sélect. : {1}", 0, 0)
      Me.btnPrint.Enabled = False
    Else
      Dim nbselect As Integer = _Resultats.NombreTotalSelectionne
      MyBase.StatusSetInfo(GallaTor.UI.Core.FormIcons.Information, _
                            "Nb éléments : {0}  -  Nb éléments sélect. : {1}", _
                            _Resultats.Count, nbselect)
      ' Printing is allowed only while at least one record is ticked.
      Me.btnPrint.Enabled = (nbselect > 0)
    End If

    ' Tells the select-all/none control how many rows it acts on.
    Me.MultiSel_Liste.LinkedElementsCount = Me._Resultats.Count

  End Sub
  ' -------------------------------------------------------------------------------------------------------------------
  Private Sub EffacerResultats()
    ' A fresh empty collection, so later counts and selection handlers never meet Nothing.
    _Resultats = BilanBoucBovinElecCollection.NewInstance()
    ' Binding to the type rather than an instance keeps the grid's columns while it shows no rows.
    Me.dBindResultats.DataSource = GetType(BilanBoucBovinElec)
    MyBase.CompteElements()
  End Sub

#End Region

#Region " Handlers de EditingBaseForm"

  ''' <summary>
  ''' Status text shown while the search query runs, after the base form has done its own handling.
  ''' </summary>
  Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
    MyBase.BeginExecQueryAction(e)
    MyBase.StatusSetInfo(FormIcons.Loupe, "Recherche des éléments ...")
  End Sub

  ''' <summary>
  ''' Status text shown while the found records are being loaded.
  ''' </summary>
  Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
    MyBase.BeginLoadDataAction(e)
    MyBase.StatusSetInfo(FormIcons.Import, "Chargement des éléments ...")
  End Sub


  ''' <summary>
  ''' Unticking the printed record leaves only unprinted ones selected if printing stops part way.
  ''' </summary>
  Private Sub HandleRecordPrinted(sender As Object, e As EntityEventArgs(Of BilanBoucBovinElec))
    If e.Current IsNot Nothing Then
      e.Current.Selected = False
    End If
  End Sub
#End Region

End Class
End Namespace
