Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' The groups of documents a publipostage prints for one entity in a given mode (first
    ''' sending, reminder, reprint...), in printing order. Publipostages add their groups.
    ''' </summary>
    Public Class LoadingGroupeDocumentsEventArgs(Of TEntity As BaseEntity)
        Inherits EventArgs

        Private ReadOnly _Mode As ModeEditionDocument
        Private ReadOnly _Groupes As New List(Of BaseOfficeGroupeDocument(Of TEntity))

        Public Sub New(ByVal mode As ModeEditionDocument)
            _Mode = mode
        End Sub

        Public ReadOnly Property Mode As ModeEditionDocument
            Get
                Return _Mode
            End Get
        End Property

        Public ReadOnly Property Groupes As List(Of BaseOfficeGroupeDocument(Of TEntity))
            Get
                Return _Groupes
            End Get
        End Property

    End Class

End Namespace
