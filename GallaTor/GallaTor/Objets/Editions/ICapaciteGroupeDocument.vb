Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' What a group of documents (<see cref="BaseOfficeGroupeDocument(Of TEntity)"/>) prints: the
    ''' code and title of its document model, whether it can be reprinted and whether it is listed.
    ''' Each application extends it with its own filters.
    ''' </summary>
    Public Interface ICapaciteGroupeDocument

        ''' <summary>Code of the document model.</summary>
        ReadOnly Property CodeModele As Integer

        ''' <summary>Title of the document model.</summary>
        ReadOnly Property Titre As String

        ''' <summary>Whether a printed document of the group can be printed again from the history.</summary>
        ReadOnly Property HasReedition As Boolean

        ''' <summary>Whether the group is offered in the lists of documents.</summary>
        ReadOnly Property ShowInList As Boolean

    End Interface

End Namespace
