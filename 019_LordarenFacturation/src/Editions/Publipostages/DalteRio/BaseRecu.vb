' Selects invoices for a one-off receipt mailing through an abstract base whose derived classes
' supply the single document group through the protected constructor. It reloads invoices from
' EditHistoFact history entries and lets them be added or removed one at a time. Only invoices
' that pass its type, year and edition-date tests, and then the mono-group base rules, are
' admitted.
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

    Public MustInherit Class BaseRecu
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture)

#Region "Constructeurs"
        Protected Sub New(uniqueGroup As FacturationBaseGroupeDocument(Of Facture))
            MyBase.New(uniqueGroup)
        End Sub
#End Region

#Region "Implémentations BaseEdition et BaseOfficeInterop"
        Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement() As Boolean
            Get
                Return True
            End Get
        End Property
#End Region

#Region "Retour des entités chargées"
        Protected Overrides Function LoadEntity(edit As IEditHisto) As Facture
            If edit Is Nothing Then Throw New ArgumentNullException("edit")
            ' Throws InvalidCastException for history entries that are not EditHistoFact.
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

        Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            InternalAjouterElement(entity)
        End Sub

        ''' <summary>
        ''' Same chain as the notice base, but keyed on type "R" and DateEditionRecu. For example, a
        ''' type "R" invoice of the edition's year with no receipt date goes on to the base rules,
        ''' while one already dated returns False.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            If entity.TypeFacture <> "R" Then
                Return False
            ElseIf entity.Annee.Notation2Chiffres <> [Annee].Notation2Chiffres Then
                Return False
            ElseIf entity.DateEditionRecu <> Nothing Then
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
