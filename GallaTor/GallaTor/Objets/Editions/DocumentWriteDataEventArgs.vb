Imports System.ComponentModel
Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Hands an opened document and the entity it is printed for to the code that fills it (or empties
    ''' it again). The filler sets Handled once the document is written; Cancel leaves this entity's
    ''' document unprinted.
    ''' </summary>
    Public Class DocumentWriteDataEventArgs(Of TEntity As BaseEntity, TDocument)
        Inherits CancelEventArgs

        Public Sub New(dataEntity As TEntity, document As TDocument, modeEdition As ModeEditionDocument, editHistoView As IEditHistoView)
            _DataEntity = dataEntity
            _Document = document
            _ModeEdition = modeEdition
            _EditHistoView = editHistoView
        End Sub

        Public ReadOnly Property DataEntity As TEntity

        Public ReadOnly Property Document As TDocument

        Public ReadOnly Property ModeEdition As ModeEditionDocument

        ''' <summary>The history entry reprinted, in the Duplicata and Historique modes.</summary>
        Public ReadOnly Property EditHistoView As IEditHistoView

        Public Property Handled As Boolean

        ''' <summary>True unless the document is a reprint (duplicate or from the history).</summary>
        Public ReadOnly Property IsEditionInitiale As Boolean
            Get
                Return ModeEdition <> ModeEditionDocument.Duplicata AndAlso ModeEdition <> ModeEditionDocument.Historique
            End Get
        End Property

    End Class

End Namespace
