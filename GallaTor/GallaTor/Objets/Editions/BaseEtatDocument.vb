Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A printed report (<see cref="BaseEtat"/>) of a group of documents, printed for each entity of
    ''' type TEntity: the derived class names its report (OnInitializingEtat), fills it for one entity
    ''' (OnEtatBeginWriteData) and empties it again for the next one (OnEtatResetWrittenData). The
    ''' report counterpart of <see cref="BaseWordInteropDocument(Of TEntity)"/>.
    ''' </summary>
    Public MustInherit Class BaseEtatDocument(Of TEntity As BaseEntity)
        Implements IDisposable

        Private ReadOnly _NombreExemplaires As Integer
        Private _Etat As BaseEtat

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

        ''' <summary>The report, Nothing before <see cref="LoadEtat"/>.</summary>
        Public ReadOnly Property Etat As BaseEtat
            Get
                Return _Etat
            End Get
        End Property

#End Region

#Region "Evènements"

        Protected Overridable Sub OnInitializingEtat(e As InitializingEtatEventArgs)
        End Sub

        Protected Overridable Sub OnEtatBeginWriteData(e As EtatWriteDataEventArgs(Of TEntity))
        End Sub

        Protected Overridable Sub OnEtatResetWrittenData(e As EtatWriteDataEventArgs(Of TEntity))
        End Sub

#End Region

#Region "Méthodes"

        ''' <summary>Creates the report the document names. False when the document cancels or names none.</summary>
        Public Function LoadEtat(modeEdition As ModeEditionDocument) As Boolean
            Dim e As New InitializingEtatEventArgs(modeEdition)
            OnInitializingEtat(e)
            If e.Cancel OrElse e.Etat Is Nothing Then Return False
            CloseEtat()
            _Etat = e.Etat
            Return True
        End Function

        ''' <summary>
        ''' Fills the report for one entity. The returned arguments tell whether it was written
        ''' (Handled) or is to be left out for this entity (Cancel).
        ''' </summary>
        Public Function WriteData(dataEntity As TEntity, modeEdition As ModeEditionDocument, editHistoView As IEditHistoView) As EtatWriteDataEventArgs(Of TEntity)
            Dim e As New EtatWriteDataEventArgs(Of TEntity)(dataEntity, RequireEtat(), modeEdition, editHistoView)
            OnEtatBeginWriteData(e)
            Return e
        End Function

        ''' <summary>Empties what was written for an entity, so the report serves the next one.</summary>
        Public Function ResetWrittenData(dataEntity As TEntity, modeEdition As ModeEditionDocument) As EtatWriteDataEventArgs(Of TEntity)
            Dim e As New EtatWriteDataEventArgs(Of TEntity)(dataEntity, RequireEtat(), modeEdition, Nothing)
            OnEtatResetWrittenData(e)
            Return e
        End Function

        ''' <summary>Prints NombreExemplaires copies of the report, none when the printing is switched off (ApplicationContext.PrintingEnabled).</summary>
        Public Sub PrintOut()
            Dim rpt As BaseEtat = RequireEtat()
            If Not GallaTor.Config.ApplicationContext.PrintingEnabled Then Return
            For i As Integer = 1 To NombreExemplaires
                rpt.Imprimer()
            Next
        End Sub

        Private Function RequireEtat() As BaseEtat
            If _Etat Is Nothing Then Throw New InvalidOperationException("L'état du document '" & Description & "' n'est pas initialisé.")
            Return _Etat
        End Function

        Private Sub CloseEtat()
            If _Etat Is Nothing Then Return
            _Etat.Dispose()
            _Etat = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseEtat()
        End Sub

#End Region

    End Class

End Namespace
