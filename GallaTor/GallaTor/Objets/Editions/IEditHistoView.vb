Namespace GallaTor.Objets.Editions

    ''' <summary>
    ''' A view (projection) of one printed document kept in the edition history, as listed and
    ''' re-printed by the history screens.
    ''' </summary>
    Public Interface IEditHistoView
    End Interface

End Namespace
