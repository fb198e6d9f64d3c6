' Drives bulk printing, reminders and answer tracking for the Volailles ATM Label contribution
' through ElevageFacturationBasePublipostage(Of Cotisation). LoadEntity gives the Cotisation
' behind each history entry, and OnLoadingGroupeDocuments selects the Label group or its Rappel
' from the mode. RechercheEditMasse feeds LoadForEdition results, filtered by CodeModele, to the
' base. It differs from the Chair publipostage only in model code, title and group classes.
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets

Namespace Editions.Publipostages.QuareliaVolaille
    Public NotInheritable Class CotisationAtmVolailleLabel
        Inherits ElevageFacturationBasePublipostage(Of Cotisation)
        Implements IEditionMasseCotisationElevage, ISuiviReponse, IEditionRelance

        ''' <summary>
        ''' Obsolete so that direct calls warn at compile time. It delegates to the year constructor
        ''' with a fixed Annee(1950).
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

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
                Return 30102
            End Get
        End Property

        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Volailles - Cotisation ATM Label"
            End Get
        End Property

        Protected Overrides ReadOnly Property AllowChooseDocuments() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Works only with EditHistoFact entries, since DirectCast throws InvalidCastException for
        ''' other IEditHisto types. It returns the ComplementCotisation of LinkedFacture.
        ''' </summary>
        Protected Overrides Function LoadEntity(ByVal edit As IEditHisto) As Cotisation
            If edit Is Nothing Then
                Throw New ArgumentNullException("edit")
            End If
            Return DirectCast(edit, EditHistoFact).LinkedFacture.ComplementCotisation
        End Function

        ''' <summary>
        ''' Edition or EditionMasse adds Grp_CotisationAtmVolailleLabel, and Relance or RelanceMasse
        ''' adds Grp_CotisationAtmVolailleLabel_Rappel; other modes clear the list. With e.Mode =
        ''' EditionMasse, the first test holds, so the Label group for MyBase.Annee is added and the
        ''' method returns before the reminder test.
        ''' </summary>
        Protected Overrides Sub OnLoadingGroupeDocuments(ByVal e As LoadingGroupeDocumentsEventArgs(Of Cotisation))
            MyBase.OnLoadingGroupeDocuments(e)
            If e Is Nothing Then
                Throw New ArgumentNullException("e")
            End If
            If e.Mode = ModeEditionDocument.Edition Or e.Mode = ModeEditionDocument.EditionMasse Then
                e.Groupes.Add(New GroupeDocuments.QuareliaVolaille.Grp_CotisationAtmVolailleLabel(MyBase.Annee))
                Return
            End If
            If e.Mode = ModeEditionDocument.Relance Or e.Mode = ModeEditionDocument.RelanceMasse Then
                e.Groupes.Add(New GroupeDocuments.QuareliaVolaille.Grp_CotisationAtmVolailleLabel_Rappel(MyBase.Annee))
                Return
            End If
            ' Reached for any mode outside the four above. It empties the list, including entries
            ' the base handler added.
            e.Groupes.Clear()
        End Sub

        Public Overrides ReadOnly Property Annees() As GallaTor.Objets.References.AnneeCollection
            Get
                ' (2010, 2010) uses the same year for both bounds, as in the Chair publipostage.
                Return GallaTor.Objets.References.Annee.GetAnnees(2010, 2010)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                Return Lordaren.Elevage.QuareliaGlobals.QuareliaVolaille
            End Get
        End Property

        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationVolaille
            End Get
        End Property

        ''' <summary>
        ''' The Nothing check on typeCotis runs before the hourglass and status message, so a
        ''' missing type throws before the display changes. The other arguments go through
        ''' unchecked.
        ''' </summary>
        Public Sub RechercheEditMasse(ByVal maxRecords As Integer, ByVal typeCotis As TypeCotisation, ByVal dept As GallaTor.Objets.References.Departement, ByVal mode As Lordaren.Facturation.UIWorkers.ModeRechercheMasse, ByVal estAdherantHcp As Boolean, ByVal estAdherantCpl As Boolean, ByVal estAdherantCpv As Boolean, ByVal estAdherantCplv As Boolean) Implements IEditionMasseCotisationElevage.RechercheEditMasse
            If typeCotis Is Nothing Then
                Throw New ArgumentNullException("typeCotis")
            End If
            MyBase.ParentCursorSetHourglass()
            MyBase.ParentStatusSetInfo(GallaTor.UI.Core.FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")
            ' CodeModele, 30102 here, selects which cotisations come back. The flags are passed as
            ' Cpl, Cpv, Hcp, Cplv, reordered from this method's parameter list.
            Dim cotisations As CotisationCollection = CotisationCollection.LoadForEdition(maxRecords, CodeModele, typeCotis, dept, mode, estAdherantCpl, estAdherantCpv, estAdherantHcp, estAdherantCplv)
            MyBase.InternalRechercheMasseResult(cotisations)
            MyBase.ParentCursorSetDefaut()
            MyBase.ParentResetAllStatusInfo()
        End Sub

        Public Sub EnregistreReponse(ByVal codeReponse As String) Implements ISuiviReponse.EnregistreReponse
            MyBase.InternalEnregistreReponse(codeReponse)
        End Sub

        Public Sub RechercheNonReponse(ByVal dept As GallaTor.Objets.References.Departement) Implements ISuiviReponse.RechercheNonReponse
            MyBase.InternalFacturationRechercheNonReponse(dept)
        End Sub

        Public Sub RechercheRelance(ByVal maxRecords As Integer, ByVal nbJoursDernierEnvoi As Integer) Implements IEditionRelance.RechercheRelance
            MyBase.InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        Public Sub AjouterElementRelance(ByVal edit As BaseEditHisto) Implements IEditionRelance.AjouterElementRelance
            Me.InternalAjouterElementRelance(edit)
        End Sub

        Public Sub SupprimerElementRelance(ByVal edit As BaseEditHisto) Implements IEditionRelance.SupprimerElementRelance
            Me.InternalSupprimerElementRelance(edit)
        End Sub

    End Class
End Namespace
