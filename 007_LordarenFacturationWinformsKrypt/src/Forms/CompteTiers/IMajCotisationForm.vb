' Contract for a form that can be shown and disposed, raises CotisationUpdated for subscribers and
' exposes a settable LectureSeule flag.
Imports GallaTor.Winforms.Krypton
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process.CompteTiers


Namespace Forms.CompteTiers
Public Interface IMajCotisationForm
    Inherits GallaTor.Winforms.Krypton.IShowWinform
    Inherits IDisposable

    Event CotisationUpdated As EventHandler(Of CotisationUpdatedEventArgs)

    Property LectureSeule() As Boolean


End Interface

End Namespace
