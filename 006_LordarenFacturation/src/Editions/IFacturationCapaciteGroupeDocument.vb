Imports Lordaren.Facturation.Editions
Imports GallaTor.Objets.References

Namespace Editions
''' <summary>
''' Spécialisation d'un groupe documnent avec deux caractéristiques supplémentaires 
''' pour la facturation CVO : le Code organisme et l'Année comptable
''' </summary>
''' <remarks></remarks>
Public Interface IFacturationCapaciteGroupeDocument

    Inherits GallaTor.Objets.Editions.ICapaciteGroupeDocument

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
