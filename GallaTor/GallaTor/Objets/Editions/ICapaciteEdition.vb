Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' What a document model can print: its code, its title and whether it can be reprinted. The groups of documents and the
    ''' publipostages declare it, and a model (<see cref="BaseModeleEdition"/>) is built from it.
    ''' </summary>
    Public Interface ICapaciteEdition

        ''' <summary>Code of the document model.</summary>
        ReadOnly Property CodeModele As Integer

        ''' <summary>Title of the document model, as shown in the lists of documents.</summary>
        ReadOnly Property Titre As String

        ''' <summary>Whether a printed document of the model can be printed again from the history.</summary>
        ReadOnly Property HasReedition As Boolean

    End Interface

End Namespace
