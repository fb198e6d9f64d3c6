' Runs the mail merge of automatic-debit membership requests over Tiers entities through the
' single group Grp_AdhesionPrelAuto. Elements are added or removed one at a time through the
' IEditionPonctuelle members. The override of CheckElementValidity filters which Tiers the base
' accepts. LoadEntity rebuilds the Tiers from an edition history entry.
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.InterServices.Objets


Namespace Editions.Publipostages.FenbeLor

''' <summary>
''' Publipostage des demandes d'adhésion au prélèvement automatique.
''' </summary>
Public NotInheritable Class AdhesionPrelevementAutoFenbeLor
    Inherits ElevageFacturationBaseMonoGroupPublipostage(Of Tiers)
    Implements IEditionPonctuelle(Of Tiers)

    ''' <summary>
    ''' The parameterless constructor chains to the year constructor with a fixed Annee(1950).
    ''' </summary>
    <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
    Public Sub New()
        Me.New(New Annee(1950))
    End Sub

    Public Sub New(annee As Annee)
        MyBase.New(New Grp_AdhesionPrelAuto(annee))

    End Sub


    Protected Overrides Function LoadEntity(edit As IEditHisto) As Tiers
        If edit Is Nothing Then Throw New ArgumentNullException("edit")

        ' DirectCast throws InvalidCastException if the history entry is not an EditHistoFact.
        Return DirectCast(edit, EditHistoFact).Tiers
    End Function

    Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Both interface members only forward to the base's internal add and remove methods.
    ''' </summary>
    Public Sub AjouterElement(entity As Tiers) Implements IEditionPonctuelle(Of Tiers).AjouterElement
        InternalAjouterElement(entity)
    End Sub

    Protected Overloads Overrides Function CheckElementValidity(entity As Tiers) As Boolean
        If entity Is Nothing Then Throw New ArgumentNullException("entity")

        ' Any Tiers whose TypeTiers is not Cheptel is rejected here, before the base check runs;
        ' the base only sees Cheptel entries.
        If entity.NumeroTiers.TypeTiers <> TypeTiersEnum.Cheptel Then Return False

        Return MyBase.CheckElementValidity(entity)
    End Function

    Public Sub SupprimerElement(entity As Tiers) Implements IEditionPonctuelle(Of Tiers).SupprimerElement
        InternalSupprimerElement(entity)
    End Sub

End Class

End Namespace
