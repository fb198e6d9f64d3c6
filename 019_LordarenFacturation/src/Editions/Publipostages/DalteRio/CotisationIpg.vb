' Defines the bovine EDE cotisation edition attached to ServiceElevage67, with the same shape as
' the GDS editions. Only the year goes to the base, and the document groups are added per mode in
' OnLoadingGroupeDocuments. Cotisations are reloaded through the linked invoice of an
' EditHistoFact entry, and mass searches use model code 101 with the caller's filters. Response
' tracking and reminder calls forward to the base's internal routines.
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

    ' 4888
    ' Cotisation EDE
    Public NotInheritable Class CotisationIpg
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
            ' No group is made here; GrpCotisationIpg or its _Rappel variant is added later,
            ' according to the loading mode.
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
                ' This value also keys the mass search through Me.CodeModele in
                ' RechercheEditMasse.
                Return 101
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Bovins - Cotisation EDE"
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
            ' Non-EditHistoFact entries raise InvalidCastException; otherwise the cotisation comes
            ' from the linked invoice's ComplementCotisation.
            Return CType(edit, EditHistoFact).LinkedFacture.ComplementCotisation
        End Function

        Protected Overrides Sub OnLoadingGroupeDocuments(e As LoadingGroupeDocumentsEventArgs(Of Cotisation))
            If e Is Nothing Then Throw New ArgumentNullException("e")
            ' The base handler runs first; the Clear branch below then empties everything, base
            ' groups included, for modes other than the four handled.
            MyBase.OnLoadingGroupeDocuments(e)

            ' Example: Mode Unique adds GrpCotisationIpg for the edition's Annee, and Mode
            ' Consultation adds GrpCotisationIpg_Rappel. Both Or tests read only e.Mode, so
            ' evaluating them in full has no side effect.
            If e.Mode = ModeEditionDocument.Unique Or e.Mode = ModeEditionDocument.Masse Then
                e.Groupes.Add(New GrpCotisationIpg(Annee))
            ElseIf e.Mode = ModeEditionDocument.Consultation Or e.Mode = ModeEditionDocument.Visualisation Then
                e.Groupes.Add(New GrpCotisationIpg_Rappel(Annee))
            Else
                e.Groupes.Clear()
            End If
        End Sub

        Public Overrides ReadOnly Property Annees As GallaTor.Objets.References.AnneeCollection
            Get
                ' Years come from Annee.GetAnnees with the two arguments 2004 and 2008, unlike the
                ' GDS editions.
                Return Annee.GetAnnees(2004, 2008)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme As String
            Get
                ' The organisation code differs from the GDS editions, which return Gds67, while
                ' the document type stays AppelCotisationBovin.
                Return DalteRioGlobals.ServiceElevage67
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationBovin
            End Get
        End Property

        Public Sub RechercheEditMasse(maxRecords As Integer, typeCotis As TypeCotisation, dept As Departement, mode As ModeRechercheMasse, estAdherantHcp As Boolean, estAdherantCpl As Boolean, estAdherantCpv As Boolean, estAdherantCplv As Boolean) Implements IEditionMasseCotisationElevage.RechercheEditMasse
            If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")
            ' The busy cursor and status bracket both the load and the hand-off to
            ' InternalRechercheMasseResult. Only typeCotis is null-checked; dept and the other
            ' arguments go straight to LoadForEdition.
            ParentCursorSetHourglass()
            ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")

            Dim cots As CotisationCollection
            ' The flags reach LoadForEdition as Cpl, Cpv, Hcp, Cplv, an order unlike this method's
            ' parameter list.
            cots = CotisationCollection.LoadForEdition(maxRecords, Me.CodeModele, typeCotis, dept, mode, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv)

            InternalRechercheMasseResult(cots)

            ParentCursorSetDefaut()
            ParentResetAllStatusInfo()
        End Sub
#End Region

#Region "Implémentations : Suivi réponse"
        ''' <summary>
        ''' Response and reminder members only forward to the base routines, with their arguments
        ''' unchanged.
        ''' </summary>
        Public Sub EnregistreReponse(codeReponse As String) Implements ISuiviReponse.EnregistreReponse
            InternalEnregistreReponse(codeReponse)
        End Sub

        Public Sub RechercheNonReponse(dept As Departement) Implements ISuiviReponse.RechercheNonReponse
            InternalFacturationRechercheNonReponse(dept)
        End Sub
#End Region

#Region "Implémentations : Relance"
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
