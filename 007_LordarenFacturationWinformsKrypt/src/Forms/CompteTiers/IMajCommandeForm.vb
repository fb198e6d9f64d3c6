' Contract for a form that can be shown through IShowWinform and disposed, notifies subscribers
' through CommandeUpdated, and exposes a LectureSeule flag that callers can read or set.
Imports GallaTor.Winforms.Krypton
Imports GallaTor.Winforms.Krypton.Controls
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Process
Imports Lordaren.Facturation.Process.Compta
Imports Lordaren.Facturation.Process.CompteTiers
Imports GallaTor.Objects
Imports Lordaren.Facturation.Winforms.Krypton.Controls

Namespace Forms.CompteTiers
Public Interface IMajCommandeForm
    Inherits IDisposable
    Inherits IShowWinform

    Event CommandeUpdated As EventHandler(Of CommandeUpdatedEventArgs)

    Property LectureSeule() As Boolean
End Interface
End Namespace
