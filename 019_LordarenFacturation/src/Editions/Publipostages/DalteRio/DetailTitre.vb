' Selects invoices carrying a titre for a one-off mailing of their detail, using a single
' GrpDetailTitre group built for the chosen year. Invoices are reloaded from EditHistoFact entries
' and added or removed one at a time. Each one is filtered by the CheckElementValidity override
' before the mono-group base rules apply.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Editions.GroupeDocuments.DalteRio
Imports GallaTor.Objets.StandardTypes
Imports GallaTor.UI.Core
Imports Lordaren.Facturation.UIWorkers
Imports GallaTor.Objets.References

Namespace Editions.Publipostages.DalteRio

    ' 5613
    ' Détail des factures relatives aux titres
    Public NotInheritable Class DetailTitre
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture)

#Region "Constructeurs"
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New [Annee](1950))
        End Sub

        Public Sub New(annee As [Annee])
            ' The year-specific GrpDetailTitre is the only group handed to the mono-group base.
            MyBase.New(New GrpDetailTitre(annee))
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
        Protected Overrides Function LoadEntity(edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' Throws InvalidCastException if the history entry is not an EditHistoFact.
            Return CType(edit, EditHistoFact).LinkedFacture
        End Function
#End Region

#Region "Ajout / Suppression : Ponctuel"
        '----------------------------------------------------------------------------------------------------
        ' Ajout / suppression : Groupe dynamique
        '----------------------------------------------------------------------------------------------------
        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Forwards to the base add routine; this class's own rules live in CheckElementValidity.
        ''' </summary>
        Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            InternalAjouterElement(entity)
        End Sub

        ''' <summary>
        ''' Four tests run in order, and the first failure returns False. EstFacture must be True,
        ''' HasTitre must be True, the year must match the edition year on Notation2Chiffres, and
        ''' HasEditionCopieTitre must still be False. Example: an invoice of the right year with a
        ''' titre but HasEditionCopieTitre already True is rejected at the fourth test.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            If Not entity.EstFacture Then
                Return False
            ElseIf Not entity.HasTitre Then
                Return False
            ElseIf entity.Annee.Notation2Chiffres <> [Annee].Notation2Chiffres Then
                Return False
            ElseIf entity.HasEditionCopieTitre Then
                Return False
            Else
                Return MyBase.CheckElementValidity(entity)
            End If
        End Function

        Public Sub SupprimerElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).SupprimerElement
            InternalSupprimerElement(entity)
        End Sub
#End Region

    End Class

End Namespace
