Imports Lordaren.Facturation.Editions
Imports GallaTor.Objets.References

Namespace Editions
''' <summary>
''' Spécialisation d'une capacité d'édition avec deux caractéristiques supplémentaires 
''' pour la facturation CVO : le Code organisme et l'Année comptable
''' </summary>
Public Interface IFacturationCapaciteEdition

    Inherits GallaTor.Objets.Editions.ICapaciteEdition

    ''' <summary>
    ''' Type de document
    ''' </summary>
    ReadOnly Property TypeDocument() As TypeDocEdit

    ''' <summary>
    ''' Code organisme
    ''' </summary>
    ReadOnly Property CodeOrganisme() As String

    ''' <summary>
    ''' Années comptables
    ''' </summary>
    ReadOnly Property Annees() As AnneeCollection

End Interface
End Namespace
