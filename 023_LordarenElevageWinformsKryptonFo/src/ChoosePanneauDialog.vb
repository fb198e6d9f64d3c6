' Dialog that lets the user pick a placard model plus either a printer (print mode) or a storage
' folder (save mode); the mode given to the constructor decides which controls are shown. On Load
' it records the current default printer as both old and new printer, fills the printer list with
' that printer preselected, and fills the model list sorted by title. OK stores the chosen model's
' type and printer name, and in save mode stays open until the folder exists; Cancel clears the
' model and sets CancelPrint. The caller reads the public properties once the form has closed.
Imports System.Drawing.Printing
Imports GallaTor
Imports GallaTor.UI.Core

Public Enum PanneauMode

    Impression
    Enregistrement

End Enum

Public NotInheritable Class ChoosePanneauDialog
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements GallaTor.UI.Core.IUserChoosePrinter

#Region "Membres"

    ''' <summary>
    ''' Set once by the constructor; Load and OK branch on it.
    ''' </summary>
    Private ReadOnly _Mode As PanneauMode
    Private _OldPrinter As String
    Private _NewPrinter As String
    ''' <summary>
    ''' Becomes True only through the no-printer path in Load or through Cancel; OK sets it back to
    ''' False.
    ''' </summary>
    Private _CancelPrint As Boolean
    Private _ModelSelected As Type

#End Region

#Region "Propriétés"

    Public ReadOnly Property CancelPrint() As Boolean Implements GallaTor.UI.Core.IUserChoosePrinter.CancelPrint
        Get
            Return _CancelPrint
        End Get
    End Property

    Public ReadOnly Property NewPrinter() As String Implements GallaTor.UI.Core.IUserChoosePrinter.NewPrinter
        Get
            Return _NewPrinter
        End Get
    End Property

    Public ReadOnly Property OldPrinter() As String Implements GallaTor.UI.Core.IUserChoosePrinter.OldPrinter
        Get
            Return _OldPrinter
        End Get
    End Property

    ''' <summary>
    ''' Read live from the textbox, so it only means something in save mode, where the textbox is
    ''' visible.
    ''' </summary>
    Public ReadOnly Property FolderSelected As String
        Get
            Return txtFolder.Text
        End Get
    End Property

    Public ReadOnly Property ModelSelected As Type
        Get
            Return _ModelSelected
        End Get
    End Property

#End Region

#Region "Constructeurs"

    Public Sub New(mode As PanneauMode)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        _Mode = mode
        If _Mode = PanneauMode.Impression Then
            Me.Text = "Choix du type de pancarte et de l'impression"
            Me.BanniereTexte = "Choisissez le modèle de pancarte que vous souhaitez utiliser ainsi que l'imprimante adaptée à l'impression de ce type de pancarte."
            LblTitre1.Text = "Choix de l'imprimante"
            cmbPrinter.Visible = True
            txtFolder.Visible = False
            btnSelFolder.Visible = False
            PictureBox1.Image = My.Resources.Resources.Printer
        ElseIf _Mode = PanneauMode.Enregistrement Then
            Me.Text = "Choix du type de pancarte et du dossier de stockage"
            Me.BanniereTexte = "Choisissez le modèle de pancarte que vous souhaitez utiliser ainsi que le dossier de stockage des pancartes générées."
            LblTitre1.Text = "Choix du dossier de stockage"
            cmbPrinter.Visible = False
            txtFolder.Visible = True
            btnSelFolder.Visible = True
            PictureBox1.Image = My.Resources.Resources.save_all
        Else
            ' An enum variable can hold any integer, so any value other than the two members ends
            ' up here.
            Throw New InvalidOperationException("Le mode donné en paramètre pour l'ouverture de cette fenêtre n'est pas conforme.")
        End If

    End Sub

#End Region

#Region "Gestion des évènements"

    Private Sub For_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' This check runs only in print mode, so with no printer installed the dialog closes
        ' with CancelPrint set only when printing is wanted.
        If _Mode = PanneauMode.Impression AndAlso PrinterSettings.InstalledPrinters.Count = 0 Then

            UserMessage.MessageCritical("Pas d'imprimante installée !", "L'impression demandé va être annulée car aucune imprimante n'est installée sur cet ordianateur.")
            _CancelPrint = True
            Me.Close()

        Else

            ' Stays 0 if the default printer's name matches no installed printer; for example,
            ' with default "X" absent from the list, the first printer is preselected.
            Dim NumOldPrinter As Integer
            ' A new PrinterSettings carries the default printer's name; old and new start equal so
            ' the caller can compare them to see whether the user changed printer.
            With New PrinterSettings
                _OldPrinter = .PrinterName
                _NewPrinter = .PrinterName
            End With

            Dim aImprimante As New GallaTor.UI.Specialized.IntegerComboItemCollection
            For i As Integer = 0 To PrinterSettings.InstalledPrinters.Count - 1
                If _OldPrinter = PrinterSettings.InstalledPrinters.Item(i) Then
                    NumOldPrinter = i
                End If
                ' Key is the index, while display text and model are both the printer name, which
                ' is why OK can cast SelectedModel to String.
                aImprimante.Add(i, PrinterSettings.InstalledPrinters.Item(i), PrinterSettings.InstalledPrinters.Item(i))
            Next
            cmbPrinter.Initialize(aImprimante, NumOldPrinter)

            ' Initialisation de la liste des modèles de pancartes
            Dim aModels As New GallaTor.UI.Specialized.IntegerComboItemCollection
            ' Each item is keyed by CodeModele and shown by Titre, and it carries the placard
            ' object itself as its model, which OK and ValueChanged cast back.
            For Each pa In Lordaren.Elevage.Objets.ManifElevage.PanneauxtManifElevageCollection.NewInstance.OrderBy(Function(m) m.Titre)
                aModels.Add(pa.CodeModele, pa.Titre, pa)
            Next
            cmbPancarte.Initialize(aModels)
            cmbPancarte.SelectFirstItem()

        End If

    End Sub

    Private Sub btnSelFolder_Click(sender As Object, e As EventArgs) Handles btnSelFolder.Click

        Using oFolderBrowser = New FolderBrowserDialog
            oFolderBrowser.RootFolder = Environment.SpecialFolder.Desktop
            ' The dialog result is ignored; the textbox takes SelectedPath whichever button closed
            ' the browser.
            oFolderBrowser.ShowDialog(Me)
            txtFolder.Text = oFolderBrowser.SelectedPath
        End Using

    End Sub

    Private Sub Btn_OK_Click(sender As System.Object, e As System.EventArgs) Handles Btn_OK.Click

        ' Only the runtime type of the selected placard is kept, so the caller gets its concrete
        ' class rather than this instance.
        With CType(cmbPancarte.SelectedModel, Editions.Publipostages.PanneauBovinBasePublipostage)
            _ModelSelected = .GetType
        End With
        _NewPrinter = CType(cmbPrinter.SelectedModel, String)
        ' These fields are written before the folder check, so a rejected OK leaves them updated
        ' while the form stays open; the next OK overwrites them.
        _CancelPrint = False
        ' Only save mode validates; print mode closes at once.
        If _Mode = PanneauMode.Enregistrement AndAlso Not System.IO.Directory.Exists(FolderSelected) Then
            UserMessage.MessageCritical("Dossier de stockage non valide", "Le dossier de stockage n'est pas défini ou il n'existe pas. Veuillez sélectionner un dossier valide avant de poursuivre.")
            Exit Sub
        End If
        Me.Close()

    End Sub

    Private Sub Btn_Annuler_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Annuler.Click

        _ModelSelected = Nothing
        _CancelPrint = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Evènement déclenché lorsque l'utilisateur change de modèle de panneau
    ''' </summary>
    ''' <param name="sender">Contrôle à l'origine de l'évènement</param>
    ''' <param name="e">Arguments de l'évènement</param>
    Private Sub cmbPancarte_ValueChanged(sender As Object, e As EventArgs) Handles cmbPancarte.ValueChanged

        ' Binds the selected placard to dBindModeles; with no selection, binding to the type keeps
        ' the bound controls' structure but shows no data.
        Dim oPanneau As Editions.Publipostages.PanneauBovinBasePublipostage = CType(cmbPancarte.SelectedModel, Editions.Publipostages.PanneauBovinBasePublipostage)
        If oPanneau IsNot Nothing Then
            dBindModeles.DataSource = oPanneau
        Else
            dBindModeles.DataSource = GetType(Editions.Publipostages.PanneauBovinBasePublipostage)
        End If

    End Sub

#End Region

End Class
