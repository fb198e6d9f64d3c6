Namespace Editions
''' <summary>
''' Objet d'édition de document
''' </summary>
''' <remarks>
''' </remarks>
Public Enum LinkedObject
    ''' <summary>
    ''' NoLink takes 0 implicitly, and no member has the value 2.
    ''' </summary>
    NoLink
    Facture = 1
    Commande = 3
End Enum

End Namespace
