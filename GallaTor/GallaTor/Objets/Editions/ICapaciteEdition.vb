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

        ''' <summary>Whether the model can be printed for many entities at once.</summary>
        ReadOnly Property CanEditMasse As Boolean

        ''' <summary>Whether the model can be printed for one entity at a time.</summary>
        ReadOnly Property CanEditPonctuelle As Boolean

        ''' <summary>Whether reminders of the printed documents can be printed.</summary>
        ReadOnly Property CanEditRelance As Boolean

        ''' <summary>Whether the answers to the printed documents can be recorded.</summary>
        ReadOnly Property CanSuiviReponse As Boolean

        ''' <summary>Whether the model is offered in the lists of documents.</summary>
        ReadOnly Property ShowInList As Boolean

    End Interface

End Namespace
