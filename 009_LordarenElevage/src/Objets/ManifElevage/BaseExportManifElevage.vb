' Exports a Groupe to a file in Word, Excel or another format. ExportWord, ExportExcel and
' ExportOtherFormat all pass through the private Export routine. Export asks the UI for a
' destination through the ShowSaveFileDialog event, then calls the matching overridable
' ProcessExport method. Derived classes supply the format flags, file extension, filter and dialog
' title, and override the ProcessExport methods they handle. The class reaches its UI only by
' raising events (status bar, cursor, progress bar, print preview). The identifier, title and
' description are set by the protected constructor and exposed read-only.
Imports GallaTor.ObjectsManagement
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core
Imports System.Drawing
Imports Lordaren.Elevage.Objets.ManifElevage.Exports

Namespace Objets.ManifElevage

  <Serializable>
  Public MustInherit Class BaseExportManifElevage
    Inherits BaseEntity
    Implements IUserInterfaceEvents
    Implements IGdiUserInterfaceEvents

#Region "Constantes"

    ''' <summary>
    ''' Used only by Export's dispatch; it is private, so outside code picks a format through the
    ''' three public Export methods.
    ''' </summary>
    Private Enum TypeExport
      OtherFormat = 0
      Excel = 1
      Word = 2
    End Enum

    ''' <summary>Tabulation</summary>
    Protected Const Tab As Char = CChar(vbTab)

    ''' <summary>Retour à la ligne</summary>
    Protected Const RC As String = vbCrLf

#End Region 'Constantes

#Region "Evenements"

    ''' <summary>
    ''' Affichage du dialogue de choix du fichier à sauvegarder
    ''' </summary>
    Public Event ShowSaveFileDialog As EventHandler(Of ExportManifestationSaveDialogEventArgs)
    ''' <summary>
    ''' Handlers fill NomFichier or set Cancel on the args object they receive. Export reads those
    ''' values back as soon as this call returns, so a handler must set them before it returns.
    ''' </summary>
    Protected Overridable Sub OnShowSaveFileDialog(e As ExportManifestationSaveDialogEventArgs)
      RaiseEvent ShowSaveFileDialog(Me, e)
    End Sub

#Region "IUserInterfaceEvents"

    ''' <summary>
    ''' Each event is paired with a protected overridable raiser so derived exporters can report
    ''' progress or request printing. The base raises only the save dialog, cursor and status events
    ''' itself.
    ''' </summary>
    Public Event UIRefresh As EventHandler Implements IUserInterfaceEvents.UIRefresh
    Protected Overridable Sub OnUIRefresh(e As EventArgs)
      RaiseEvent UIRefresh(Me, e)
    End Sub

    Public Event UIChooseOptionsUI As EventHandler(Of ChooseOptionsEventArgs) Implements IUserInterfaceEvents.UIChooseOptionsUI
    Protected Overridable Sub OnUIChooseOptionsUI(e As ChooseOptionsEventArgs)
      RaiseEvent UIChooseOptionsUI(Me, e)
    End Sub

    Public Event UIChoosePrinterUI As EventHandler(Of ChoosePrinterEventArgs) Implements IUserInterfaceEvents.UIChoosePrinterUI
    Protected Overridable Sub OnUIChoosePrinterUI(e As ChoosePrinterEventArgs)
      RaiseEvent UIChoosePrinterUI(Me, e)
    End Sub

    Public Event UICompteElements As EventHandler Implements IUserInterfaceEvents.UICompteElements
    Protected Overridable Sub OnUICompteElements(e As EventArgs)
      RaiseEvent UICompteElements(Me, e)
    End Sub

    Public Event UICursorSetDefaut As EventHandler Implements IUserInterfaceEvents.UICursorSetDefaut
    Protected Overridable Sub OnUICursorSetDefaut(e As EventArgs)
      RaiseEvent UICursorSetDefaut(Me, e)
    End Sub

    Public Event UICursorSetHourglass As EventHandler Implements IUserInterfaceEvents.UICursorSetHourglass
    Protected Overridable Sub OnUICursorSetHourglass(e As EventArgs)
      RaiseEvent UICursorSetHourglass(Me, e)
    End Sub

    Public Event UIGdiPrintPreviewUI As EventHandler(Of GdiPrintPreviewEventArgs) Implements IGdiUserInterfaceEvents.UIGdiPrintPreviewUI
    Protected Overridable Sub OnUIGdiPrintPreviewUI(e As GdiPrintPreviewEventArgs)
      RaiseEvent UIGdiPrintPreviewUI(Me, e)
    End Sub

    Public Event UIProgressBarInitialize As EventHandler(Of ProgressBarInitializeEventArgs) Implements IUserInterfaceEvents.UIProgressBarInitialize
    Protected Overridable Sub OnUIProgressBarInitialize(e As ProgressBarInitializeEventArgs)
      RaiseEvent UIProgressBarInitialize(Me, e)
    End Sub

    Public Event UIProgressBarReset As EventHandler Implements IUserInterfaceEvents.UIProgressBarReset
    Protected Overridable Sub OnUIProgressBarReset(e As EventArgs)
      RaiseEvent UIProgressBarReset(Me, e)
    End Sub

    Public Event UIProgressBarSetValue As EventHandler(Of ProgressBarSetValueEventArgs) Implements IUserInterfaceEvents.UIProgressBarSetValue
    Protected Overridable Sub OnUIProgressBarSetValue(e As ProgressBarSetValueEventArgs)
      RaiseEvent UIProgressBarSetValue(Me, e)
    End Sub

    Public Event UIResetAllStatusInfo As EventHandler Implements IUserInterfaceEvents.UIResetAllStatusInfo
    Protected Overridable Sub OnUIResetAllStatusInfo(e As EventArgs)
      RaiseEvent UIResetAllStatusInfo(Me, e)
    End Sub

    Public Event UIStatusClearInfo As EventHandler Implements IUserInterfaceEvents.UIStatusClearInfo
    Protected Overridable Sub OnUIStatusClearInfo(e As EventArgs)
      RaiseEvent UIStatusClearInfo(Me, e)
    End Sub

    Public Event UIStatusSetInfo As EventHandler(Of StatusSetInfoEventArgs) Implements IUserInterfaceEvents.UIStatusSetInfo
    Protected Overridable Sub OnUIStatusSetInfo(e As StatusSetInfoEventArgs)
      RaiseEvent UIStatusSetInfo(Me, e)
    End Sub

#End Region 'IUserInterfaceEvents

#End Region 'Evenements

#Region "Attributs & Proprietes"

    ''' <summary>
    ''' Identity comes from IdExport's ToString, so two exporters built with the same identifier
    ''' report the same identity.
    ''' </summary>
    Public Overrides ReadOnly Property IdentiteEntiteMetier() As String
      Get
        Return IdExport.ToString()
      End Get
    End Property

    Public Overrides ReadOnly Property TypeEntiteMetier() As String
      Get
        ' The same label is returned for every derived exporter.
        Return "Export de données de manifestation d'élevage"
      End Get
    End Property

    ''' <summary>Identifiant</summary>
    Private _IdExport As TypeExportManifestation
    Public ReadOnly Property IdExport() As TypeExportManifestation
      Get
        Return _IdExport
      End Get
    End Property

    ''' <summary>Titre</summary>
    Private _Titre As String
    Public ReadOnly Property Titre() As String
      Get
        Return _Titre
      End Get
    End Property

    ''' <summary>Description</summary>
    Private _Description As String
    Public ReadOnly Property Description() As String
      Get
        Return _Description
      End Get
    End Property

    ''' <summary>
    ''' Le module est utilisable
    ''' </summary>
    Public Overridable ReadOnly Property Active() As Boolean
      Get
        ' The base reports every exporter as usable; a derived class overrides this to return
        ' False.
        Return True
      End Get
    End Property

#Region "Images"

    ''' <summary>
    ''' When not selected, returns a new blank 16×16 bitmap instead of Nothing, so a consumer always
    ''' gets an image of the same size. A new bitmap is created on each read.
    ''' </summary>
    Public ReadOnly Property SelectedImage() As Image
      Get
        If Selected = False Then Return New Bitmap(16, 16)
        Return My.Resources.arrow_left_orange
      End Get
    End Property

    ''' <summary>
    ''' Same blank-bitmap rule as SelectedImage, driven by CanExportOther.
    ''' </summary>
    Public ReadOnly Property CanExportOtherImage() As Image
      Get
        If CanExportOther = False Then Return New Bitmap(16, 16)
        Return My.Resources.page_white_text
      End Get
    End Property

    ''' <summary>
    ''' Same blank-bitmap rule, driven by CanExportWord.
    ''' </summary>
    Public ReadOnly Property CanExportWordImage() As Image
      Get
        If CanExportWord = False Then Return New Bitmap(16, 16)
        Return My.Resources.page_word
      End Get
    End Property

    ''' <summary>
    ''' Same blank-bitmap rule, driven by CanExportExcel.
    ''' </summary>
    Public ReadOnly Property CanExportExcelImage() As Image
      Get
        If CanExportExcel = False Then Return New Bitmap(16, 16)
        Return My.Resources.page_excel
      End Get
    End Property

#End Region 'Images

#End Region 'Attributs & Proprietes

#Region "Methodes"

#Region "Export"

    Private Sub Export(tyEx As TypeExport, grp As Groupe)
      ' A null group returns silently, before any status or cursor event is raised.
      If grp Is Nothing Then Return

      '--- Nettoie la barre de statut
      OnUIStatusClearInfo(EventArgs.Empty)

      '--- Choix du nom du fichier
      '--- Affiche "Sélection de l'emplacement du fichier..." dans la barre de statut
      OnUIStatusSetInfo(New StatusSetInfoEventArgs(FormIcons.Disquette, "Sélection de l'emplacement du fichier ..."))

      ' A fresh args object is created for each export, so a name chosen earlier is never reused.
      Dim ev As New ExportManifestationSaveDialogEventArgs()
      OnShowSaveFileDialog(ev)

      '--- Sort si pas de fichier
      If ev.Cancel OrElse String.IsNullOrEmpty(ev.NomFichier) Then Return
      ' Only wraps the path; nothing is created or checked on disk here. A malformed path throws
      ' at this point, before the hourglass is set, so there is no cursor to restore.
      Dim fichier As New IO.FileInfo(ev.NomFichier)

      '--- Indique que le traitement est en cours
      OnUIStatusSetInfo(New StatusSetInfoEventArgs(FormIcons.Processing, "Extraction en cours ..."))

      ' Set before the Try so the Finally restores the cursor only after it has actually been
      ' changed.
      OnUICursorSetHourglass(EventArgs.Empty)
      Try

      '--- Export selon choix
      Select Case tyEx
        Case TypeExport.Word : ProcessExportWord(grp, fichier)
        Case TypeExport.Excel : ProcessExportExcel(grp, fichier)
        Case TypeExport.OtherFormat : ProcessExportOtherFormat(grp, fichier)
        ' Reached only if a value outside the enum is passed. Exit Sub inside the Try still runs
        ' the Finally block.
        Case Else : Exit Sub
      End Select
      Finally

      ' Reached whether the chosen ProcessExport returns normally or throws; the cursor and status
      ' are restored on every path.
      OnUICursorSetDefaut(EventArgs.Empty)

      '--- Nettoie la barre de statut
      OnUIStatusClearInfo(EventArgs.Empty)
      End Try
    End Sub

    ''' <summary>
    ''' Export vers un autre format
    ''' </summary>
    ''' <param name="grp">Manifestation</param>
    Public Sub ExportOtherFormat(grp As Groupe)
      Export(TypeExport.OtherFormat, grp)
    End Sub

    ''' <summary>
    ''' Indique si l'objet peut exporter vers un autre format
    ''' </summary>
    Public MustOverride ReadOnly Property CanExportOther() As Boolean

    ''' <summary>
    ''' CanExportWord is not checked here. If ProcessExportWord is not overridden, the base version
    ''' throws once the hourglass is set; the Finally restores the cursor and status, then the
    ''' exception reaches the caller.
    ''' </summary>
    Public Sub ExportWord(grp As Groupe)
      Export(TypeExport.Word, grp)
    End Sub

    ''' <summary>
    ''' Indique si l'objet peut exporter vers Word
    ''' </summary>
    Public MustOverride ReadOnly Property CanExportWord() As Boolean

    Public Sub ExportExcel(grp As Groupe)
      Export(TypeExport.Excel, grp)
    End Sub

    ''' <summary>
    ''' Indique si l'objet peut exporter vers Excel
    ''' </summary>
    Public MustOverride ReadOnly Property CanExportExcel() As Boolean

    ''' <summary>
    ''' Extension de fichier standard
    ''' </summary>
    Public MustOverride ReadOnly Property FileExtension() As String

    ''' <summary>
    ''' Type de fichier pour le dialogue de sauvegarde de fichier
    ''' </summary>
    Public MustOverride ReadOnly Property Filter() As String

    ''' <summary>
    ''' Titre du dialogue de sauvegarde de fichier
    ''' </summary>
    Public MustOverride ReadOnly Property DialogTitle() As String

#End Region 'Export

#Region "ProcessExport"

    ''' <summary>
    ''' Traitement de l'export vers un autre format
    ''' </summary>
    ''' <param name="grp">Manifestation</param>
    ''' <param name="fichier">Fichier destination</param>
    Protected Overridable Sub ProcessExportOtherFormat(grp As Groupe, fichier As IO.FileInfo)
      ' This base version throws NotImplementedException, which leaves Export after its Finally
      ' block and reaches the caller of ExportOtherFormat.
      Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Traitement de l'export vers Word
    ''' </summary>
    ''' <param name="grp">Manifestation</param>
    ''' <param name="fichier">Fichier destination</param>
    Protected Overridable Sub ProcessExportWord(grp As Groupe, fichier As IO.FileInfo)
      Throw New NotImplementedException()
    End Sub

    ''' <summary>
    ''' Traitement de l'export vers Excel
    ''' </summary>
    ''' <param name="grp">Manifestation</param>
    ''' <param name="fichier">Fichier destination</param>
    Protected Overridable Sub ProcessExportExcel(grp As Groupe, fichier As IO.FileInfo)
      Throw New NotImplementedException()
    End Sub

#End Region 'ProcessExport

#End Region 'Methodes

#Region "Constructeurs"

    ''' <summary>
    ''' After this, the identifier, title and description cannot change, because their properties
    ''' have no setters.
    ''' </summary>
    Protected Sub New(id As TypeExportManifestation, title As String, descript As String)
      _IdExport = id
      _Titre = title
      _Description = descript
    End Sub

#Region "Serialization"

    ''' <summary>
    ''' Only the base class state is restored from the serialization info.
    ''' </summary>
    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
      MyBase.New(info, context)
    End Sub

    <System.Security.SecurityCritical>
    Public Overrides Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
      ' Delegates entirely to the base class and adds no entries of its own.
      MyBase.GetObjectData(info, context)
    End Sub

    Protected Overrides Sub InternalSerializeOwnedData(writer As GallaTor.FastSerializer.SerializationWriter, context As Object)
      ' A null writer is rejected before the base class sees it; nothing beyond the base data is
      ' written.
      If writer Is Nothing Then Throw New ArgumentNullException("writer")
      MyBase.InternalSerializeOwnedData(writer, context)
    End Sub

#End Region 'Serialization

#End Region 'Constructeurs

  End Class 'BaseExportManifElevage

End Namespace
