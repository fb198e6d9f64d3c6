' Builds the mono-group mailing of flat-rate cotisations for one year, working on the Cotisation
' attached to each invoice rather than on the invoice itself. Mass selection loads pending
' cotisations for this edition's model code and feeds them to the base. Response tracking and
' reminder operations each forward to the matching internal routine of the base class.
Imports GallaTor.Objets.References
Imports GallaTor.UI.Core
Imports GallaTor.Objets.StandardTypes
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.DalteRio
Imports GallaTor.Objets.References.DepartementFonctions
Imports Lordaren.Facturation.UIWorkers

Namespace Editions.Publipostages.DalteRio

    ' 5734
    ' Cotisation EDE
    Public NotInheritable Class CotisationForfaitEde
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Cotisation)
        Implements IEditionMasseCotisationElevage
        Implements ISuiviReponse
        Implements IEditionRelance

#Region "Constructeurs"
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New [Annee](1950))
        End Sub

        Public Sub New(annee As [Annee])
            ' GrpCotisationForfaitEde, built for the given year, is the only group this edition
            ' uses.
            MyBase.New(New GrpCotisationForfaitEde(annee))
        End Sub
#End Region

#Region "Implémentations BaseEdition et BaseOfficeInterop"

        ' 2.15.0 5926 Imprimer TOUT en Word maintenant
        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement() As Boolean
            Get
                Return True
            End Get
        End Property
#End Region

#Region "Retour des entités chargées"
        Protected Overrides Function LoadEntity(edit As IEditHisto) As Cotisation
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' Reloads the cotisation through the history entry's linked invoice; entries that are
            ' not EditHistoFact raise InvalidCastException.
            Return CType(edit, EditHistoFact).LinkedFacture.ComplementCotisation
        End Function
#End Region

#Region "Ajout / Suppression : Masse"
        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

        Public Sub RechercheEditMasse(maxRecords As Integer, typeCotis As TypeCotisation, dept As Departement, mode As ModeRechercheMasse, estAdherantHcp As Boolean, estAdherantCpl As Boolean, estAdherantCpv As Boolean, estAdherantCplv As Boolean) Implements IEditionMasseCotisationElevage.RechercheEditMasse
            If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")

            ' The hourglass and search status are set before the load and reset after the results
            ' are handed over, so the busy state covers the whole search.
            ParentCursorSetHourglass()
            ParentStatusSetInfo(FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")

            Dim cots As CotisationCollection
            ' CodeModele is not overridden in this class, so the inherited value keys the search.
            ' The four membership flags are passed as Cpl, Cpv, Hcp, Cplv, which differs from this
            ' method's parameter order, so reordering either list changes which filter each flag
            ' drives.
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
        ''' Reminder search, add and remove all forward unchanged to the base's internal reminder
        ''' routines.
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
