Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.GaldeNia
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.InterServices.Objets

Namespace Facturation.Editions.Publipostages.GaldeNia

    ''' <summary>Direct-debit membership forms, sent to herd keepers only.</summary>
    Public NotInheritable Class AdhesionPrelevementAutoGaldeNia
        Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Tiers)
        Implements IEditionPonctuelle(Of Tiers)

        ''' <summary>
        ''' Chains to the year overload with a fixed year. The Obsolete attribute makes every direct
        ''' call raise a compiler warning.
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(annee As Annee)
            ' The mono-group base receives one GrpAdhesionPrelAuto built for the given year.
            MyBase.New(New GrpAdhesionPrelAuto(annee))
        End Sub

        Protected Overrides Function LoadEntity(edit As IEditHisto) As Tiers
            If edit Is Nothing Then Throw New ArgumentNullException(NameOf(edit))
            ' DirectCast throws InvalidCastException when the history entry is not an
            ' EditHistoFact. When it is one, the entity rebuilt from history is the Tiers it
            ' carries.
            Return DirectCast(edit, EditHistoFact).Tiers
        End Function

        Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Public entry of IEditionPonctuelle. The work is left to the base's
        ''' InternalAjouterElement.
        ''' </summary>
        Public Sub AjouterElement(entity As Tiers) Implements IEditionPonctuelle(Of Tiers).AjouterElement
            InternalAjouterElement(entity)
        End Sub

        Protected Overrides Function CheckElementValidity(entity As Tiers) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException(NameOf(entity))
            ' The herd-keeper filter runs before the base checks. For example, a tiers of any type
            ' other than Cheptel returns False without reaching MyBase.
            If entity.NumeroTiers.TypeTiers <> TypeTiersEnum.Cheptel Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function

        Public Sub SupprimerElement(entity As Tiers) Implements IEditionPonctuelle(Of Tiers).SupprimerElement
            InternalSupprimerElement(entity)
        End Sub

    End Class

End Namespace
