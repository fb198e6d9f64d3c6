' Describes a document group capacity for livestock editions, adding a document type, an organisme
' code and years to the base contract.
Imports GallaTor.Objets.References

Namespace Elevage.Editions

    Public Interface IElevageCapaciteGroupeDocument
        Inherits GallaTor.Objets.Editions.ICapaciteGroupeDocument


        ReadOnly Property TypeDocument() As TypeDocEdit
        ReadOnly Property CodeOrganisme() As String
        ReadOnly Property Annees() As AnneeCollection

    End Interface

End Namespace
