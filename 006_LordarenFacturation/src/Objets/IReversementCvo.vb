' Contract for items that can be attached to a BordereauAtm and detached, with a campaign year.
Imports GallaTor.Objets.References
Namespace Objets
    Public Interface IReversementCvo
        ReadOnly Property EstReverseAtm As Boolean
        Function ReverserAtm(bord As BordereauAtm) As Boolean
        Function OterReversementAtm() As Boolean
        ReadOnly Property Campagne As Annee
    End Interface
End Namespace
