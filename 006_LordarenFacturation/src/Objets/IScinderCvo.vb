' Contract for splitting CVO from an item, exposing whether ScinderCvo is allowed and, if not,
' why.
Namespace Objets
    Public Interface IScinderCvo
        ReadOnly Property LibelleInfoMontantHorsCvo As String
        ReadOnly Property CanScinderCvo As Boolean
        ReadOnly Property MotifRefusScinderCvo As String
        Function ScinderCvo() As Boolean
    End Interface
End Namespace
