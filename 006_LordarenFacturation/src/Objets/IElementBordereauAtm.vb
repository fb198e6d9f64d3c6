' Combines the CVO entity, reversement and updatable contracts for one ATM bordereau element,
' adding the billing request code and the bordereau code.
Imports GallaTor.Objets.Core

Namespace Objets
    ''' <summary>
    ''' Elément d'un bordereau ATM
    ''' </summary>
    ''' <remarks></remarks>
    Public Interface IElementBordereauAtm
        Inherits IEntityCvo, IReversementCvo, IUpdatableDataEntity

        ReadOnly Property CodeDemandeFacturation() As Integer

        ReadOnly Property CodeBordereau() As Integer

    End Interface
End Namespace
