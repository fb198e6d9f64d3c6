' Provides the shared base for automatic-debit notice groups. Its protected constructor adds four
' documents in a fixed order: two SEPA letters, then the two notice documents. The properties fix
' the year list, flags, organism and document type for every derived group. CodeModele and Titre
' are not overridden here, so they are left to the derived classes or GrpBaseCotisation.
Imports System.ComponentModel
Imports Lordaren.Facturation.Editions.Documents.FenbeLor
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor

''' <summary>
''' Groupe pour les avis de prélèvement automatique.
''' </summary>
<Localizable(False)>
Friend MustInherit Class Grp_Cotisation_BaseAvisPrelevementAuto
    Inherits GrpBaseCotisation

    ''' <summary>
    ''' Protected, so only derived groups can build it. A derived constructor's own body runs after
    ''' these four documents are added.
    ''' </summary>
    Protected Sub New(annee As Annee)
        MyBase.New(annee)

        ' The two SEPA letters take no year, only the argument 1.
        Using LettreBasculementSepa As New Doc_Cotis_LettreBasculementSEPA(1)
            AddDocument(LettreBasculementSepa)
        End Using

        Using LettreDemarrageSepa As New Doc_Cotis_LettreDemarrageSEPA(1)
            AddDocument(LettreDemarrageSepa)
        End Using

        ' Annee here is the constructor parameter, not the type. VB names are case-insensitive and
        ' the parameter takes precedence, whereas in the Annees getter below Annee names the type.
        Using AvisPrelevementAuto As New Doc_Cotis_AvisPrelevementAutoFenbeLor(1, Annee)
            AddDocument(AvisPrelevementAuto)
        End Using

        Using AvisPrlvtAutoRemise As New Doc_Cotis_AvisPrelevementAuto_RemiseFenbeLor(1, Annee)
            AddDocument(AvisPrlvtAutoRemise)
        End Using
    End Sub

    Public Overrides ReadOnly Property Annees As AnneeCollection
        Get
            Return Annee.GetAnnees(2013)
        End Get
    End Property

    Public Overrides ReadOnly Property HasReedition As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ShowInList As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property CodeOrganisme As String
        Get
            Return Elevage.FenbeLorGlobals.ServiceElevageCara
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.AvisPrelevement
        End Get
    End Property

End Class

End Namespace
