' Selects invoices for a one-off avis de prélèvement mailing. An abstract base holds the shared
' rules, and three sealed variants each restrict it to one Prestation category. Each variant
' builds its single document group for the chosen year and passes it up through the protected
' constructor to the mono-group publipostage base. History entries are turned back into invoices
' by casting to EditHistoFact, and invoices are added or removed one at a time through the
' IEditionPonctuelle members. Validity checks chain from the variant's category test, to the
' base's type, year and edition-date tests, and then to the mono-group base.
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

    Public MustInherit Class BaseAvisPrelevementAuto
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Facture)
        Implements IEditionPonctuelle(Of Facture)

#Region "Constructeurs"
        ''' <summary>
        ''' Protected, so only derived classes can build it; each sealed variant below passes in the
        ''' one group it creates for its year.
        ''' </summary>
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
            ' CType throws InvalidCastException when the entry is not an EditHistoFact, so only
            ' invoice history can be reloaded here.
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
        ''' Delegates to the base's internal add routine; the CheckElementValidity override decides
        ''' which invoices qualify.
        ''' </summary>
        Public Sub AjouterElement(entity As Facture) Implements IEditionPonctuelle(Of Facture).AjouterElement
            InternalAjouterElement(entity)
        End Sub

        ''' <summary>
        ''' Tests run in order, and the first failure returns False. The invoice type must be "P",
        ''' its year must match this edition's year on Notation2Chiffres, and
        ''' DateEditionAvisPrelevement must still hold no value; only then do the base rules decide.
        ''' Example: a type "P" invoice of the right year whose notice date is already filled stops
        ''' at the third test.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")

            If entity.TypeFacture <> "P" Then
                Return False
            ElseIf entity.Annee.Notation2Chiffres <> [Annee].Notation2Chiffres Then
                Return False
            ElseIf entity.DateEditionAvisPrelevement <> Nothing Then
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

    '----------------------------------------------------------------------------------------------------
    Public NotInheritable Class AvisPrelevementAutoOvinCaprin
        Inherits BaseAvisPrelevementAuto

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            ' Chains to the year constructor with a fixed year; the Obsolete attribute makes the
            ' compiler warn on any direct call.
            Me.New(New [Annee](1950))
        End Sub

        Public Sub New(annee As [Annee])
            MyBase.New(New GrpAvisPrelevementAuto_OvinCaprin(annee))
        End Sub

        'Elements
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            ' The category test runs before the shared tests, so an invoice whose
            ' Prestation.CodeCategorie is not "OVCAP" is rejected without checking type, year or
            ' edition date.
            If entity Is Nothing Then
                Throw New ArgumentNullException("entity")
            ElseIf entity.Prestation.CodeCategorie <> "OVCAP" Then
                Return False
            Else
                Return MyBase.CheckElementValidity(entity)
            End If

        End Function
    End Class

    ' 2.16.0 6326 Création
    Public NotInheritable Class AvisPrelevementAutoPorcins
        Inherits BaseAvisPrelevementAuto

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New [Annee](1950))
        End Sub

        Public Sub New(annee As [Annee])
            MyBase.New(New GrpAvisPrelevementAuto_Porcins(annee))
        End Sub

        'Elements
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            ' Accepts only category "PORCS" before handing the invoice to the shared type, year
            ' and date tests.
            If entity Is Nothing Then
                Throw New ArgumentNullException("entity")
            ElseIf entity.Prestation.CodeCategorie <> "PORCS" Then
                Return False
            Else
                Return MyBase.CheckElementValidity(entity)
            End If

        End Function
    End Class

    ' 2.15.0 6338 Création
    Public NotInheritable Class AvisPrelevementAutoDivers
        Inherits BaseAvisPrelevementAuto

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New [Annee](1950))
        End Sub

        Public Sub New(annee As [Annee])
            MyBase.New(New GrpAvisPrelevementAuto_Divers(annee))
        End Sub

        'Elements
        Protected Overrides Function CheckElementValidity(entity As Facture) As Boolean
            ' Accepts only category "DIVER", then defers to the shared type, year and date tests.
            If entity Is Nothing Then
                Throw New ArgumentNullException("entity")
            ElseIf entity.Prestation.CodeCategorie <> "DIVER" Then
                Return False
            Else
                Return MyBase.CheckElementValidity(entity)
            End If

        End Function
    End Class
End Namespace
