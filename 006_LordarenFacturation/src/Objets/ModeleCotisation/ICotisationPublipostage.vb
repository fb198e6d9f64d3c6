' Publipostage contract extending IBonPublipostage so a Cotisation can be added as an element.
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions.Bases
Namespace Objets.ModeleCotisation
    Public Interface ICotisationPublipostage
        Inherits IBonPublipostage
        Sub AjouterElement(cotis As Cotisation)
    End Interface
End Namespace
