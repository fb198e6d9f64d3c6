Namespace Editions.Etats
''' <summary>
''' Enumération des modèles de bordereaux ATM
''' </summary>
''' <remarks></remarks>
Public Enum ModeleBordereauAtm
    ''' <summary>
    ''' Values are implicit, from 0; NonDefini is the default of an unset variable.
    ''' </summary>
    NonDefini
    BordereauxTitres
    Cheptels
End Enum

End Namespace
