' Describes an edition capacity for livestock documents, adding a document type, an organisme code
' and years to the base contract.
Imports GallaTor.Objets.References

Namespace Elevage.Editions

    Public Interface IElevageCapaciteEdition
        Inherits GallaTor.Objets.Editions.ICapaciteEdition


        ReadOnly Property TypeDocument() As TypeDocEdit
        ReadOnly Property CodeOrganisme() As String
        ReadOnly Property Annees() As AnneeCollection

    End Interface

End Namespace
