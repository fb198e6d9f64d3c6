Imports GallaTor.Objets.Core
Imports Lordaren.InterServices.Objets
Namespace Objets
    ''' <summary>
    ''' Saving comes from IEntitySaveSupport; the Est flags are read-only while TypeFacture is
    ''' settable.
    ''' </summary>
    Public Interface IFactureEntity
        Inherits IEntitySaveSupport
        ''' <summary>
        ''' Only the identifier can be assigned through this contract; the Tiers object on the next
        ''' line can be read but never set here.
        ''' </summary>
        Property NumeroTiers As IdentifiantTiers
        ReadOnly Property Tiers As Tiers
        Property TypeFacture As String
        ReadOnly Property EstFacture As Boolean
        ReadOnly Property EstPrelevement As Boolean
        ReadOnly Property EstRecu As Boolean
        ReadOnly Property EstGratuit As Boolean
        ReadOnly Property EstBellemex As Boolean
        Property Prestation As Prestation
        Property DateValeur As Date
        ''' <summary>
        ''' Takes no arguments and returns nothing, so recomputed totals can only be seen through
        ''' the implementing entity's own state after the call.
        ''' </summary>
        Sub RecalculTotaux()
        Function DeterminerPrelevementAuto() As Boolean
    End Interface
End Namespace
