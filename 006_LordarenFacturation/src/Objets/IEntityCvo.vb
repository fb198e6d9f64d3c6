' Extends a core entity with CVO totals and read-only piece data: the piece type and its label,
' the piece date and the piece label.
Imports GallaTor.Objets.Core

Namespace Objets
    ''' <summary>
    ''' Entité CVO
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IEntityCvo
        Inherits IEntity, ITotauxCvo

        ReadOnly Property TypePiece() As TypeBilanCvo

        ReadOnly Property LibelleTypePiece() As String

        ReadOnly Property DatePiece() As Date

        ReadOnly Property LibellePiece() As String

    End Interface
End Namespace
