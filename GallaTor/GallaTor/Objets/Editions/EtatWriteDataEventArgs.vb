Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' Hands a report and the entity it is printed for to the code that fills it (or empties it
    ''' again): the report is the document of <see cref="DocumentWriteDataEventArgs(Of TEntity, TDocument)"/>.
    ''' </summary>
    Public Class EtatWriteDataEventArgs(Of TEntity As BaseEntity)
        Inherits DocumentWriteDataEventArgs(Of TEntity, BaseEtat)

        Public Sub New(dataEntity As TEntity, etat As BaseEtat, modeEdition As ModeEditionDocument, editHistoView As IEditHistoView)
            MyBase.New(dataEntity, etat, modeEdition, editHistoView)
        End Sub

        ''' <summary>The report to fill.</summary>
        Public ReadOnly Property Etat As BaseEtat
            Get
                Return Document
            End Get
        End Property

    End Class

End Namespace
