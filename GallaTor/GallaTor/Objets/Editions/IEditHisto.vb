Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A document of the edition history: one entity printed from one model, with its printings
    ''' (<see cref="Suivis"/>, rank 0 first, then the reminders).
    ''' </summary>
    Public Interface IEditHisto

        ''' <summary>Identifier of the document in the history (-1 until it is stored).</summary>
        ReadOnly Property Id As Integer

        ''' <summary>The printings of the document, by rank.</summary>
        ReadOnly Property Suivis As IReadOnlyList(Of IEditHistoSuivi)

        ''' <summary>Adds a printing (a reminder) to the document.</summary>
        Sub AddSuivi(ByVal suivi As IEditHistoSuivi)

    End Interface

End Namespace
