' Adapts the shared publipostage base worker to five UI contracts for invoicing editions: mass
' editing, reminders, response recording and two edition-history screens. Every member forwards
' either to a MyBase.Internal* member, the facturation edition catalogue or the EditHistoViewFact
' collection, so the loaded publipostage lives in the base class and each worker's calls act on
' it. In the three edition workers, LoadEditions lists the catalogue models to pick from and
' LoadPublipostage loads one model for a year. The search and record methods then cast that loaded
' publipostage to the interface they need. The history workers load a publipostage from a chosen
' history row, re-edit it or save the row back.
Namespace UIWorkers

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' UIWorker pour l'édition de masse en facture
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public NotInheritable Class EditionMasseFactureUIWorker : Inherits GallaTor.UI.Core.BasePublipostageUIWorker : Implements IEditionMasseCotisationUIWorker

#Region "Propriétés"

        ''' <summary>
        ''' Constant False, so this worker never asks the mass-edition screen to show response
        ''' tracking.
        ''' </summary>
        Public ReadOnly Property ShowSuiviReponse() As Boolean Implements IEditionMasseCotisationUIWorker.ShowSuiviReponse
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Constant False, so the TypeElevageBovin panel is never requested for invoicing.
        ''' </summary>
        Public ReadOnly Property ShowTypeElevageBovinPanel() As Boolean Implements IEditionMasseCotisationUIWorker.ShowTypeElevageBovinPanel
            Get
                Return False
            End Get
        End Property

#End Region

#Region "IEditionMasseCotisationUIWorker"

        ''' <summary>
        ''' The same base-class instance that RechercherMasse casts to IEditionMasse.
        ''' </summary>
        Public ReadOnly Property Publipostage() As GallaTor.Objets.Editions.IBasePublipostage Implements IEditionMasseCotisationUIWorker.Publipostage
            Get
                Return MyBase.InternalPublipostage
            End Get
        End Property

        ''' <summary>
        ''' Mass editing exposes the base class's untyped item collection, while the reminder and
        ''' response workers expose InternalRelanceItems and InternalAttenteReponseItems.
        ''' </summary>
        Public ReadOnly Property Items() As GallaTor.Objets.Core.IEntityCollection Implements IEditionMasseCotisationUIWorker.Items
            Get
                Return MyBase.InternalUntypedItems
            End Get
        End Property

        Public Overloads Sub LoadPublipostage(ByVal modele As GallaTor.Objets.Editions.BaseModeleEdition, ByVal an As GallaTor.Objets.References.Annee) Implements IEditionMasseCotisationUIWorker.LoadPublipostage
            ' Delegates to the base class, which holds the publipostage that Publipostage and
            ' RechercherMasse read afterwards.
            MyBase.InternalLoadPublipostage(modele, an)
        End Sub

        Public Sub ResetPublipostage() Implements IEditionMasseCotisationUIWorker.ResetPublipostage
            MyBase.InternalResetPublipostage()
        End Sub

        ''' <summary>
        ''' Gives Nothing when the year or organisme is missing or the catalogue returns no
        ''' collection. Otherwise it gives a LINQ query over the catalogue collection.
        ''' </summary>
        Public Function LoadEditions(ByVal an As GallaTor.Objets.References.Annee, ByVal orga As Lordaren.InterServices.Objets.Organisme) As System.Collections.Generic.IEnumerable(Of GallaTor.Objets.Editions.BaseModeleEdition) Implements IEditionMasseCotisationUIWorker.LoadEditions
            ' Or evaluates both operands; both are plain Is Nothing tests, so neither can throw.
            If an Is Nothing Or orga Is Nothing Then
                Return Nothing
            Else
                ' A new catalogue instance is asked for this organisme's models for year an with
                ' only the first of the four flags set. The reminder worker sets only the third
                ' and the response worker only the fourth.
                Dim coll As Lordaren.Facturation.Editions.FacturationModeleEditionCollection = Lordaren.Facturation.Editions.Publipostages.FacturationEditionsCatalogue.NewInstance.GetEditions(an, orga.IdOrganisme, True, False, False, False)
                If coll Is Nothing Then
                    Return Nothing
                Else
                    ' Keeps models whose ShowInList is True and sorts them by Titre. The query is
                    ' deferred, so it runs when enumerated: models titled C, A (hidden), B yield B
                    ' then C.
                    Return (From ed As Lordaren.Facturation.Editions.FacturationModeleEdition In coll
                            Where ed.ShowInList
                            Order By ed.Titre)
                End If
            End If
        End Function

        ''' <summary>
        ''' Casts the loaded publipostage to IEditionMasse and starts its mass search, capped by
        ''' iMaxElements.
        ''' </summary>
        Public Overloads Sub RechercherMasse(ByVal iMaxElements As Integer, ByVal typCotis As Lordaren.Facturation.Objets.TypeCotisation, ByVal departement As GallaTor.Objets.References.Departement, ByVal mode As ModeRechercheMasse, ByVal bElevHcp As Boolean, ByVal bElevCpl As Boolean, ByVal bElevCpv As Boolean, ByVal bElevCplv As Boolean) Implements IEditionMasseCotisationUIWorker.RechercherMasse
            Dim facturationPubli As GallaTor.Objets.Editions.IEditionMasse
            ' CType throws InvalidCastException if the loaded publipostage does not implement
            ' IEditionMasse. If it is Nothing, the call on the next line throws
            ' NullReferenceException.
            facturationPubli = CType(MyBase.InternalPublipostage, GallaTor.Objets.Editions.IEditionMasse)
            facturationPubli.RechercheEditMasse(iMaxElements)
        End Sub

        Private Overloads Sub RechercherMasse(ByVal iMaxElements As Integer, ByVal departement As GallaTor.Objets.References.Departement, ByVal bElevHcp As Boolean, ByVal bElevCpl As Boolean, ByVal bElevCpv As Boolean, ByVal bElevCplv As Boolean) Implements Lordaren.Core.UI.IEditionMasseUIWorker.RechercherMasse
        End Sub

        ''' <summary>
        ''' Delegates to the base class, which owns the item collection and its selection state.
        ''' </summary>
        Public Sub SelectAll() Implements Lordaren.Core.UI.IEditionMasseUIWorker.SelectAll
            MyBase.InternalSelectAll()
        End Sub

        Public Sub SelectNone() Implements Lordaren.Core.UI.IEditionMasseUIWorker.SelectNone
            MyBase.InternalSelectNone()
        End Sub

#End Region

    End Class

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' UIWorker pour l'édition de relances en facture
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public NotInheritable Class EditionRelancesFactureUIWorker : Inherits GallaTor.UI.Core.BasePublipostageUIWorker : Implements Lordaren.Core.UI.IEditionRelancesUIWorker


#Region "IEditionCompleteUIWorker"


        ''' <summary>
        ''' The base-class instance that RechercheRelance casts to IEditionRelance.
        ''' </summary>
        Public ReadOnly Property Publipostage() As GallaTor.Objets.Editions.IBasePublipostage Implements Lordaren.Core.UI.IEditionRelancesUIWorker.Publipostage
            Get
                Return MyBase.InternalPublipostage
            End Get
        End Property

        ''' <summary>
        ''' Reminder screens list the base class's InternalRelanceItems.
        ''' </summary>
        Public ReadOnly Property Items() As GallaTor.Objets.Core.IEntityCollection Implements Lordaren.Core.UI.IEditionRelancesUIWorker.Items
            Get
                Return MyBase.InternalRelanceItems
            End Get
        End Property

        ''' <summary>
        ''' Unlike the mass worker, this returns the Type of FacturationModeleEdition instead of
        ''' Nothing when the year, organisme or catalogue result is missing. Callers therefore get
        ''' either a Type or a sequence, typed as Object.
        ''' </summary>
        Public Function LoadEditions(ByVal an As GallaTor.Objets.References.Annee, ByVal orga As Lordaren.InterServices.Objets.Organisme) As Object Implements Lordaren.Core.UI.IEditionRelancesUIWorker.LoadEditions
            If an Is Nothing Or orga Is Nothing Then
                Return GetType(Lordaren.Facturation.Editions.FacturationModeleEdition)
            Else
                ' Only the third catalogue flag is set here.
                Dim coll As Lordaren.Facturation.Editions.FacturationModeleEditionCollection = Lordaren.Facturation.Editions.Publipostages.FacturationEditionsCatalogue.NewInstance.GetEditions(an, orga.IdOrganisme, False, False, True, False)
                If coll Is Nothing Then
                    Return GetType(Lordaren.Facturation.Editions.FacturationModeleEdition)
                Else
                    ' Same ShowInList filter and Titre ordering as the mass worker, evaluated
                    ' lazily on enumeration.
                    Return (From ed As Lordaren.Facturation.Editions.FacturationModeleEdition In coll
                            Where ed.ShowInList
                            Order By ed.Titre)
                End If
            End If
        End Function

        ''' <summary>
        ''' Runs the reminder search on the loaded publipostage, passing the record cap and the day
        ''' count since the last sending unchanged.
        ''' </summary>
        Public Sub RechercheRelance(ByVal maxRecords As Integer, ByVal nbJoursDernierEnvoi As Integer) Implements Lordaren.Core.UI.IEditionRelancesUIWorker.RechercheRelance
            Dim facturationPubli As GallaTor.Objets.Editions.IEditionRelance
            ' Fails with InvalidCastException if the loaded publipostage does not implement
            ' IEditionRelance, and with NullReferenceException on the next line if it is Nothing.
            facturationPubli = CType(MyBase.InternalPublipostage, GallaTor.Objets.Editions.IEditionRelance)
            facturationPubli.RechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

#End Region

        ''' <summary>
        ''' Must run before RechercheRelance, which works on the publipostage loaded here.
        ''' </summary>
        Public Overloads Sub LoadPublipostage(ByVal modele As GallaTor.Objets.Editions.BaseModeleEdition, ByVal an As GallaTor.Objets.References.Annee) Implements Lordaren.Core.UI.IEditionRelancesUIWorker.LoadPublipostage
            MyBase.InternalLoadPublipostage(modele, an)
        End Sub

        Public Sub ResetPublipostage() Implements Lordaren.Core.UI.IEditionRelancesUIWorker.ResetPublipostage
            MyBase.InternalResetPublipostage()
        End Sub

        Public Sub SelectAll() Implements Lordaren.Core.UI.IEditionRelancesUIWorker.SelectAll
            MyBase.InternalSelectAll()
        End Sub

        Public Sub SelectNone() Implements Lordaren.Core.UI.IEditionRelancesUIWorker.SelectNone
            MyBase.InternalSelectNone()
        End Sub

    End Class

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     UIWorker pour l'enregistrement des réponses en facturation.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public NotInheritable Class EnregistreReponsesFactureUIWorker : Inherits GallaTor.UI.Core.BasePublipostageUIWorker : Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker


#Region "IEditionCompleteUIWorker"


        ''' <summary>
        ''' The base-class instance that EnregistreReponse and RechercheNonReponse cast to
        ''' ISuiviReponse.
        ''' </summary>
        Public ReadOnly Property Publipostage() As GallaTor.Objets.Editions.IBasePublipostage Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.Publipostage
            Get
                Return MyBase.InternalPublipostage
            End Get
        End Property

        ''' <summary>
        ''' Response screens list the base class's InternalAttenteReponseItems.
        ''' </summary>
        Public ReadOnly Property Items() As GallaTor.Objets.Core.IEntityCollection Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.Items
            Get
                Return MyBase.InternalAttenteReponseItems
            End Get
        End Property

        ''' <summary>
        ''' Returns a Type or a sequence as Object, following the same rules as the reminder
        ''' worker's LoadEditions.
        ''' </summary>
        Public Function LoadEditions(ByVal an As GallaTor.Objets.References.Annee, ByVal orga As Lordaren.InterServices.Objets.Organisme) As Object Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.LoadEditions
            If an Is Nothing Or orga Is Nothing Then
                Return GetType(Lordaren.Facturation.Editions.FacturationModeleEdition)
            Else
                ' Only the fourth catalogue flag is set here.
                Dim coll As Lordaren.Facturation.Editions.FacturationModeleEditionCollection = Lordaren.Facturation.Editions.Publipostages.FacturationEditionsCatalogue.NewInstance.GetEditions(an, orga.IdOrganisme, False, False, False, True)
                If coll Is Nothing Then
                    Return GetType(Lordaren.Facturation.Editions.FacturationModeleEdition)
                Else
                    Return (From ed As Lordaren.Facturation.Editions.FacturationModeleEdition In coll
                            Where ed.ShowInList
                            Order By ed.Titre)
                End If
            End If
        End Function

        ''' <summary>
        ''' Records codeReponse through the loaded publipostage's ISuiviReponse implementation; the
        ''' code is passed on unchanged.
        ''' </summary>
        Public Sub EnregistreReponse(ByVal codeReponse As String) Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.EnregistreReponse
            Dim facturationPubli As GallaTor.Objets.Editions.ISuiviReponse
            ' The cast is repeated on each call, so the publipostage loaded at call time is used,
            ' and it must implement ISuiviReponse.
            facturationPubli = CType(MyBase.InternalPublipostage, GallaTor.Objets.Editions.ISuiviReponse)
            facturationPubli.EnregistreReponse(codeReponse)
        End Sub

        ''' <summary>
        ''' Searches the loaded publipostage for entries without a response, scoped by dept as
        ''' given.
        ''' </summary>
        Public Sub RechercheNonReponse(ByVal dept As GallaTor.Objets.References.Departement) Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.RechercheNonReponse
            Dim facturationPubli As GallaTor.Objets.Editions.ISuiviReponse
            facturationPubli = CType(MyBase.InternalPublipostage, GallaTor.Objets.Editions.ISuiviReponse)
            facturationPubli.RechercheNonReponse(dept)
        End Sub

#End Region

        Public Overloads Sub LoadPublipostage(ByVal modele As GallaTor.Objets.Editions.BaseModeleEdition, ByVal an As GallaTor.Objets.References.Annee) Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.LoadPublipostage
            MyBase.InternalLoadPublipostage(modele, an)
        End Sub

        Public Sub ResetPublipostage() Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.ResetPublipostage
            MyBase.InternalResetPublipostage()
        End Sub

        ''' <summary>
        ''' Takes an IEditHistoView, whereas the history workers' Reedition takes a
        ''' BaseEditHistoView; both forward to InternalReedition.
        ''' </summary>
        Public Sub Reedition(ByVal editView As GallaTor.Objets.Editions.IEditHistoView) Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.Reedition
            MyBase.InternalReedition(editView)
        End Sub

        Public Sub SelectAll() Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.SelectAll
            MyBase.InternalSelectAll()
        End Sub

        Public Sub SelectNone() Implements Lordaren.Core.UI.IEnregistreReponsesUIWorker.SelectNone
            MyBase.InternalSelectNone()
        End Sub

    End Class

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     UIWorker pour l'historique des éditions en facture.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public NotInheritable Class HistoriqueEditionsFactureUIWorker : Inherits GallaTor.UI.Core.BasePublipostageUIWorker : Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker
#Region "IHistoriqueEditionsUIWorker"

        ''' <summary>
        ''' The publipostage that the base class loads from a history row in LoadPublipostage.
        ''' </summary>
        Public ReadOnly Property Publipostage() As GallaTor.Objets.Editions.IBasePublipostage Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.Publipostage
            Get
                Return MyBase.InternalPublipostage
            End Get
        End Property
        ''' <summary>
        ''' Constant default: history searches start on the Cheptel tiers type.
        ''' </summary>
        Public ReadOnly Property TypeTiersDefaut() As Lordaren.InterServices.Objets.TypeTiersEnum Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.TypeTiersDefaut
            Get
                Return Lordaren.InterServices.Objets.TypeTiersEnum.Cheptel
            End Get
        End Property

        ''' <summary>
        ''' Constant TiersSurPeriode filter mode for the tiers picker.
        ''' </summary>
        Public ReadOnly Property AllowedTiers() As Lordaren.InterServices.Objets.TiersFilterMode Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.AllowedTiers
            Get
                Return Lordaren.InterServices.Objets.TiersFilterMode.TiersSurPeriode
            End Get
        End Property
        ''' <summary>
        ''' Constant True, so the tiers number can always be entered.
        ''' </summary>
        Public ReadOnly Property NumTiersEnabled() As Boolean Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.NumTiersEnabled
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Rebuilds a publipostage from a history row, using the row's Modele and its Annee.
        ''' </summary>
        Public Sub LoadPublipostage(ByVal editView As GallaTor.Objets.Editions.BaseEditHistoView) Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.LoadPublipostage
            If editView Is Nothing Then
                Throw New System.ArgumentNullException("editView")
            End If
            ' Annee is read only after casting to EditHistoViewFact. A BaseEditHistoView of any
            ' other type makes CType throw InvalidCastException.
            MyBase.InternalLoadPublipostage(editView.Modele, CType(editView, Lordaren.Facturation.Editions.EditHistoViewFact).Annee)
        End Sub
        Public Sub ResetPublipostage() Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.ResetPublipostage
            MyBase.InternalResetPublipostage()
        End Sub
        ''' <summary>
        ''' Re-edits the given history row through the base class.
        ''' </summary>
        Public Sub Reedition(ByVal editView As GallaTor.Objets.Editions.BaseEditHistoView) Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.Reedition
            MyBase.InternalReedition(editView)
        End Sub


        ''' <summary>
        ''' Saves the history row itself and returns SaveToDatabase's result unchanged; the
        ''' publipostage is not used.
        ''' </summary>
        Public Function UpdateEdition(ByVal editView As GallaTor.Objets.Editions.BaseEditHistoView) As Boolean Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.UpdateEdition
            If editView Is Nothing Then
                Throw New System.ArgumentNullException("editView")
            End If
            Return editView.SaveToDatabase
        End Function
        ''' <summary>
        ''' Loads the history rows for tiers ti. When Load returns Nothing, the Type of
        ''' EditHistoViewFact is returned, so callers get a Type or a sequence.
        ''' </summary>
        Public Function RechercheEditions(ByVal ti As Lordaren.InterServices.Objets.Tiers) As Object Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.RechercheEditions
            Dim coll As Lordaren.Facturation.Editions.EditHistoViewFactCollection = Lordaren.Facturation.Editions.EditHistoViewFactCollection.Load(ti)
            If coll Is Nothing Then
                Return GetType(Lordaren.Facturation.Editions.EditHistoViewFact)
            Else
                ' Newest first: rows edited at 10:00 and 14:00 on the same day come out as 14:00,
                ' then 10:00. The query is evaluated on enumeration.
                Return (From ed As Lordaren.Facturation.Editions.EditHistoViewFact In coll Order By ed.DateHeureEdition Descending)
            End If
        End Function
#End Region


    End Class

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''     UIWorker pour l'historique des éditions en Commande.
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public NotInheritable Class HistoriqueEditionsCommandeUIWorker : Inherits GallaTor.UI.Core.BasePublipostageUIWorker : Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker
#Region "IHistoriqueEditionsUIWorker"

        ''' <summary>
        ''' Same behaviour as the invoicing history worker, and it also reads EditHistoViewFact
        ''' rows.
        ''' </summary>
        Public ReadOnly Property Publipostage() As GallaTor.Objets.Editions.IBasePublipostage Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.Publipostage
            Get
                Return MyBase.InternalPublipostage
            End Get
        End Property
        ''' <summary>
        ''' Constant default tiers type Cheptel, as in the invoicing history worker.
        ''' </summary>
        Public ReadOnly Property TypeTiersDefaut() As Lordaren.InterServices.Objets.TypeTiersEnum Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.TypeTiersDefaut
            Get
                Return Lordaren.InterServices.Objets.TypeTiersEnum.Cheptel
            End Get
        End Property
        ''' <summary>
        ''' Constant TiersSurPeriode filter mode for the tiers picker.
        ''' </summary>
        Public ReadOnly Property AllowedTiers() As Lordaren.InterServices.Objets.TiersFilterMode Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.AllowedTiers
            Get
                Return Lordaren.InterServices.Objets.TiersFilterMode.TiersSurPeriode
            End Get
        End Property
        ''' <summary>
        ''' Constant True, so the tiers number field stays enabled.
        ''' </summary>
        Public ReadOnly Property NumTiersEnabled() As Boolean Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.NumTiersEnabled
            Get
                Return True
            End Get
        End Property
        ''' <summary>
        ''' Rebuilds a publipostage from the row's Modele and, after a cast to EditHistoViewFact,
        ''' its Annee.
        ''' </summary>
        Public Sub LoadPublipostage(ByVal editView As GallaTor.Objets.Editions.BaseEditHistoView) Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.LoadPublipostage
            If editView Is Nothing Then
                Throw New System.ArgumentNullException("editView")
            End If
            ' The cast throws InvalidCastException for any BaseEditHistoView that is not an
            ' EditHistoViewFact.
            MyBase.InternalLoadPublipostage(editView.Modele, CType(editView, Lordaren.Facturation.Editions.EditHistoViewFact).Annee)
        End Sub
        Public Sub ResetPublipostage() Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.ResetPublipostage
            MyBase.InternalResetPublipostage()
        End Sub
        Public Sub Reedition(ByVal editView As GallaTor.Objets.Editions.BaseEditHistoView) Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.Reedition
            MyBase.InternalReedition(editView)
        End Sub


        ''' <summary>
        ''' Persists the row through SaveToDatabase and returns its result; a null row raises
        ''' ArgumentNullException first.
        ''' </summary>
        Public Function UpdateEdition(ByVal editView As GallaTor.Objets.Editions.BaseEditHistoView) As Boolean Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.UpdateEdition
            If editView Is Nothing Then
                Throw New System.ArgumentNullException("editView")
            End If
            Return editView.SaveToDatabase
        End Function
        Public Function RechercheEditions(ByVal ti As Lordaren.InterServices.Objets.Tiers) As Object Implements Lordaren.Core.UI.IHistoriqueEditionsUIWorker.RechercheEditions
            ' History is read from EditHistoViewFactCollection for tiers ti.
            Dim coll As Lordaren.Facturation.Editions.EditHistoViewFactCollection = Lordaren.Facturation.Editions.EditHistoViewFactCollection.Load(ti)
            If coll Is Nothing Then
                Return GetType(Lordaren.Facturation.Editions.EditHistoViewFact)
            Else
                ' Ordered by DateHeureEdition descending, so the most recent edition is listed
                ' first.
                Return (From ed As Lordaren.Facturation.Editions.EditHistoViewFact In coll Order By ed.DateHeureEdition Descending)
            End If
        End Function
#End Region


    End Class

End Namespace
