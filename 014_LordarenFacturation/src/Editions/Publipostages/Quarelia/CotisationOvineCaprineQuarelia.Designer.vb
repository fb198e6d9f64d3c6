Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets

Namespace Editions.Publipostages.Quarelia
    Public NotInheritable Class CotisationOvineCaprineQuarelia
        Inherits ElevageFacturationBasePublipostage(Of Cotisation)
        Implements IEditionMasseCotisationElevage, GallaTor.Objets.Editions.ISuiviReponse, IEditionRelance

#Region " METHODES PUBLIQUES "
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(annee)
        End Sub
#End Region

#Region " DECLARATIONS "
#Region " MODELE "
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
                Return 21103
            End Get
        End Property
        Public Overrides ReadOnly Property ShowInList() As Boolean
            Get
                Return True
            End Get
        End Property
#End Region
#Region " IEDITION "
        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Ovins/Caprins - Appel Cotisation Annuelle"
            End Get
        End Property

#End Region
#End Region

#Region " COTISATION "

#Region " VARIABLES PROTEGEES "
        Protected Overrides ReadOnly Property AllowChooseDocuments() As Boolean
            Get
                Return True
            End Get
        End Property
        Protected Overrides Function LoadEntity(ByVal edit As IEditHisto) As Cotisation
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            Return CType(edit, EditHistoFact).LinkedFacture.ComplementCotisation
        End Function

        Protected Overrides Sub OnLoadingGroupeDocuments(ByVal e As LoadingGroupeDocumentsEventArgs(Of Cotisation))
            MyBase.OnLoadingGroupeDocuments(e)
            If e Is Nothing Then Throw New ArgumentNullException("e")
            If e.Mode = ModeEditionDocument.Virgin Or e.Mode = ModeEditionDocument.ModeleDocLibre Then
                e.Groupes.Add(New GroupeDocuments.Quarelia.Grp_CotisationOvineCaprine(Me.Annee))
                If Me.Annee >= 2010 Then
                    e.Groupes.Add(New GroupeDocuments.Quarelia.Grp_AvisPrelevementAuto_CotisationOC(Me.Annee))
                End If
            ElseIf e.Mode = ModeEditionDocument.ReEdition Or e.Mode = ModeEditionDocument.Modifie Then
                e.Groupes.Add(New GroupeDocuments.Quarelia.Grp_CotisationOvineCaprine_Rappel(Me.Annee))
            Else
                e.Groupes.Clear()
            End If
        End Sub

        Protected Overrides Sub PromptUserBeforePrinterChoice(ByVal mode As ModeEditionDocument)
            If Me.Annee >= 2010 Then
                If mode = ModeEditionDocument.Virgin Or mode = ModeEditionDocument.ModeleDocLibre Then
                    Select Case Me.Annee
                        Case 2010, 2011
                            GallaTor.UI.Core.UserMessage.MessageWarning("ATTENTION !", "Pour réaliser cette impression, veuillez choisir une imprimante COULEUR configurée en RECTO/VERSO.")
                        Case Else
                            GallaTor.UI.Core.UserMessage.MessageWarning("ATTENTION !", "Pour réaliser cette impression, veuillez choisir une imprimante configurée en Recto/Verso.")
                    End Select
                Else
                    GallaTor.UI.Core.UserMessage.MessageWarning("ATTENTION !", "Pour réaliser cette impression, veuillez choisir une imprimante configurée en Recto/Verso.")
                End If
            End If
            MyBase.PromptUserBeforePrinterChoice(mode)
        End Sub

#End Region

#Region " IEditionAnnexe "
        Public Overrides ReadOnly Property Annees() As AnneeCollection
            Get
                Return Annee.GetAnnees(2009, 2012)
            End Get
        End Property

        Public Overrides ReadOnly Property CodeOrganisme() As String
            Get
                Return Lordaren.Elevage.QuareliaGlobals.ServiceElevageQuarelia
            End Get
        End Property
        Public Overrides ReadOnly Property TypeDocument() As TypeDocEdit
            Get
                Return TypeDocEdit.AppelCotisationOC
            End Get
        End Property
#End Region

#End Region

#Region " PUBLIPOSTAGE "

#Region " IEDITIONMasseCOTISATION "
        Public Sub RechercheEditMasse(ByVal maxRecords As Integer, ByVal typeCotis As Facturation.Objets.TypeCotisation, ByVal dept As GallaTor.Objets.References.Departement, ByVal mode As Facturation.UIWorkers.ModeRechercheMasse, ByVal estAdherantHcp As Boolean, ByVal estAdherantCpl As Boolean, ByVal estAdherantCpv As Boolean, ByVal estAdherantCplv As Boolean) Implements Facturation.Editions.IEditionMasseCotisationElevage.RechercheEditMasse
            If typeCotis Is Nothing Then Throw New ArgumentNullException("typeCotis")
            MyBase.ParentCursorSetHourglass()
            MyBase.ParentStatusSetInfo(GallaTor.UI.Core.FormIcons.Loupe, "Recherche des cotisations restant à éditer en masse ...")
            Dim liste As CotisationCollection = CotisationCollection.LoadForEdition(maxRecords, Me.CodeModele, typeCotis, dept, mode)
            MyBase.InternalRechercheMasseResult(liste)
            MyBase.ParentCursorSetDefaut()
            MyBase.ParentResetAllStatusInfo()
        End Sub
#End Region

#Region " ISUIVIREPONSE "
        Public Sub EnregistreReponse(ByVal codeReponse As String) Implements GallaTor.Objets.Editions.ISuiviReponse.EnregistreReponse
            MyBase.InternalEnregistreReponse(codeReponse)
        End Sub

        Public Sub RechercheNonReponse(ByVal dept As GallaTor.Objets.References.Departement) Implements GallaTor.Objets.Editions.ISuiviReponse.RechercheNonReponse
            MyBase.InternalFacturationRechercheNonReponse(dept)
        End Sub

        Public Sub RechercheRelance(ByVal maxRecords As Integer, ByVal nbJoursDernierEnvoi As Integer) Implements IEditionRelance.RechercheRelance
            MyBase.InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        Public Sub AjouterElementRelance(ByVal edit As GallaTor.Objets.Editions.BaseEditHisto) Implements IEditionRelance.AjouterElementRelance
            MyBase.InternalAjouterElementRelance(edit)
        End Sub

        Public Sub SupprimerElementRelance(ByVal edit As GallaTor.Objets.Editions.BaseEditHisto) Implements IEditionRelance.SupprimerElementRelance
            MyBase.InternalSupprimerElementRelance(edit)
        End Sub

#End Region

#End Region


    End Class
End Namespace
