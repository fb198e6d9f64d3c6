Imports System.Threading
Imports GallaTor.Objets.Core
Imports GallaTor.Office.Interop

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A Word document of a publipostage, printed for each entity of type TEntity: the derived class
    ''' names its template (OnLoadingDocuments), fills it for one entity (OnDocumentBeginWriteData) and
    ''' empties it again for the next one (OnDocumentResetWrittenData).
    ''' </summary>
    Public MustInherit Class BaseWordInteropDocument(Of TEntity As BaseEntity)
        Implements IDisposable

        Private ReadOnly _NombreExemplaires As Integer
        Private _Application As WordApplication
        Private _Document As WordDocument

        Protected Sub New(nombreExemplaires As Integer)
            _NombreExemplaires = nombreExemplaires
        End Sub

#Region "Propriétés"

        Public MustOverride ReadOnly Property Description As String

        ''' <summary>Copies printed for each entity.</summary>
        Public ReadOnly Property NombreExemplaires As Integer
            Get
                Return _NombreExemplaires
            End Get
        End Property

        ''' <summary>The opened template, Nothing before <see cref="LoadDocument"/>.</summary>
        Public ReadOnly Property Document As WordDocument
            Get
                Return _Document
            End Get
        End Property

        ''' <summary>Whether a print waits until Word has spooled the previous jobs.</summary>
        Protected Overridable ReadOnly Property WaitOnEmptyPrintPool As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>Pause between two looks at Word's print pool, in milliseconds.</summary>
        Protected Overridable ReadOnly Property WaitDuration As Integer
            Get
                Return 500
            End Get
        End Property

        ''' <summary>Longest wait for Word's print pool, in milliseconds.</summary>
        Protected Overridable ReadOnly Property MaxWaitDuration As Integer
            Get
                Return 30000
            End Get
        End Property

#End Region

#Region "Evènements"

        Protected Overridable Sub OnLoadingDocuments(e As LoadingDocumentsInteropEventArgs)
        End Sub

        Protected Overridable Sub OnDocumentBeginWriteData(e As DocumentWriteDataEventArgs(Of TEntity, WordDocument))
        End Sub

        Protected Overridable Sub OnDocumentResetWrittenData(e As DocumentWriteDataEventArgs(Of TEntity, WordDocument))
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>
        ''' Opens the template the document names, in the given Word session. False when the document
        ''' cancels or names no template.
        ''' </summary>
        Public Function LoadDocument(application As WordApplication, modeEdition As ModeEditionDocument) As Boolean
            If application Is Nothing Then Throw New ArgumentNullException(NameOf(application))
            Dim e As New LoadingDocumentsInteropEventArgs(modeEdition)
            OnLoadingDocuments(e)
            If e.Cancel OrElse String.IsNullOrEmpty(e.ModeleFileName) Then Return False
            CloseDocument()
            _Application = application
            _Document = application.OpenDocument(e.ModeleFileName)
            Return True
        End Function

        ''' <summary>
        ''' Fills the opened template for one entity. The returned arguments tell whether the document
        ''' was written (Handled) or is to be left out for this entity (Cancel).
        ''' </summary>
        Public Function WriteData(dataEntity As TEntity, modeEdition As ModeEditionDocument, editHistoView As IEditHistoView) As DocumentWriteDataEventArgs(Of TEntity, WordDocument)
            Dim e As New DocumentWriteDataEventArgs(Of TEntity, WordDocument)(dataEntity, RequireDocument(), modeEdition, editHistoView)
            OnDocumentBeginWriteData(e)
            Return e
        End Function

        ''' <summary>Empties what was written for an entity, so the template serves the next one.</summary>
        Public Function ResetWrittenData(dataEntity As TEntity, modeEdition As ModeEditionDocument) As DocumentWriteDataEventArgs(Of TEntity, WordDocument)
            Dim e As New DocumentWriteDataEventArgs(Of TEntity, WordDocument)(dataEntity, RequireDocument(), modeEdition, Nothing)
            OnDocumentResetWrittenData(e)
            Return e
        End Function

        ''' <summary>
        ''' Prints NombreExemplaires copies, first waiting (when WaitOnEmptyPrintPool) until Word has
        ''' spooled its previous jobs, WaitDuration at a time and MaxWaitDuration at most; nothing
        ''' when the printing is switched off (ApplicationContext.PrintingEnabled).
        ''' </summary>
        Public Sub PrintOut()
            Dim doc As WordDocument = RequireDocument()
            If Not GallaTor.Config.ApplicationContext.PrintingEnabled Then Return
            If WaitOnEmptyPrintPool Then
                Dim attente As Integer = 0
                Do While _Application.BackgroundPrintingStatus > 0 AndAlso attente < MaxWaitDuration
                    Thread.Sleep(WaitDuration)
                    attente += WaitDuration
                Loop
            End If
            doc.PrintOut(NombreExemplaires)
        End Sub

        Private Function RequireDocument() As WordDocument
            If _Document Is Nothing Then Throw New InvalidOperationException("Le modèle du document '" & Description & "' n'est pas chargé.")
            Return _Document
        End Function

        Private Sub CloseDocument()
            If _Document Is Nothing Then Return
            _Document.Dispose()
            _Document = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseDocument()
        End Sub

#End Region

    End Class

End Namespace
