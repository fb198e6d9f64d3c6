' Assembles the reminder group for the ovine/caprine contribution call. The constructor adds the
' reminder letter, then a contribution call built exactly as in the non-reminder group. The
' properties return fixed values. Only the letter type and Titre differ from
' Grp_CotisationOvineCaprine; CodeModele, TypeDocument, Annees and the flags are identical.
Imports System.ComponentModel
Imports Lordaren.Facturation.Editions.Documents.FenbeLor
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
''' <summary>
''' Groupe pour la lettre de rappel d'appel de cotisations ovines caprines.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_CotisationOvineCaprine_Rappel
    Inherits GrpBaseCotisation

    ''' <summary>
    ''' Crée une nouvelle instance de <see cref="Grp_CotisationOvineCaprine_Rappel"/>.
    ''' </summary>
    ''' <param name="annee">Année des travaux.</param>
    Public Sub New(ByVal annee As Annee)
        MyBase.New(annee)

        ' For any year outside 2013 to 2015 nothing is added and no exception is thrown, so the
        ' group stays empty.
        Select Case annee
            Case 2013, 2014, 2015
                Using CourrierCotisOvineCaprine As New Doc_Lettre_Cotis_OvineCaprine_FenbeLor_Rappel(1, annee)
                    AddDocument(CourrierCotisOvineCaprine)
                End Using


                ' The call document gets no NumeroModeleDocument argument here, whereas the bovine
                ' reminder group passes RAPEL.
                Using appelCotis As New Doc_AppelCotisationFenbeLor(1, annee)
                    AddDocument(appelCotis)
                End Using
        End Select
    End Sub

#Region "Propriétés"

    ''' <summary>
    ''' Shares 41103 with the non-reminder ovine/caprine group, so Titre and the letter are what
    ''' separate the two.
    ''' </summary>
    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 41103
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Ovins/Caprins - Appel Cotisation Annuelle - Rappel"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.AppelCotisationOC
        End Get
    End Property

    Public Overrides ReadOnly Property Annees As AnneeCollection
        Get
            Return Annee.GetAnnees(2013, 2015)
        End Get
    End Property

    Public Overrides ReadOnly Property HasReedition As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property ShowInList As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property CodeOrganisme As String
        Get
            Return Elevage.FenbeLorGlobals.ServiceElevageCara
        End Get
    End Property

#End Region

End Class
End Namespace
