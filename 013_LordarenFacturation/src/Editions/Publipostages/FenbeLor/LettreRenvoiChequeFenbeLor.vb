' Builds a one-year mailing of invoices on a Grp_CourrierRenvoiCheque group that also supports
' reply tracking (ISuiviReponse) and reminders (IEditionRelance). Every public member forwards
' straight to a matching Internal method of the base class, so this class holds no state of its
' own. It adds no eligibility filter, and it leaves OpenExternalApplicationOnEachElement at the
' base class value.
Option Explicit On
Option Infer Off
Option Strict On

Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.GroupeDocuments
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.Facturation.Objets

Namespace Editions.Publipostages.FenbeLor

    Public NotInheritable Class LettreRenvoiChequeFenbeLor
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture)
        Implements ISuiviReponse
        Implements IEditionRelance

#Region " Surcharges "
        ''' <summary> Constructeur par défaut </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            ' Chains to the main constructor with a fixed Annee(1950); the Obsolete attribute
            ' makes any direct call raise a compiler warning.
            Me.New(New Annee(1950))
        End Sub
#End Region
#Region " Constructeur "
        ''' <summary> Constructeur </summary>
        ''' <param name="annee">Année du document</param>
        Public Sub New(annee As Annee)
            MyBase.New(New Grp_CourrierRenvoiCheque(annee))
        End Sub
#End Region

#Region " Gestion de la facture liée "
        Protected Overloads Overrides Function LoadEntity(edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' Returns the linked invoice; DirectCast throws InvalidCastException for any history
            ' record that is not an EditHistoFact.
            Return DirectCast(edit, EditHistoFact).LinkedFacture
        End Function
#End Region

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

#Region " Règles de gestion "
        Public Overloads Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            MyBase.InternalAjouterElement(entity)
        End Sub
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            ' No local filter and no null check here: every invoice is handed unchanged to the
            ' base check, so eligibility for this letter rests entirely on the base class.
            Return MyBase.CheckElementValidity(entity)
        End Function
        Public Overloads Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            MyBase.InternalSupprimerElement(entity)
        End Sub
#End Region

#Region " ISuiviReponse "

        Public Sub EnregistreReponse(codeReponse As String) Implements ISuiviReponse.EnregistreReponse
            ' The reply code is passed through unchanged, with no check here for Nothing or an
            ' empty string.
            MyBase.InternalEnregistreReponse(codeReponse)
        End Sub

        Public Overloads Sub RechercheNonReponse(dept As Departement) Implements ISuiviReponse.RechercheNonReponse
            ' Uses the Facturation-specific non-response search of the base class, scoped to the
            ' given Departement.
            MyBase.InternalFacturationRechercheNonReponse(dept)
        End Sub

        Public Overloads Sub RechercheRelance(maxRecords As Integer, nbJoursDernierEnvoi As Integer) Implements IEditionRelance.RechercheRelance
            ' maxRecords and nbJoursDernierEnvoi go through unchanged; any range rules on them
            ' belong to the base class.
            MyBase.InternalFacturationRechercheRelance(maxRecords, nbJoursDernierEnvoi)
        End Sub

        Public Overloads Sub AjouterElementRelance(edit As BaseEditHisto) Implements IEditionRelance.AjouterElementRelance
            ' Reminder entries are history records (BaseEditHisto), not invoices, unlike
            ' AjouterElement, which takes a Facture.
            MyBase.InternalAjouterElementRelance(edit)
        End Sub

        Public Overloads Sub SupprimerElementRelance(edit As BaseEditHisto) Implements IEditionRelance.SupprimerElementRelance
            MyBase.InternalSupprimerElementRelance(edit)
        End Sub

#End Region

    End Class

End Namespace
