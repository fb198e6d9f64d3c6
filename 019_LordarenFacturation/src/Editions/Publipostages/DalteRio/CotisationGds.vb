' Defines two cotisation editions for the same organisation, one general and one flat-rate, which
' differ in model code, title, year list and document groups. Unlike the mono-group editions, each
' passes only the year to its base and adds its groups in the OnLoadingGroupeDocuments override.
' It picks a main group for editing modes and a _Rappel group for consultation modes. Cotisations
' are reloaded through the linked invoice of an EditHistoFact entry, mass searches are keyed on
' CodeModele, and response tracking and reminders forward to internal base routines.
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Objets.StandardTypes
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.DalteRio
Imports GallaTor.Objets.References.DepartementFonctions
Imports Lordaren.Facturation.UIWorkers

Namespace Editions.Publipostages.DalteRio

    ' 5511
    ' Cotisation GDS
    Public NotInheritable Class CotisationGds
        Inherits ElevageFacturationBasePublipostage(Of Cotisation)
        Implements IEditionMasseCotisationElevage
        Implements ISuiviReponse
        Implements IEditionRelance

#Region "Constructeurs"
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New [Annee](1950))
        End Sub

        Public Sub New(annee As [Annee])
            ' Only the year reaches the base; no group is created here, because the groups come
            ' from OnLoadingGroupeDocuments.
            MyBase.New(annee)
        End Sub
#End Region

#Region "Implémentations BaseEdition et BaseOfficeInterop"
        ' 2.15.0 5926 Imprimer TOUT en Word maintenant
        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' The base receives this model code, and RechercheEditMasse also passes it to
                ' LoadForEdition, so the mass search is keyed on this value.
                Return 10101
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation GDS"
            End Get
        End Property
#End Region

#Region "Ajout / Suppression : Masse"
        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Cotisation
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' Reloads the Cotisation hanging off the entry's linked invoice; a non-EditHistoFact
            ' entry raises InvalidCastException.
            Return CType(edit, EditHistoFact).LinkedFacture.ComplementCotisation
        End Function

        Protected Overrides Sub OnLoadingGroupeDocuments(e As LoadingGroupeDocumentsEventArgs(Of Cotisation))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            ' The base handler runs first. Anything it puts in e.Groupes is kept in the editing
            ' and consultation branches and discarded by the Clear in the last branch.
            MyBase.OnLoadingGroupeDocuments(e)

            ' VB's Or evaluates both comparisons, which has no side effect here since they only
            ' read e.Mode. Example: Mode Masse adds GrpCotisationGds for the current year, while
            ' Mode Visualisation adds GrpCotisationGds_Rappel instead.
            If e.Mode = ModeEditionDocument.Unique Or e.Mode = ModeEditionDocument.Masse Then
                e.Groupes.Add(New GrpCotisationGds(Annee))
            ElseIf e.Mode = ModeEditionDocument.Consultation Or e.Mode = ModeEditionDocument.Visualisation Then
                e.Groupes.Add(New GrpCotisationGds_Rappel(Annee))
            Else
                ' Any other mode leaves the list empty, so no group is loaded for it.
                e.Groupes.Clear()
            End If
        End Sub

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' The year list comes from Annee.GetAnnees with the single argument 2007, whereas
                ' CotisationForfaitGds passes 2007 and 2010, so the two editions can offer
                ' different years.
                Return Annee.GetAnnees(2007)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                ' Both editions in this file return Gds67 as the organisation code and
                ' AppelCotisationBovin as the document type.
                Return DalteRioGlobals.Gds67
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Sub RechercheEditMasse(maxRecords As Integer, typeCotis As TypeCotisation, dept As Departement, mode As ModeRechercheMasse, estAdherantHcp As Boolean, estAdherantCpl As Boolean, estAdherantCpv As Boolean, estAdherantCplv As Boolean) Implements IEditionMasseCotisationElevage.RechercheEditMasse
            If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")
            ' The busy cursor and status stay on from before the search until after
            ' InternalRechercheMasseResult has received the results.
            ParentCursorSetHourglass()
            ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")

            Dim cots As CotisationCollection
            ' Searches with CodeModele 10101. The membership flags go in the order Cpl, Cpv, Hcp,
            ' Cplv, not the order of this method's parameters, so both lists must be matched
            ' against LoadForEdition when editing.
            cots = CotisationCollection.LoadForEdition(maxRecords, Me.CodeModele, typeCotis, dept, mode, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv)

            InternalRechercheMasseResult(cots)

            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
        End Sub
#End Region

#Region "Implémentations : Suivi réponse"
        Public Sub EnregistreReponse(codeReponse As String) Implements ISuiviReponse.EnregistreReponse
            ' Response tracking forwards each call unchanged to the base's internal routines.
            InternalEnregistreReponse(codeReponse)
        End Sub

        Public Sub RechercheNonReponse(dept As Departement) Implements ISuiviReponse.RechercheNonReponse
            InternalFacturationRechercheNonReponse(dept)
        End Sub
#End Region

#Region "Implémentations : Relance"
        ''' <summary>
        ''' Reminder search, add and remove forward unchanged; maxRecords and nbJoursDernierEnvoi
        ''' are passed straight through with no checks here.
        ''' </summary>
        Public Sub RechercheRelance(maxRecords As Integer, nbJoursDernierEnvoi As Integer) Implements IEditionRelance.RechercheRelance
            InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        Public Sub AjouterElementRelance(edit As BaseEditHisto) Implements IEditionRelance.AjouterElementRelance
            InternalAjouterElementRelance(edit)
        End Sub

        Public Sub SupprimerElementRelance(edit As BaseEditHisto) Implements IEditionRelance.SupprimerElementRelance
            InternalSupprimerElementRelance(edit)
        End Sub
#End Region

    End Class

    ''' <summary>
    ''' Same structure as CotisationGds; only the model code 10102, the title, the year list and the
    ''' two group classes differ.
    ''' </summary>
    Public NotInheritable Class CotisationForfaitGds
        Inherits ElevageFacturationBasePublipostage(Of Cotisation)
        Implements IEditionMasseCotisationElevage
        Implements ISuiviReponse
        Implements IEditionRelance

#Region "Constructeurs"
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New [Annee](1950))
        End Sub

        Public Sub New(annee As [Annee])
            MyBase.New(annee)
        End Sub
#End Region

#Region "Implémentations BaseEdition et BaseOfficeInterop"
        ' 2.15.0 5926 Imprimer TOUT en Word maintenant
        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property HasReedition() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 10102
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation forfaitaire"
            End Get
        End Property
#End Region

#Region "Ajout / Suppression : Masse"
        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Cotisation
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' Same reload path as CotisationGds: the linked invoice, then its
            ' ComplementCotisation.
            Return CType(edit, EditHistoFact).LinkedFacture.ComplementCotisation
        End Function

        Protected Overrides Sub OnLoadingGroupeDocuments(e As LoadingGroupeDocumentsEventArgs(Of Cotisation))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            MyBase.OnLoadingGroupeDocuments(e)

            If e.Mode = ModeEditionDocument.Unique Or e.Mode = ModeEditionDocument.Masse Then
                ' Editing modes get GrpCotisationForfaitGds and consultation modes get its _Rappel
                ' counterpart, both built for the current Annee. Any other mode clears the list,
                ' base entries included.
                e.Groupes.Add(New GrpCotisationForfaitGds(Annee))
            ElseIf e.Mode = ModeEditionDocument.Consultation Or e.Mode = ModeEditionDocument.Visualisation Then
                e.Groupes.Add(New GrpCotisationForfaitGds_Rappel(Annee))
            Else
                e.Groupes.Clear()
            End If
        End Sub

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' GetAnnees receives both 2007 and 2010 here, unlike the single argument used by
                ' CotisationGds.
                Return Annee.GetAnnees(2007, 2010)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                Return DalteRioGlobals.Gds67
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Sub RechercheEditMasse(maxRecords As Integer, typeCotis As TypeCotisation, dept As Departement, mode As ModeRechercheMasse, estAdherantHcp As Boolean, estAdherantCpl As Boolean, estAdherantCpv As Boolean, estAdherantCplv As Boolean) Implements IEditionMasseCotisationElevage.RechercheEditMasse
            If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")
            ParentCursorSetHourglass()
            ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")

            Dim cots As CotisationCollection
            ' Keyed on CodeModele 10102, so this search and the one in CotisationGds use different
            ' model codes with otherwise identical arguments.
            cots = CotisationCollection.LoadForEdition(maxRecords, Me.CodeModele, typeCotis, dept, mode, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv)

            InternalRechercheMasseResult(cots)

            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
        End Sub
#End Region

#Region "Implémentations : Suivi réponse"
        Public Sub EnregistreReponse(codeReponse As String) Implements ISuiviReponse.EnregistreReponse
            InternalEnregistreReponse(codeReponse)
        End Sub

        Public Sub RechercheNonReponse(dept As Departement) Implements ISuiviReponse.RechercheNonReponse
            InternalFacturationRechercheNonReponse(dept)
        End Sub
#End Region

#Region "Implémentations : Relance"
        ''' <summary>
        ''' Reminder and response members mirror CotisationGds exactly.
        ''' </summary>
        Public Sub RechercheRelance(maxRecords As Integer, nbJoursDernierEnvoi As Integer) Implements IEditionRelance.RechercheRelance
            InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        Public Sub AjouterElementRelance(edit As BaseEditHisto) Implements IEditionRelance.AjouterElementRelance
            InternalAjouterElementRelance(edit)
        End Sub

        Public Sub SupprimerElementRelance(edit As BaseEditHisto) Implements IEditionRelance.SupprimerElementRelance
            InternalSupprimerElementRelance(edit)
        End Sub
#End Region

    End Class


End Namespace
