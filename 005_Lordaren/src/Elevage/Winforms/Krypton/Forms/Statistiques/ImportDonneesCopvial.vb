' Loads raw COPVIAL records from a sheet of an Excel file into a grid bound through
' dBind_DonneesCopvial. The user can then tick rows one by one or select all or none. Each load,
' tick or bulk selection calls CompteElements, which reaches OnCompteElements. That method
' refreshes the status counts and decides whether the integration button is enabled.
Imports GallaTor.Winforms.Krypton.Forms
Imports GallaTor.UI.Core
Imports GallaTor.Data
Imports Lordaren.Elevage.Objets.ControlePerfViande

Namespace Elevage.Winforms.Krypton.Forms.Statistiques
Public NotInheritable Class ImportDonneesCopvial

#Region " Déclarations "

    ''' <summary>
    ''' Holds the loaded collection for the select-all and select-none handlers. It stays Nothing
    ''' until a load returns a collection, which is why those handlers test it first.
    ''' </summary>
    Private _DonneesCopvial As ImportDonneesBrutesCopvialCollection

#End Region

#Region " Constructeur "

    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

    End Sub

#End Region

#Region " Form "

    Private Sub For_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Restricts the file picker to .xls workbooks.
        TxtFile_FichierCopvial.Filter = "Fichier Excel (*.xls)|*.xls"

    End Sub

#End Region

#Region " dGrid_Cotisations "

    Private Sub dGrid_Cotisations_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dGrid_Cotisations.CurrentCellDirtyStateChanged

        ' A check box edit stays pending until the cell is left, so it is committed at once. This
        ' lets the tick reach the bound item before the counts are recomputed and the current row
        ' is redrawn.
        If TypeOf (CType(sender, GallaTor.Winforms.Krypton.Controls.DataGridView).CurrentCell) Is DataGridViewCheckBoxCell Then

            dGrid_Cotisations.CommitEdit(DataGridViewDataErrorContexts.Commit)

            MyBase.CompteElements()

            dBind_DonneesCopvial.ResetCurrentItem()

        End If

    End Sub

#End Region

#Region " Btn_Fermer "

    Private Sub Btn_Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Fermer.Click

        Me.Close()

    End Sub

#End Region

#Region " Btn_Rechercher "

    Private Sub Btn_Rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Rechercher.Click

        Me.LoadDonneesBrutesCopvial()

    End Sub

#End Region

#Region " MultiSelectBovins "

    Private Sub MultiSelectBovins_SelectAll(ByVal sender As Object, ByVal e As EventArgs) Handles MultiSelectBovins.SelectAll

        If Not _DonneesCopvial Is Nothing Then

            _DonneesCopvial.SelectAll()
            ' The selection is changed on the items directly, so the grid is repainted to show the
            ' new check states.
            dGrid_Cotisations.Refresh()
            MyBase.CompteElements()

        End If

    End Sub

    Private Sub MultiSelectBovins_SelectNone(ByVal sender As Object, ByVal e As EventArgs) Handles MultiSelectBovins.SelectNone

        If Not _DonneesCopvial Is Nothing Then

            _DonneesCopvial.SelectNone()
            dGrid_Cotisations.Refresh()
            MyBase.CompteElements()

        End If

    End Sub

#End Region

#Region " Btn_Integration "

    Private Sub Btn_Integration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Integration.Click

        Me.IntegrationDonneesBrutesCopvial()

    End Sub

#End Region

#Region " Methodes "

    Private Sub LoadDonneesBrutesCopvial()

        ' A missing or empty path stops here with a message, before the loader is ever called.
        If Not IO.File.Exists(TxtFile_FichierCopvial.NomFichier) Then

            UserMessage.MessageCritical("Erreur d'accès au fichier Excel !", "Le chemin d'accès au fichier Excel n'est pas défini ou est non valide.")
            Exit Sub

        End If

        ' The loader can return Nothing, and the branch below handles that case.
        _DonneesCopvial = ImportDonneesBrutesCopvialCollection.Load(TxtFile_FichierCopvial.NomFichier, Txt_NomFeuille.Text)

        If _DonneesCopvial Is Nothing Then

            ' Binding to the item type keeps the grid columns but leaves the list empty, so the
            ' binding count becomes 0.
            dBind_DonneesCopvial.DataSource = GetType(ImportDonneesBrutesCopvial)

        Else

            ' Every fresh load starts with nothing selected, so integration stays disabled until a
            ' row is ticked.
            _DonneesCopvial.SelectNone()
            dBind_DonneesCopvial.DataSource = _DonneesCopvial

        End If

        MyBase.CompteElements()

    End Sub

    Private Sub IntegrationDonneesBrutesCopvial()

        UserMessage.MessageWarning(Me.Name, "A faire")

    End Sub

#End Region

#Region " OnCompteElements "

    Protected Overrides Sub OnCompteElements(ByVal e As System.EventArgs)

        MyBase.OnCompteElements(e)

        ' An empty binding covers both a failed load and an empty sheet, and it avoids casting a
        ' list that is bound only to a type.
        If dBind_DonneesCopvial.Count = 0 Then

            MyBase.StatusSetInfo(FormIcons.Information, "Nb données brutes COPVIAL récupérées : {0}  -  Nb données brutes COPVIAL sélect. : {1}", 0, 0)

            Btn_Integration.Enabled = False

        Else

            Dim _ImportDonneesBrutesCopvialCollection As ImportDonneesBrutesCopvialCollection = CType(dBind_DonneesCopvial.List, ImportDonneesBrutesCopvialCollection)

            MyBase.StatusSetInfo(FormIcons.Information, _
                                 "Nb données brutes COPVIAL récupérées : {0}  -  Nb données brutes COPVIAL sélect. : {1}", _
                                 _ImportDonneesBrutesCopvialCollection.Count, _ImportDonneesBrutesCopvialCollection.NombreTotalSelectionne)

            ' Both conditions must hold. For example, with 12 rows, 3 ticked and a sheet name
            ' filled in, the button is enabled; with 0 ticked it is not.
            Btn_Integration.Enabled = _ImportDonneesBrutesCopvialCollection.NombreTotalSelectionne > 0 And Not String.IsNullOrEmpty(Txt_NomFeuille.Text)

        End If

        ' Gives the multi-select control the row count so it can relate its all/none actions to
        ' the grid contents.
        MultiSelectBovins.LinkedElementsCount = dBind_DonneesCopvial.Count

    End Sub

#End Region

#Region " BeginExecQueryAction "

    Protected Overrides Sub BeginExecQueryAction(ByVal e As BeginExecQueryEventArgs)

        MyBase.BeginExecQueryAction(e)

        ' Shows a search status while the query runs.
        MyBase.StatusSetInfo(FormIcons.Loupe, "Recherche des éléments ...")

    End Sub

#End Region

#Region " BeginLoadDataAction "

    Protected Overrides Sub BeginLoadDataAction(ByVal e As GallaTor.Data.BeginLoadDataEventArgs)

        MyBase.BeginLoadDataAction(e)

        ' Shows a loading status while data is being read.
        MyBase.StatusSetInfo(FormIcons.Import, "Chargement des éléments ...")

    End Sub

#End Region

End Class
End Namespace
