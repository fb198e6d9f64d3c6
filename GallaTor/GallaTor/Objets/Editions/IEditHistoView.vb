Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A view (projection) of one printed document kept in the edition history, as listed and
    ''' re-printed by the history screens.
    ''' </summary>
    Public Interface IEditHistoView

        ''' <summary>Rank of the printing in the history (0 for the first one, then 1, 2 ... for the reminders).</summary>
        ReadOnly Property Rang As Byte

        ''' <summary>When the document was printed.</summary>
        ReadOnly Property DateHeureEdition As Date

    End Interface

End Namespace
