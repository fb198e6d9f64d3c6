' Drives a mass cotisation edition on top of the base publipostage worker. LoadEditions lists the
' catalogue's visible models for a year and organisme. LoadPublipostage loads the chosen model
' into the base class, and RechercherMasse then runs the search on that loaded publipostage.
' Items, selection and reset all act on state held by the base class, which this worker only
' forwards to.
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports GallaTor.Objets.Core

Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.InterServices.Objets
Imports GallaTor.UI.Core

Namespace Facturation.UIWorkers

    Public NotInheritable Class EditionMasseCotisationElevageUIWorker
        Inherits BasePublipostageUIWorker
        Implements IEditionMasseCotisationUIWorker

#Region " Implémentation des méthodes de l'interface IEditionMasseCotisationUIWorker "

        ''' <summary>
        ''' Fixed for this worker: reply tracking is hidden, while the bovine farming type panel is
        ''' shown.
        ''' </summary>
        Public ReadOnly Property ShowSuiviReponse() As Boolean Implements IEditionMasseCotisationUIWorker.ShowSuiviReponse
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property ShowTypeElevageBovinPanel() As Boolean Implements IEditionMasseCotisationUIWorker.ShowTypeElevageBovinPanel
            Get
                Return True
            End Get
        End Property

        Public ReadOnly Property Publipostage() As IBasePublipostage Implements IEditionMasseCotisationUIWorker.Publipostage
            Get
                Return MyBase.InternalPublipostage
            End Get
        End Property

        ''' <summary>
        ''' Exposes the base class's items untyped, so the interface does not depend on the entity
        ''' type.
        ''' </summary>
        Public ReadOnly Property Items() As IEntityCollection Implements IEditionMasseCotisationUIWorker.Items
            Get
                Return MyBase.InternalUntypedItems
            End Get
        End Property

        Public Sub LoadPublipostage( _
        ByVal modele As BaseModeleEdition, ByVal an As Annee) Implements IEditionMasseCotisationUIWorker.LoadPublipostage
            MyBase.InternalLoadPublipostage(modele, an)
        End Sub

        Public Sub ResetPublipostage() Implements IEditionMasseCotisationUIWorker.ResetPublipostage
            MyBase.InternalResetPublipostage()
        End Sub

        ''' <summary>
        ''' Returns Nothing when either argument is Nothing or the catalogue returns Nothing.
        ''' Otherwise it returns a new collection holding only models flagged ShowInList, ordered by
        ''' title.
        ''' </summary>
        Public Function LoadEditions( _
        ByVal an As Annee, ByVal orga As Organisme) As IEnumerable(Of BaseModeleEdition) Implements IEditionMasseCotisationUIWorker.LoadEditions
            If an Is Nothing Or orga Is Nothing Then Return Nothing
            Dim mods As FacturationModeleEditionCollection = FacturationEditionsCatalogue.NewInstance.GetEditions(an, orga.IdOrganisme, True, False, False, False)
            If mods Is Nothing Then Return Nothing
            ' The query is deferred: Any runs it once and the collection constructor enumerates it
            ' again. Example: models titled Relance (shown), Appel (shown) and Archive (hidden)
            ' give the collection Appel, Relance.
            Dim modsODr = From ed As FacturationModeleEdition In mods _
            Where ed.ShowInList _
            Order By ed.Titre
            ' An empty filter result yields an empty collection rather than Nothing, so callers
            ' can tell "no visible model" apart from "missing input".
            If modsODr Is Nothing OrElse Not modsODr.Any Then
                Return New FacturationModeleEditionCollection
            Else
                Return New FacturationModeleEditionCollection(modsODr)
            End If
        End Function

        Public Sub RechercherMasse( _
        ByVal iMaxElements As Integer, ByVal typeCotis As TypeCotisation, ByVal departement As Departement, _
        ByVal mode As ModeRechercheMasse, _
        ByVal bElevHcp As Boolean, ByVal bElevCpl As Boolean, ByVal bElevCpv As Boolean, ByVal bElevCplv As Boolean) Implements IEditionMasseCotisationUIWorker.RechercherMasse
            ' Requires a prior LoadPublipostage whose publipostage implements
            ' IEditionMasseCotisationElevage. With none loaded the call is made on Nothing and
            ' throws NullReferenceException; with another kind DirectCast throws
            ' InvalidCastException.
            DirectCast(MyBase.InternalPublipostage, IEditionMasseCotisationElevage).RechercheEditMasse( _
            iMaxElements, typeCotis, departement, mode, bElevHcp, bElevCpl, bElevCpv, bElevCplv)
        End Sub
        Private Sub RechercherMasse( _
        ByVal iMaxElements As Integer, ByVal departement As Departement, _
        ByVal bElevHcp As Boolean, ByVal bElevCpl As Boolean, ByVal bElevCpv As Boolean, ByVal bElevCplv As Boolean) Implements Lordaren.Core.UI.IEditionMasseUIWorker.RechercherMasse
        End Sub

        ''' <summary>
        ''' Selection state lives in the base class; this worker only forwards the call.
        ''' </summary>
        Public Sub SelectAll() Implements IEditionMasseCotisationUIWorker.SelectAll
            MyBase.InternalSelectAll()
        End Sub

        Public Sub SelectNone() Implements IEditionMasseCotisationUIWorker.SelectNone
            MyBase.InternalSelectNone()
        End Sub

#End Region

    End Class

End Namespace
