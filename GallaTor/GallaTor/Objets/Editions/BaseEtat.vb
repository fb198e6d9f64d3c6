Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports GallaTor.Data
Imports GallaTor.Objets.Core
Imports GallaTor.UI.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Base of the printed reports (états) drawn through System.Drawing on a PrintDocument. A report
    ''' checks and prepares its data (CheckDataIsValid), counts its pages (InternalCalculNombrePages,
    ''' before OnDocumentBeginPrint, on the default page) and draws each page (OnDocumentPrintPage)
    ''' with the drawing helpers, whose coordinates start at the top-left corner of the margins. The
    ''' last <see cref="HauteurPiedPage"/> of the height inside the margins holds the footer
    ''' (PrintBasDePage). Apercu shows the pages in a preview, Imprimer sends them to the printer given.
    ''' The screen follows the run through the data-processing events: the check of the data as a
    ''' query (an error when the run fails), the pages drawn as a loading.
    ''' </summary>
    Public MustInherit Class BaseEtat
        Implements IDisposable, IDataProcesssingEvents

        ''' <summary>
        ''' Printer name that ImprimerPdf puts on the document's settings; it must match an
        ''' installed printer's name exactly, or printing fails.
        ''' </summary>
        Private Const _ImprimantePdf As String = "Microsoft Print to PDF"

        ''' <summary>
        ''' The one PrintDocument of the report: Apercu, Imprimer and ImprimerPdf all run it, and
        ''' the constructor wires its four events to the Document_ handlers below.
        ''' </summary>
        Private ReadOnly _Document As PrintDocument
        Private ReadOnly _HauteurPiedPage As Single
        ''' <summary>
        ''' Set only while Document_PrintPage runs OnDocumentPrintPage, and Nothing otherwise, so a
        ''' drawing helper called outside a page throws through the Graphics property.
        ''' </summary>
        Private _Graphics As Graphics
        ''' <summary>
        ''' Reset to 1 by each BeginPrint and raised by one after each page, so it always names the
        ''' page about to be drawn.
        ''' </summary>
        Private _CurrentPageNumber As Integer
        Private _TotalPages As Integer
        Private _DatePrint As Date
        Private _IsExecutingQuery As Boolean
        Private _IsDataLoading As Boolean
        ''' <summary>
        ''' New for each print run; the BeginLoadData, DataLoading and EndLoadData events of one run
        ''' all carry it, so listeners can match a run's pages together.
        ''' </summary>
        Private _BlocPages As Guid

        ''' <summary>
        ''' One StringFormat per alignment, shared by every report in the process; callers must not
        ''' change or dispose the formats they get back.
        ''' </summary>
        Private Shared ReadOnly _Formats As New Dictionary(Of ContentAlignment, StringFormat)

#Region " Constructeurs "

        ''' <summary>
        ''' A report named <paramref name="nomDocument"/>, printed in <paramref name="nombreCopies"/>
        ''' copies on <paramref name="imprimante"/> (the default printer when empty), margins in
        ''' hundredths of an inch, with a footer <paramref name="hauteurPiedPage"/> high.
        ''' </summary>
        Protected Sub New(ByVal nomDocument As String, ByVal orientationPaysage As Boolean, ByVal hauteurPiedPage As Single, ByVal marges As Margins, ByVal imprimante As String, ByVal nombreCopies As Integer)
            ' The footer height is kept in drawing units, measured from the bottom of the margin
            ' area; PrintBasDePage draws inside it.
            _HauteurPiedPage = hauteurPiedPage
            _Document = New PrintDocument()
            _Document.DocumentName = nomDocument
            ' An empty or Nothing name leaves the PrintDocument's own printer, which is the
            ' default printer.
            If Not String.IsNullOrEmpty(imprimante) Then _Document.PrinterSettings.PrinterName = imprimante
            ' Zero or negative gives one copy. A count above Short.MaxValue makes CShort throw
            ' OverflowException.
            _Document.PrinterSettings.Copies = CShort(Math.Max(1, nombreCopies))
            _Document.DefaultPageSettings.Landscape = orientationPaysage
            ' Nothing keeps the printer's default margins.
            If marges IsNot Nothing Then _Document.DefaultPageSettings.Margins = marges
            ' PrintDocument raises BeginPrint once, then QueryPageSettings and PrintPage for each
            ' page until HasMorePages is False, then EndPrint; the handlers below rely on that
            ' order.
            AddHandler _Document.BeginPrint, AddressOf Document_BeginPrint
            AddHandler _Document.QueryPageSettings, AddressOf Document_QueryPageSettings
            AddHandler _Document.PrintPage, AddressOf Document_PrintPage
            AddHandler _Document.EndPrint, AddressOf Document_EndPrint
        End Sub

#End Region

#Region " Propriétés "

        ''' <summary>Name of the document, as the print queue shows it.</summary>
        Public ReadOnly Property NomDocument As String
            Get
                Return _Document.DocumentName
            End Get
        End Property

        ''' <summary>Height kept for the footer at the bottom of the margins.</summary>
        Protected ReadOnly Property HauteurPiedPage As Single
            Get
                Return _HauteurPiedPage
            End Get
        End Property

        ''' <summary>Number of the page being drawn, from 1.</summary>
        Protected ReadOnly Property CurrentPageNumber As Integer
            Get
                Return _CurrentPageNumber
            End Get
        End Property

        ''' <summary>Pages counted by the last CalculerNombrePages.</summary>
        Protected ReadOnly Property TotalPages As Integer
            Get
                Return _TotalPages
            End Get
        End Property

        ''' <summary>When the print run started.</summary>
        Protected ReadOnly Property DatePrint As Date
            Get
                Return _DatePrint
            End Get
        End Property

#End Region

#Region " Formats d'alignement "

        ''' <summary>
        ''' Builds the format of an alignment on first use and reuses it after that. The lock covers
        ''' the lookup and the add together, so two threads cannot both add the same key.
        ''' </summary>
        Private Shared Function GetFormat(ByVal alignement As ContentAlignment) As StringFormat
            SyncLock _Formats
                Dim sf As StringFormat = Nothing
                If Not _Formats.TryGetValue(alignement, sf) Then
                    sf = New StringFormat()
                    Select Case alignement
                        Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                            sf.Alignment = StringAlignment.Near
                        Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                            sf.Alignment = StringAlignment.Center
                        ' The right-hand alignments, and any value outside the nine named ones,
                        ' align Far.
                        Case Else
                            sf.Alignment = StringAlignment.Far
                    End Select
                    Select Case alignement
                        Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                            sf.LineAlignment = StringAlignment.Near
                        Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                            sf.LineAlignment = StringAlignment.Center
                        ' Bottom alignments, and any value outside the nine named ones, sit Far
                        ' vertically.
                        Case Else
                            sf.LineAlignment = StringAlignment.Far
                    End Select
                    _Formats.Add(alignement, sf)
                End If
                Return sf
            End SyncLock
        End Function

        ''' <summary>
        ''' These nine properties are the only ways the class reaches GetFormat, one for each
        ''' ContentAlignment member.
        ''' </summary>
        Protected Shared ReadOnly Property TxtAlignTopLeft As StringFormat
            Get
                Return GetFormat(ContentAlignment.TopLeft)
            End Get
        End Property

        Protected Shared ReadOnly Property TxtAlignTopCenter As StringFormat
            Get
                Return GetFormat(ContentAlignment.TopCenter)
            End Get
        End Property

        Protected Shared ReadOnly Property TxtAlignTopRight As StringFormat
            Get
                Return GetFormat(ContentAlignment.TopRight)
            End Get
        End Property

        Protected Shared ReadOnly Property TxtAlignMiddleLeft As StringFormat
            Get
                Return GetFormat(ContentAlignment.MiddleLeft)
            End Get
        End Property

        Protected Shared ReadOnly Property TxtAlignMiddleCenter As StringFormat
            Get
                Return GetFormat(ContentAlignment.MiddleCenter)
            End Get
        End Property

        Protected Shared ReadOnly Property TxtAlignMiddleRight As StringFormat
            Get
                Return GetFormat(ContentAlignment.MiddleRight)
            End Get
        End Property

        Protected Shared ReadOnly Property TxtAlignBottomLeft As StringFormat
            Get
                Return GetFormat(ContentAlignment.BottomLeft)
            End Get
        End Property

        Protected Shared ReadOnly Property TxtAlignBottomCenter As StringFormat
            Get
                Return GetFormat(ContentAlignment.BottomCenter)
            End Get
        End Property

        Protected Shared ReadOnly Property TxtAlignBottomRight As StringFormat
            Get
                Return GetFormat(ContentAlignment.BottomRight)
            End Get
        End Property

#End Region

#Region " Ce que l'état définit "

        ''' <summary>Checks and prepares the data; False (after telling the user) prints nothing.</summary>
        Protected MustOverride Function CheckDataIsValid() As Boolean

        ''' <summary>Number of pages the data takes on the page given.</summary>
        Protected MustOverride Function InternalCalculNombrePages(ByVal e As EtatPrintPageEventArgs) As Integer

        ''' <summary>
        ''' Called at the start of a run, after TotalPages is counted and BeginLoadData is raised.
        ''' </summary>
        Protected MustOverride Sub OnDocumentBeginPrint(ByVal e As PrintEventArgs)

        ''' <summary>Before each page: the report may change its settings (orientation...).</summary>
        Protected MustOverride Sub OnDocumentQueryPageSettings(ByVal e As QueryPageSettingsEventArgs)

        ''' <summary>Draws the page <see cref="CurrentPageNumber"/>; sets HasMorePages while pages remain.</summary>
        Protected MustOverride Sub OnDocumentPrintPage(ByVal e As EtatPrintPageEventArgs)

        ''' <summary>
        ''' Called at the end of a run, before EndLoadData is raised.
        ''' </summary>
        Protected MustOverride Sub OnDocumentEndPrint(ByVal e As PrintEventArgs)

#End Region

#Region " Impression "

        ''' <summary>Shows the report in a print preview.</summary>
        Public Sub Apercu()
            ' The preview dialog runs the document's print events itself to render the pages, so
            ' the page count and drawing run here as they do when printing.
            Executer(Sub()
                         Using dlg As New PrintPreviewDialog()
                             dlg.Document = _Document
                             dlg.ShowDialog()
                         End Using
                     End Sub)
        End Sub

        ''' <summary>Prints the report on its printer.</summary>
        Public Sub Imprimer()
            ' Print starts the BeginPrint, QueryPageSettings, PrintPage and EndPrint sequence on
            ' the printer in the settings.
            Executer(AddressOf _Document.Print)
        End Sub

        ''' <summary>Prints the report into the PDF file <paramref name="fichier"/>.</summary>
        Public Sub ImprimerPdf(ByVal fichier As String)
            If String.IsNullOrEmpty(fichier) Then Throw New ArgumentNullException(NameOf(fichier))
            ' These settings stay on the document after the call, so a later Imprimer or Apercu on
            ' the same report still uses this printer and file.
            _Document.PrinterSettings.PrinterName = _ImprimantePdf
            _Document.PrinterSettings.PrintToFile = True
            _Document.PrinterSettings.PrintFileName = fichier
            Imprimer()
        End Sub

        ''' <summary>Runs <paramref name="impression"/> once the data is checked.</summary>
        Protected Overridable Sub Executer(ByVal impression As Action)
            If impression Is Nothing Then Throw New ArgumentNullException(NameOf(impression))
            ' One identifier for the Begin, End and Error events of this run, so listeners can
            ' pair them.
            Dim requete As Guid = Guid.NewGuid()
            ' Only the data check is timed: Elapsed is read just after CheckDataIsValid, before
            ' any printing.
            Dim duree As Stopwatch = Stopwatch.StartNew()
            OnDataProcessing(DataProcessingEventType.BeginExecQuery, New BeginExecQueryEventArgs(requete, CommandType.Text, NomDocument))
            Try
                Dim valide As Boolean = CheckDataIsValid()
                ' EndExecQuery is raised even when the check returns False. In that case nothing
                ' prints and no load events follow.
                OnDataProcessing(DataProcessingEventType.EndExecQuery, New EndExecQueryEventArgs(requete, duree.Elapsed))
                If valide Then impression()
            Catch ex As Exception
                OnDataProcessing(DataProcessingEventType.ExecQueryError, New ExecQueryErrorEventArgs(requete, NomDocument, ex))
                Throw
            End Try
        End Sub

        ''' <summary>Counts the pages again (<see cref="TotalPages"/>) on the page given.</summary>
        Protected Sub CalculerNombrePages(ByVal e As EtatPrintPageEventArgs)
            _TotalPages = InternalCalculNombrePages(e)
        End Sub

        Private Sub Document_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
            ' Taken once per run, so every page's footer shows the same date, including in a
            ' preview.
            _DatePrint = Date.Now
            _CurrentPageNumber = 1
            ' Pages are counted on the default page settings, before OnDocumentQueryPageSettings
            ' can change any page.
            Dim ps As PageSettings = _Document.DefaultPageSettings
            Dim page As Rectangle = ps.Bounds
            Dim m As Margins = ps.Margins
            ' The rectangle inside the margins in page coordinates. For example, an 850 by 1100
            ' page with margins of 100 gives (100, 100, 650, 900).
            Dim marges As New Rectangle(page.Left + m.Left, page.Top + m.Top, page.Width - m.Left - m.Right, page.Height - m.Top - m.Bottom)
            ' The count gets no Graphics (Nothing as the first argument), so
            ' InternalCalculNombrePages must work from the rectangles and settings.
            CalculerNombrePages(New EtatPrintPageEventArgs(Nothing, marges, page, ps))
            _BlocPages = Guid.NewGuid()
            ' Raised after the count, so listeners get the number of pages the run expects.
            OnDataProcessing(DataProcessingEventType.BeginLoadData, New BeginLoadDataEventArgs(_TotalPages, _BlocPages))
            OnDocumentBeginPrint(e)
        End Sub

        Private Sub Document_QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
            OnDocumentQueryPageSettings(e)
        End Sub

        Private Sub Document_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
            ' The report draws into its own arguments; HasMorePages and Cancel are copied back to
            ' the printing event afterwards.
            Dim ev As New EtatPrintPageEventArgs(e)
            _Graphics = e.Graphics
            ' The state is saved so the translation below does not carry over to the next page or
            ' to other users of the Graphics object.
            Dim etat As GraphicsState = _Graphics.Save()
            Try
                ' Moves the origin to the top-left corner of the margins, which is why the drawing
                ' helpers take coordinates from there. For example, with 100 margins, DrawString
                ' at (0, 0) lands at page point (100, 100).
                _Graphics.TranslateTransform(e.MarginBounds.Left, e.MarginBounds.Top)
                OnDocumentPrintPage(ev)
            Finally
                _Graphics.Restore(etat)
                _Graphics = Nothing
            End Try
            e.HasMorePages = ev.HasMorePages
            e.Cancel = ev.Cancel
            ' Raised before the number is raised, so it reports the page just drawn (1 for the
            ' first page).
            OnDataProcessing(DataProcessingEventType.DataLoading, New DataLoadingEventArgs(_CurrentPageNumber, _TotalPages, _BlocPages))
            _CurrentPageNumber += 1
        End Sub

        Private Sub Document_EndPrint(ByVal sender As Object, ByVal e As PrintEventArgs)
            ' The report finishes first, then the listeners learn that loading has ended.
            OnDocumentEndPrint(e)
            OnDataProcessing(DataProcessingEventType.EndLoadData, New EndLoadDataEventArgs(_BlocPages))
        End Sub

#End Region

#Region " Pied de page et messages "

        ''' <summary>Footer: print date on the left, document name in the middle, "Page n sur N" on the right.</summary>
        Protected Sub PrintBasDePage(ByVal e As EtatPrintPageEventArgs)
            ' The current page number and the document name fill the footer.
            PrintBasDePage(e, NomDocument, CurrentPageNumber)
        End Sub

        ''' <summary>Footer with <paramref name="libelle"/> in the middle and page <paramref name="numeroPage"/> of <see cref="TotalPages"/>.</summary>
        Protected Sub PrintBasDePage(ByVal e As EtatPrintPageEventArgs, ByVal libelle As String, ByVal numeroPage As Integer)
            If e Is Nothing Then Throw New ArgumentNullException(NameOf(e))
            ' The last HauteurPiedPage of the margin height, across its full width. For example, a
            ' margin height of 900 and a footer of 30 give a zone from y 870 to 900.
            Dim zone As New RectangleF(0, e.MarginBounds.Height - HauteurPiedPage, e.MarginBounds.Width, HauteurPiedPage)
            ' The separator line sits on the top edge of the footer zone.
            DrawLine(Pens.Black, zone.Left, zone.Top, zone.Right, zone.Top)
            ' The font is created and disposed on each call; the three texts share it and are
            ' aligned to the bottom of the zone.
            Using f As New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point)
                DrawString(DatePrint.ToShortDateString(), f, Brushes.Black, zone, TxtAlignBottomLeft)
                DrawString(libelle, f, Brushes.Black, zone, TxtAlignBottomCenter)
                ' The invariant culture keeps the numbers free of culture-specific digits.
                ' TotalPages is the count from the start of the run, so it can differ from the
                ' pages actually drawn if the report ends early or late.
                DrawString(String.Format(Globalization.CultureInfo.InvariantCulture, "Page {0} sur {1}", numeroPage, TotalPages), f, Brushes.Black, zone, TxtAlignBottomRight)
            End Using
        End Sub

        ''' <summary>Tells the user there is nothing to print.</summary>
        Protected Sub PromptInfoNoElement()
            UserMessage.MessageInformation(NomDocument, "Aucun élément à imprimer.")
        End Sub

        ''' <summary>Tells the user a parameter the report needs is not set.</summary>
        Protected Sub PromptParamNotInitialized(ByVal nomParametre As String)
            UserMessage.MessageWarning(NomDocument, "Le paramètre '{0}' n'est pas initialisé : impression impossible.", nomParametre)
        End Sub

#End Region

#Region " Dessin (coordonnées depuis le coin haut gauche des marges) "

        ''' <summary>
        ''' Guards every drawing helper: outside Document_PrintPage there is no page to draw on, so
        ''' a call throws instead of drawing on a disposed surface.
        ''' </summary>
        Private ReadOnly Property Graphics As Graphics
            Get
                If _Graphics Is Nothing Then Throw New InvalidOperationException("Aucune page n'est en cours d'impression.")
                Return _Graphics
            End Get
        End Property

        Protected Sub DrawString(ByVal s As String, ByVal font As Font, ByVal brush As Brush, ByVal layoutRectangle As RectangleF, ByVal format As StringFormat)
            Graphics.DrawString(s, font, brush, layoutRectangle, format)
        End Sub

        Protected Sub DrawString(ByVal s As String, ByVal font As Font, ByVal brush As Brush, ByVal layoutRectangle As RectangleF)
            Graphics.DrawString(s, font, brush, layoutRectangle)
        End Sub

        Protected Sub DrawString(ByVal s As String, ByVal font As Font, ByVal brush As Brush, ByVal x As Single, ByVal y As Single)
            Graphics.DrawString(s, font, brush, x, y)
        End Sub

        Protected Function MeasureString(ByVal s As String, ByVal font As Font) As SizeF
            Return Graphics.MeasureString(s, font)
        End Function

        Protected Sub DrawLine(ByVal pen As Pen, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
            Graphics.DrawLine(pen, x1, y1, x2, y2)
        End Sub

        Protected Sub DrawRectangle(ByVal pen As Pen, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            Graphics.DrawRectangle(pen, x, y, width, height)
        End Sub

        Protected Sub FillRectangle(ByVal brush As Brush, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            Graphics.FillRectangle(brush, x, y, width, height)
        End Sub

        Protected Sub FillRectangle(ByVal brush As Brush, ByVal rect As RectangleF)
            Graphics.FillRectangle(brush, rect)
        End Sub

        Protected Sub DrawImage(ByVal image As Image, ByVal x As Single, ByVal y As Single, ByVal width As Single, ByVal height As Single)
            Graphics.DrawImage(image, x, y, width, height)
        End Sub

        Protected Sub DrawArc(ByVal pen As Pen, ByVal rect As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
            Graphics.DrawArc(pen, rect, startAngle, sweepAngle)
        End Sub

        ''' <summary>
        ''' Draws the lines of a table of <paramref name="nbLignes"/> rows <paramref name="hLigne"/> high
        ''' and <paramref name="nbColonnes"/> columns <paramref name="lColonne"/> wide from <paramref name="coin"/>;
        ''' returns the y just below it.
        ''' </summary>
        Protected Function PrintTableau(ByVal coin As PointF, ByVal nbLignes As Integer, ByVal nbColonnes As Integer, ByVal hLigne As Single, ByVal lColonne As Single) As Single
            ' Each row and column has the same size, so the table's full width and height are
            ' products.
            Dim largeur As Single = nbColonnes * lColonne
            Dim hauteur As Single = nbLignes * hLigne
            ' The loop runs from 0 to nbLignes, giving nbLignes + 1 horizontal lines. For example,
            ' 3 rows 20 high from y 100 draw lines at 100, 120, 140 and 160, and the function
            ' returns 160.
            For i As Integer = 0 To nbLignes
                DrawLine(Pens.Black, coin.X, coin.Y + i * hLigne, coin.X + largeur, coin.Y + i * hLigne)
            Next
            ' Likewise nbColonnes + 1 vertical lines, each as high as the whole table; with 0 rows
            ' they have no length.
            For j As Integer = 0 To nbColonnes
                DrawLine(Pens.Black, coin.X + j * lColonne, coin.Y, coin.X + j * lColonne, coin.Y + hauteur)
            Next
            ' The y just below the bottom line, where the next block can start.
            Return coin.Y + hauteur
        End Function

        ''' <summary>The cell (<paramref name="ligne"/>, <paramref name="colonne"/>, from 0) of a table drawn by PrintTableau, less <paramref name="marges"/>.</summary>
        Protected Shared Function GetCaseTableau(ByVal coin As PointF, ByVal ligne As Integer, ByVal colonne As Integer, ByVal hLigne As Single, ByVal lColonne As Single, ByVal marges As Margins) As RectangleF
            ' Nothing means the cell fills its whole grid square.
            If marges Is Nothing Then marges = New Margins(0, 0, 0, 0)
            ' Margins are whole numbers, subtracted inside the cell. For example, corner (10,
            ' 100), row 1, column 2, height 20, width 50 and margins of 2 give (112, 122, 46, 16).
            Return New RectangleF(coin.X + colonne * lColonne + marges.Left, coin.Y + ligne * hLigne + marges.Top,
                                  lColonne - marges.Left - marges.Right, hLigne - marges.Top - marges.Bottom)
        End Function

        ''' <summary>A rectangle with corners rounded to <paramref name="rayon"/>.</summary>
        Protected Sub DrawCurvedRectangle(ByVal pen As Pen, ByVal rect As RectangleF, ByVal rayon As Single)
            ' The corner diameter is capped by the shorter side so opposite arcs never overlap.
            ' For example, a 100 by 40 rectangle with a radius of 30 gets d = min(60, 40) = 40.
            Dim d As Single = Math.Min(2 * rayon, Math.Min(rect.Width, rect.Height))
            ' A radius of zero or less, or an empty side, draws a plain rectangle.
            If d <= 0 Then
                Graphics.DrawRectangle(pen, rect.X, rect.Y, rect.Width, rect.Height)
                Return
            End If
            Using path As New GraphicsPath()
                ' The arcs run clockwise from the top-left corner; each added arc joins the end of
                ' the one before, and CloseFigure joins the last to the first.
                path.AddArc(rect.X, rect.Y, d, d, 180, 90)
                path.AddArc(rect.Right - d, rect.Y, d, d, 270, 90)
                path.AddArc(rect.Right - d, rect.Bottom - d, d, d, 0, 90)
                path.AddArc(rect.X, rect.Bottom - d, d, d, 90, 90)
                path.CloseFigure()
                Graphics.DrawPath(pen, path)
            End Using
        End Sub

#End Region

#Region " IDataProcesssingEvents "

        ''' <summary>
        ''' Each of these events is raised only through OnDataProcessing, which also sets the two
        ''' state flags below.
        ''' </summary>
        Public Event DataProcessingEventOccured As EventHandler(Of DataProcessingEventArgs) Implements IDataProcesssingEvents.DataProcessingEventOccured
        Public Event BeginExecQuery As EventHandler(Of BeginExecQueryEventArgs) Implements IDataQueryExecEvents.BeginExecQuery
        Public Event EndExecQuery As EventHandler(Of EndExecQueryEventArgs) Implements IDataQueryExecEvents.EndExecQuery
        Public Event ExecQueryError As EventHandler(Of ExecQueryErrorEventArgs) Implements IDataQueryExecEvents.ExecQueryError
        Public Event BeginLoadData As EventHandler(Of BeginLoadDataEventArgs) Implements IDataLoading.BeginLoadData
        Public Event DataLoading As EventHandler(Of DataLoadingEventArgs) Implements IDataLoading.DataLoading
        Public Event EndLoadData As EventHandler(Of EndLoadDataEventArgs) Implements IDataLoading.EndLoadData

        Public ReadOnly Property IsExecutingQuery As Boolean Implements IDataQueryExecEvents.IsExecutingQuery
            Get
                Return _IsExecutingQuery
            End Get
        End Property

        Public ReadOnly Property IsDataLoading As Boolean Implements IDataLoading.IsDataLoading
            Get
                Return _IsDataLoading
            End Get
        End Property

        ''' <summary>Raises the event of <paramref name="eventType"/>, then DataProcessingEventOccured.</summary>
        Private Sub OnDataProcessing(ByVal eventType As DataProcessingEventType, ByVal e As EventArgs)
            Select Case eventType
                Case DataProcessingEventType.BeginExecQuery
                    ' The flags change before the events are raised, so handlers already see the
                    ' new state.
                    _IsExecutingQuery = True
                    RaiseEvent BeginExecQuery(Me, DirectCast(e, BeginExecQueryEventArgs))
                Case DataProcessingEventType.EndExecQuery
                    _IsExecutingQuery = False
                    RaiseEvent EndExecQuery(Me, DirectCast(e, EndExecQueryEventArgs))
                ' An error ends both the check and any loading, whichever was under way.
                Case DataProcessingEventType.ExecQueryError
                    _IsExecutingQuery = False
                    _IsDataLoading = False
                    RaiseEvent ExecQueryError(Me, DirectCast(e, ExecQueryErrorEventArgs))
                Case DataProcessingEventType.BeginLoadData
                    _IsDataLoading = True
                    RaiseEvent BeginLoadData(Me, DirectCast(e, BeginLoadDataEventArgs))
                Case DataProcessingEventType.DataLoading
                    RaiseEvent DataLoading(Me, DirectCast(e, DataLoadingEventArgs))
                Case DataProcessingEventType.EndLoadData
                    _IsDataLoading = False
                    RaiseEvent EndLoadData(Me, DirectCast(e, EndLoadDataEventArgs))
            End Select
            ' Raised after the specific event, for every type, so one handler can follow the whole
            ' run.
            RaiseEvent DataProcessingEventOccured(Me, New DataProcessingEventArgs(eventType, e))
        End Sub

#End Region

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing the document ends the report's use of it; Apercu and Imprimer cannot run
            ' after this.
            _Document.Dispose()
            GC.SuppressFinalize(Me)
        End Sub

    End Class

End Namespace
