' Runs the mail merge of automatic-debit amendments over AdhesionPrelAuto entities through the
' single group Grp_AvenantPrelAuto. Elements are added or removed one at a time through the
' IEditionPonctuelle members, and only Cheptel holders pass the validity filter. Unlike the
' membership publipostage, this class turns reedition off and cannot rebuild an entity from a
' history entry.
Imports GallaTor.Objets.Editions
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor
Imports Lordaren.InterServices.Objets

Namespace Editions.Publipostages.FenbeLor

''' <summary>
''' Publipostage des avenants au prélèvement automatique.
''' </summary>
Public NotInheritable Class AvenantPrelevementAutoFenbeLor
    Inherits ElevageFacturationBaseMonoGroupPublipostage(Of AdhesionPrelAuto)
    Implements IEditionPonctuelle(Of AdhesionPrelAuto)

    ''' <summary>
    ''' The parameterless constructor chains to the year constructor with a fixed Annee(1950).
    ''' </summary>
    <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
    Public Sub New()
        Me.New(New Annee(1950))
    End Sub

    Public Sub New(annee As Annee)
        MyBase.New(New Grp_AvenantPrelAuto(annee))

    End Sub

    ''' <summary>
    ''' Cette fonction ne doit pas être utilisée.
    ''' </summary>
    ''' <param name="edit"></param>
    ''' <returns></returns>
    Protected Overrides Function LoadEntity(edit As IEditHisto) As AdhesionPrelAuto
        Throw New NotImplementedException("La fonction LoadEntity(<edit>) n'est pas implémentée.")
    End Function

    ''' <summary>
    ''' Returns False, whereas the membership publipostage keeps the base value and implements
    ''' LoadEntity.
    ''' </summary>
    Public Overrides ReadOnly Property HasReedition As Boolean
        Get
            Return False
        End Get
    End Property

    Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' AjouterElement and SupprimerElement only forward to the base's internal methods.
    ''' </summary>
    Public Sub AjouterElement(entity As AdhesionPrelAuto) Implements IEditionPonctuelle(Of AdhesionPrelAuto).AjouterElement
        InternalAjouterElement(entity)
    End Sub

    Protected Overloads Overrides Function CheckElementValidity(entity As AdhesionPrelAuto) As Boolean
        If entity Is Nothing Then Throw New ArgumentNullException("entity")

        ' The AdhesionPrelAuto carries its own NumeroTiers. Entries whose TypeTiers is not Cheptel
        ' return False without reaching the base check.
        If entity.NumeroTiers.TypeTiers <> TypeTiersEnum.Cheptel Then Return False

        Return MyBase.CheckElementValidity(entity)
    End Function

    Public Sub SupprimerElement(entity As AdhesionPrelAuto) Implements IEditionPonctuelle(Of AdhesionPrelAuto).SupprimerElement
        InternalSupprimerElement(entity)
    End Sub

End Class

End Namespace
