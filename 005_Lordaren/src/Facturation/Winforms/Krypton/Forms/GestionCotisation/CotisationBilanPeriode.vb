' Lets the user choose an organisme, a campaign year, an espèce and a date range, then either
' opens a detail dialog on the paid cotisation invoices of that period or exports them to an xlsx
' file. Both actions first call GetParams, which validates the choices, then LoadFactures, which
' passes HandleBaseFormEvents so that the query and load overrides below can update the status bar
' while the data loads. The injected invoice UI worker is used only by the detail dialog.
Imports GallaTor.Winforms.Krypton.Forms
Imports Lordaren.Facturation.UIWorkers
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.DictionarySpecialized
Imports Lordaren.InterServices.Objets
Imports GallaTor.Data
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.UI.Specialized

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
    Public NotInheritable Class CotisationBilanPeriode
        Inherits BaseForm

        ''' <summary>
        ''' Set once in the constructor and never Nothing afterwards; it is handed to each DetailLot
        ''' dialog opened by btnBilan.
        ''' </summary>
        Private ReadOnly _FactureUIWorker As IEditionFactureUIWorker

        Public Sub New(ByVal factureUIWorker As IEditionFactureUIWorker)
            MyBase.New

            InitializeComponent()

            ' The check comes after InitializeComponent, so the designer controls exist even when
            ' the constructor throws.
            If (factureUIWorker Is Nothing) Then Throw New ArgumentNullException("factureUIWorker")
            _FactureUIWorker = factureUIWorker
        End Sub

#Region "Méthodes privées d'initialisation de la form"

        Private Sub For_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            Me.ctlAnnee.FillAnnees(2004, True)

            ' Goes back to the previous calendar month: the day before the first day of the
            ' current month falls in the prior month, so with today in March, prec is February and
            ' the range defaults to its first and last days.
            Dim exo As Mois = New Mois(Date.Now)
            Dim prec As Mois = New Mois(exo.PremierJour.AddDays(-1))

            ' The default values always fall between the minimum and maximum set just after,
            ' because the previous month is later than 2000 and earlier than today.
            Me.dtRechDebut.Value = prec.PremierJour
            Me.dtRechDebut.MinDate = New Date(2000, 1, 1)
            Me.dtRechDebut.MaxDate = Date.Now

            Me.dtRechFin.Value = prec.DernierJour
            Me.dtRechFin.MinDate = New Date(2000, 1, 1)
            Me.dtRechFin.MaxDate = Date.Now

            Dim cotisDictionary As CotisationEspeceDictionary = CotisationEspeceDictionary.NewInstance()
            Dim divers As RefDiversComboItemCollection = New RefDiversComboItemCollection()
            ' A synthetic "ALL" entry is added first, ahead of the real espèces taken from the
            ' cotisation dictionary.
            divers.Add(New RefDiversComboItem(New RefFacturationDivers("COTESP", "ALL", "[Toutes espèces]")))

            For Each espece As RefFacturationDivers In RefFacturationDiversCollection.NewInstance(cotisDictionary.Values)
                divers.Add(espece)
            Next

            Me.cmbEspece.Initialize(divers)
            Me.cmbEspece.SelectedValue = "BO"

            ' Print and preview stay disabled, so the only actions offered are the bilan dialog
            ' and the Excel export.
            Me.MajAffiche()
        End Sub
#End Region

#Region "Méthodes abstraites d'extraction de données"
        ''' <summary>
        ''' Returns Nothing after showing a critical message when validation fails, and callers
        ''' treat Nothing as "do not continue".
        ''' </summary>
        Private Function GetParams() As Params
            Dim para As Params = New Params() With {
                .OrgCotis = Me.ctlOrganisme.Organisme,
                .Campagne = Me.ctlAnnee.Annee,
                .Espece = CType(Me.cmbEspece.SelectedModel, RefFacturationDivers),
                .DateDebut = Me.dtRechDebut.Value,
                .DateFin = Me.dtRechFin.Value
                }

            ' Reading ErrorMessage re-runs the validation, so it reflects the values just assigned
            ' above.
            If (Not (String.IsNullOrEmpty(para.ErrorMessage))) Then
                UserMessage.MessageCritical("Paramètres d'extraction non valides !", para.ErrorMessage)
                Return Nothing
            End If
            Return para
        End Function

        Private Sub MajAffiche()
            Me.Btn_Print.Enabled = False
            Me.Btn_Apercu.Enabled = False
            Me.btnBilan.Enabled = True
            Me.btnExportExcel.Enabled = True
        End Sub

        Private Function LoadFactures(para As Params) As FactureCollection
            Dim factures As FactureCollection = Nothing
            ' A Nothing argument yields Nothing without querying, which is how an invalid
            ' GetParams result stops btnBilan.
            If (para IsNot Nothing) Then factures = FactureCollection.LoadCotisationsPayeBordereauPeriode(para.Campagne, para.OrgCotis, para.Espece, para.DateDebut, para.DateFin, AddressOf Me.HandleBaseFormEvents)
            Return factures
        End Function
#End Region

#Region "Gestion des actions sur la feuille"
        Private Sub Btn_Fermer_Click(sender As Object, e As EventArgs) Handles Btn_Fermer.Click
            Me.Close()
        End Sub

        Private Sub PrintButtons_Click(sender As Object, e As EventArgs) Handles Btn_Print.Click, Btn_Apercu.Click

        End Sub

        Private Sub btnBilan_Click(sender As Object, e As EventArgs) Handles btnBilan.Click
            Dim para As Params = Me.GetParams()

            Dim factures As FactureCollection = Me.LoadFactures(para)
            If (factures IsNot Nothing) Then
                ' Using disposes the dialog once its modal session ends.
                Using detail As Compta.DetailLot = New Compta.DetailLot(factures, True, _FactureUIWorker)
                    detail.ShowDialog(GallaTor.Winforms.Core.InitialFormPosition.ScreenCenter, Me)
                End Using
            End If
        End Sub

        Private Sub btnExportExcel_Click(sender As Object, e As EventArgs) Handles btnExportExcel.Click
            Dim para As Params = Me.GetParams()
            If (para Is Nothing) Then Exit Sub

            Me.StatusSetInfo(FormIcons.Disquette, "Choix du nom de fichier Excel ...")

            ' The dates use dd-MM-yyyy with hyphens because slashes are not allowed in Windows
            ' file names; the name takes the form "<IdOrganisme> - Cotisations payées du <début>
            ' au <fin>.xlsx".
            Me.ctlSaveXls.FileName = para.OrgCotis.IdOrganisme & " - Cotisations payées du " & para.DateDebut.ToString("dd-MM-yyyy") & " au " & para.DateFin.ToString("dd-MM-yyyy") & ".xlsx"
            Me.ctlSaveXls.Title = "Choix de chemin de stockage du fichier Excel"
            Me.ctlSaveXls.DefaultExt = "xlsx"
            Me.ctlSaveXls.Filter = "Fichier Excel (*.xlsx)|*.xlsx"
            Me.ctlSaveXls.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Desktop)

            If (Me.ctlSaveXls.ShowDialog() = DialogResult.OK) Then
                Dim fileXlsName As String = Me.ctlSaveXls.FileName

                Me.StatusSetInfo(FormIcons.Import, "Chargement des cotisations ...")

                Dim factures As FactureCollection = Me.LoadFactures(para)
                If (factures Is Nothing) Then Exit Sub

                Dim excel As Process.Export.CotisationListeVersXls = New Process.Export.CotisationListeVersXls(fileXlsName, factures)
                ' Connecting the exporter's events routes its progress to this form, and the
                ' Finally block detaches them even if CreateFile throws, so no handler stays
                ' attached to a discarded exporter.
                Me.ConnectBaseFormEvents(excel)

                Try
                    excel.CreateFile()
                Finally
                    Me.DisconnectBaseFormEvents(excel)
                    Me.ResetAllStatusInfo()
                    Me.CursorSetDefaut()
                End Try
                UserMessage.MessageInformation("Export vers Excel terminé !", "L'export des factures vers le fichier '{0}' est terminé.", fileXlsName)
            End If

            ' Runs whether the save dialog was cancelled or the export finished, clearing the
            ' "Choix du nom de fichier" status set earlier.
            Me.ResetAllStatusInfo()
            Me.CursorSetDefaut()
        End Sub

        ''' <summary>
        ''' Called by the base form when the load query starts, so the status bar shows a search
        ''' message during LoadFactures.
        ''' </summary>
        Protected Overrides Sub BeginExecQueryAction(e As GallaTor.Data.BeginExecQueryEventArgs)
            MyBase.BeginExecQueryAction(e)
            Me.StatusSetInfo(FormIcons.Loupe, "Recherche des cotisations extraites ...")
        End Sub

        ''' <summary>
        ''' Called by the base form when rows start loading after the query, so the status bar
        ''' switches to a loading message.
        ''' </summary>
        Protected Overrides Sub BeginLoadDataAction(e As GallaTor.Data.BeginLoadDataEventArgs)
            MyBase.BeginLoadDataAction(e)
            Me.StatusSetInfo(FormIcons.Import, "Chargement des données ...")
        End Sub
#End Region

        ''' <summary>
        ''' Holds the user's choices for one extraction and validates them each time ErrorMessage is
        ''' read.
        ''' </summary>
        Private Class Params
            Public Sub New()

            End Sub

            Public Property OrgCotis As Organisme
            Public Property Campagne As Annee
            Public Property Espece As RefFacturationDivers
            Public Property DateDebut As Date
            Public Property DateFin As Date

            Dim _ErrorMessage As String

            ''' <summary>
            ''' Calls Evaluate on every read, so it reflects the current property values and is
            ''' never cached.
            ''' </summary>
            Public ReadOnly Property ErrorMessage As String
                Get
                    Evaluate()
                    Return _ErrorMessage
                End Get
            End Property

            ''' <summary>
            ''' Checks run in a fixed order and stop at the first failure, leaving an empty string
            ''' when all pass. A date equal to Nothing is the default Date value. Because the end
            ''' must be strictly after the start, a range from one day to that same day is rejected.
            ''' </summary>
            Private Sub Evaluate()
                _ErrorMessage = String.Empty
                If Me.OrgCotis Is Nothing Then
                    _ErrorMessage = "Veuiller sélectionner une valeur d'organisme pour ce bilan."
                    Exit Sub
                ElseIf Me.Campagne Is Nothing Then
                    _ErrorMessage = "Veuiller sélectionner une valeur de campagne pour ce bilan."
                    Exit Sub
                ElseIf Me.Espece Is Nothing Then
                    _ErrorMessage = "Veuiller sélectionner une valeur d'espèce pour ce bilan."
                    Exit Sub
                ElseIf Me.DateDebut = Nothing Then
                    _ErrorMessage = "Veuiller indiquer une date de début de période pour ce bilan."
                    Exit Sub
                ElseIf Me.DateFin = Nothing Then
                    _ErrorMessage = "Veuiller indiquer une date de fin de période pour ce bilan."
                    Exit Sub
                ElseIf Me.DateFin <= Me.DateDebut Then
                    _ErrorMessage = "La date de fin de période ne peut être inférieur ou égale à la date de début de période pour ce bilan."
                End If

            End Sub

        End Class


    End Class
End Namespace
