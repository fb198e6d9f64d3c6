' Windows Forms screen that searches one herd's entry or exit movements against a delay in days
' over a twelve-month period, and shows them in a bound grid. On load, it builds the period list
' and the cause filter lists, then clears the results. The search button reads the herd, period,
' delay, cause and mode, loads a MvtCollection through the entry or exit statistics loader, and
' then either binds it or clears the grid. _Mouvements is shared between the search, the clearing
' code and the status-bar count, and clearing resets it to an empty collection.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Winforms.Krypton.Controls
Imports GallaTor.Data
Imports GallaTor.Extensions
Imports GallaTor.UI.Core
Imports GallaTor.Winforms.Krypton.Controls
Imports GallaTor.Winforms.Krypton.Forms
Imports ComponentFactory.Krypton.Toolkit

Namespace Elevage.Winforms.Krypton.Forms.Statistiques
''' <summary>
''' Cet écran permet de visualiser les mouvements hors délai au niveau des entrées et sorties des cheptels.
''' </summary>
Partial Public NotInheritable Class VisuStatsHorsDelai
  Inherits BaseForm

#Region "Enums"
  ''' <summary>
  ''' Mode de visualisation des informations d'écran.
  ''' </summary>
  Private Enum ModeVisu
    ''' <summary>
    ''' Starting value of the mode before the check box is read in the search handler.
    ''' </summary>
    NonDefini
    ''' <summary>
    ''' Mode des entrées
    ''' </summary>
    Entrees
    ''' <summary>
    ''' Mode des sorties.
    ''' </summary>
    Sorties
  End Enum
#End Region

#Region "Declaration de classe"
  ''' <summary>
  ''' Key and model are the same start/end date pair; the display text is "start - end" in short
  ''' dates.
  ''' </summary>
  Private Class PeriodeComboItem
    Inherits ComboItem(Of Tuple(Of Date, Date), String)

    Public Sub New(dt1 As Date, dt2 As Date)
      MyBase.New(New Tuple(Of Date, Date)(dt1, dt2), "{0} - {1}".ToFormatInvariant(dt1.ToShortDateString, dt2.ToShortDateString), New Tuple(Of Date, Date)(dt1, dt2))
    End Sub
  End Class

  Private Class PeriodeComboItemCollection
    Inherits ComboItemCollection(Of Tuple(Of Date, Date), String, PeriodeComboItem)

    Public Sub New()
      MyBase.New(False)
    End Sub

    Public Overloads Sub Add(dt1 As Date, dt2 As Date)
      MyBase.Add(New PeriodeComboItem(dt1, dt2))
    End Sub
  End Class

  ''' <summary>
  ''' Key is the cause code and display is "code - label"; the cause constructors also pass the
  ''' cause object as the model, while the id/description constructor passes none.
  ''' </summary>
  Private Class CauseMvtComboItem
    Inherits ComboItem(Of String, String)

    Public Sub New(id As String, description As String)
      MyBase.New(id, description)
    End Sub

    Public Sub New(c As CauseEntree)
      MyBase.New(c.Code, "{0} - {1}".ToFormatInvariant(c.Code, c.Libelle), c)
    End Sub

    Public Sub New(c As CauseSortie)
      MyBase.New(c.Code, "{0} - {1}".ToFormatInvariant(c.Code, c.Libelle), c)
    End Sub
  End Class

  Private Class CauseMvtComboItemCollection
    Inherits ComboItemCollection(Of String, String, CauseMvtComboItem)

    Public Sub New()
      MyBase.New(False)
    End Sub

    Public Overloads Sub Add(id As String, description As String)
      MyBase.Add(New CauseMvtComboItem(id, description))
    End Sub

    Public Overloads Sub Add(c As CauseEntree)
      MyBase.Add(New CauseMvtComboItem(c))
    End Sub

    Public Overloads Sub Add(c As CauseSortie)
      MyBase.Add(New CauseMvtComboItem(c))
    End Sub
  End Class
#End Region

#Region "Variables privées"
  Private _Mouvements As MvtCollection
#End Region

#Region "Evènements de données"
  Private Sub For_Load(sender As Object, e As EventArgs) Handles Me.Load

    Dim cPeriode As New PeriodeComboItemCollection()
    ' Each pass moves the start three months ahead and keeps a twelve-month window: first
    ' 2012-04-01 to 2013-03-31, then 2012-07-01 to 2013-06-30, and so on. The loop stops at the
    ' first window ending after now, so only completed windows are listed, and extract ends as the
    ' latest one.
    Dim d As Date = New Date(2012, 1, 1)
    Dim df As Date
    Dim extract As New Tuple(Of Date, Date)(New Date(2012, 1, 1), New Date(2012, 12, 31))
    While True
      d = d.AddMonths(3)
      Dim dn = d.AddYears(1)
      df = dn.AddDays(-1)
      If df > Date.Now Then Exit While
      cPeriode.Add(d, df)
      extract = New Tuple(Of Date, Date)(d, df)
    End While
    ' extract is the initial selection; if no window completed, it stays calendar 2012, which is
    ' not in the list.
    cmbPeriode.Initialize(cPeriode, extract)

    Dim cEntrees As New CauseMvtComboItemCollection()
    Dim cSorties As New CauseMvtComboItemCollection()

    cEntrees.Add(String.Empty, "[Toutes entrées]")
    cSorties.Add(String.Empty, "[Toutes sorties]")

    ' Only entry causes N, A and P are offered, after the "all" entry whose key is an empty
    ' string.
    For Each entree As CauseEntree In CauseEntreeCollection.Load()
      Select Case entree.Code
        Case "N", "A", "P"
          cEntrees.Add(entree)
      End Select
    Next

    ' Only exit causes E, B, C, M and H are offered.
    For Each sortie As CauseSortie In CauseSortieCollection.Load()
      Select Case sortie.Code
        Case "E", "B", "C", "M", "H"
          cSorties.Add(sortie)
      End Select
    Next

    cmbTypeMvtEntrees.Initialize(cEntrees)
    cmbTypeMvtSorties.Initialize(cSorties)

    ' Sets an empty collection and grid before the count, which reads _Mouvements.Count.
    EffacerMouvements()
    CompteElements()
  End Sub
#End Region

#Region "Evènements de contrôles"

  Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
    Close()
  End Sub

  Private Sub Btn_Rechercher_Click(sender As Object, e As EventArgs) Handles Btn_Rechercher.Click
    Dim cheptelRecherche = CType(ucCheptel.Tiers, Cheptel)
    Dim extract = CType(cmbPeriode.SelectedModel, Tuple(Of Date, Date))
    ' The delay is rounded to zero decimals before conversion, so fractional input becomes whole
    ' days.
    Dim nbreJours As Integer = CType(txtNumDelai.Value.Arrondi(0), Integer)
    Dim motifEntree = CType(cmbTypeMvtEntrees.SelectedItem, CauseMvtComboItem)
    Dim motifSortie = CType(cmbTypeMvtSorties.SelectedItem, CauseMvtComboItem)
    Dim modeExtract As ModeVisu = ModeVisu.NonDefini
    ' Only ckEntrees decides the mode; any other state searches exits.
    If ckEntrees.Checked Then
      modeExtract = ModeVisu.Entrees
    Else
      modeExtract = ModeVisu.Sorties
    End If
    ' All inputs are read before this check, but nothing is loaded when no herd is chosen.
    If cheptelRecherche Is Nothing Then
      UserMessage.MessageCritical("Cheptel non indiqué !", "Pour effectuer la recherche, il faut indiquer le cheptel !")
      Exit Sub
    End If
    If modeExtract = ModeVisu.Entrees Then
      ' The period bounds come from the selected tuple, and the selected cause's model is cast to
      ' the matching cause type.
      _Mouvements = MvtCollection.LoadFromCheptelStatsEntrees(cheptelRecherche, extract.Item1, extract.Item2, nbreJours,
                                                              CType(motifEntree.Model, CauseEntree),
                                                              AddressOf HandleBaseFormEvents)
    Else
      _Mouvements = MvtCollection.LoadFromCheptelStatsSorties(cheptelRecherche, extract.Item1, extract.Item2, nbreJours,
                                                              CType(motifSortie.Model, CauseSortie),
                                                              AddressOf HandleBaseFormEvents)
    End If
    ' Null and empty results both go through clearing, which replaces _Mouvements with an empty
    ' instance.
    If _Mouvements Is Nothing OrElse _Mouvements.Count = 0 Then
      EffacerMouvements()
      UserMessage.MessageInformation("Pas de mouvements trouvés !", "Aucun mouvement " & " n'a été trouvé pour cette recherche.")
    Else
      dBindMvts.DataSource = _Mouvements
      ' False tells the binding source that only the list data changed, not its schema.
      dBindMvts.ResetBindings(False)
    End If
    CompteElements()
  End Sub

  Private Sub btnEffacerMvt_Click(sender As Object, e As EventArgs) Handles btnEffacerMvt.Click
    EffacerMouvements()
  End Sub

  Private Sub ck_CheckedChanged(sender As Object, e As EventArgs) Handles ckEntrees.CheckedChanged, ckSorties.CheckedChanged
    MajAffiche()
  End Sub

#End Region

  Protected Overrides Sub OnCompteElements(e As EventArgs)
    MyBase.OnCompteElements(e)
    ' Assumes _Mouvements is set, which Load ensures by clearing first.
    StatusSetInfo(FormIcons.Information, "Nb mouvements : {0}", _Mouvements.Count)
  End Sub

  ''' <summary>
  ''' Period and delay stay enabled, while each cause list is usable only when its own check box is
  ''' checked.
  ''' </summary>
  Private Sub MajAffiche()
    cmbPeriode.ListeEnabled = True
    txtNumDelai.TextEnabled = True
    cmbTypeMvtEntrees.ListeEnabled = ckEntrees.Checked
    cmbTypeMvtSorties.ListeEnabled = ckSorties.Checked
  End Sub

  Private Sub EffacerMouvements()
    _Mouvements = MvtCollection.NewInstance()
    ' Binding to the Mvt type leaves the grid with its columns but no rows.
    dBindMvts.DataSource = GetType(Mvt)
    CompteElements()
    MajAffiche()
  End Sub

#Region "Gestion des évènements de la barre d'état"
  ''' <summary>
  ''' Affiche la barre d'état de recherche des éléments.
  ''' </summary>
  Protected Overrides Sub BeginExecQueryAction(e As BeginExecQueryEventArgs)
    ' Base behaviour runs first; the status text set here then replaces the status-bar message.
    MyBase.BeginExecQueryAction(e)
    StatusSetInfo(FormIcons.Loupe, "Recherche des éléments ...")
  End Sub

  ''' <summary>
  ''' Affiche la barre d'état de chargement des éléments.
  ''' </summary>
  Protected Overrides Sub BeginLoadDataAction(e As BeginLoadDataEventArgs)
    ' Same order as the query override: the base runs, then the loading message is shown.
    MyBase.BeginLoadDataAction(e)
    StatusSetInfo(FormIcons.Import, "Chargement des éléments ...")
  End Sub

#End Region
End Class
End Namespace
