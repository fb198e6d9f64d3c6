' Contract for a form that can be shown and disposed, raises FactureUpdated to notify subscribers
' and exposes a LectureSeule flag that callers can read or set.
Imports GallaTor.Winforms.Krypton
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process.Compta
Imports Lordaren.Facturation.Process.CompteTiers
Imports GallaTor.Objects
Imports Lordaren.Facturation.Winforms.Krypton.Controls

Namespace Forms.CompteTiers
Public Interface IMajFactureForm
    Inherits IDisposable
    Inherits IShowWinForm

    Event FactureUpdated As EventHandler(Of FactureUpdatedEventArgs)

    Property LectureSeule() As Boolean
End Interface
End Namespace
