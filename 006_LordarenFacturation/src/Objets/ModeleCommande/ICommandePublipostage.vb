' Publipostage contract for Commande objects, extending IBonPublipostage with a manufacturer-bon
' loader and an order overload.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions.Bases
Namespace Objets.ModeleCommande
    Public Interface ICommandePublipostage
        Inherits IBonPublipostage
        Sub LoadPublipostageBonFabricant(cde As Commande)
        Overloads Sub AjouterElement(cde As Commande)
    End Interface
End Namespace
