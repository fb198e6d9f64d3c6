Imports GallaTor.Objets.Core

Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A publipostage kept for the documents printed in the past: it names their model so that the
    ''' history can show them, but it prints nothing new (no mass, one-off, reminder or answer).
    ''' </summary>
    Public MustInherit Class BaseArchivePublipostage(Of TEntity As DataEntity)
        Inherits BaseOfficeInteropPublipostage(Of TEntity)

        Protected Sub New()
            MyBase.New()
        End Sub

        Public NotOverridable Overrides ReadOnly Property CanEditMasse As Boolean
            Get
                Return False
            End Get
        End Property

        Public NotOverridable Overrides ReadOnly Property CanEditPonctuelle As Boolean
            Get
                Return False
            End Get
        End Property

        Public NotOverridable Overrides ReadOnly Property CanEditRelance As Boolean
            Get
                Return False
            End Get
        End Property

        Public NotOverridable Overrides ReadOnly Property CanSuiviReponse As Boolean
            Get
                Return False
            End Get
        End Property

    End Class

End Namespace
