' Builds the reminder edition group for the annual bovine contribution call. The constructor
' checks the year and then adds two documents: a reminder letter, followed by the contribution
' call. The overridden read-only properties describe the group with fixed values. The years
' accepted by the constructor match the span given to Annee.GetAnnees in Annees, so the two must
' be changed together.
Imports System.ComponentModel
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.Documents.FenbeLor
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
''' <summary>
''' Groupe documents avec les éditions des cotisations relances bovines.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_CotisationBovine_Rappel
    Inherits GrpBaseCotisation

    ''' <summary>
    ''' Crée une nouvelle instance de <see cref="Grp_CotisationBovine_Rappel"/>.
    ''' </summary>
    ''' <param name="an">Année des travaux.</param>
    ''' <exception cref="InvalidOperationException">Si l'année <paramref name="an"/> n'est pas supportée par cette classe.</exception>
    Public Sub New(an As Annee)
        ' The base constructor runs first and receives the year before any document is added.
        MyBase.New(an)

        ' Only 2013, 2014 and 2015 are accepted. A group built for 2016, for example, falls to
        ' Case Else and throws before any document is added.
        Select Case an
        Case 2013, 2014, 2015
            ' Each document is disposed when its Using block ends, right after AddDocument
            ' returns. The letter is always added before the call.
            Using leLettreBovine As New Doc_Lettre_Cotis_Bovine_FenbeLor_Rappel(1, an)
                AddDocument(leLettreBovine)
            End Using

            ' Unlike the ovine/caprine groups, this call document is given
            ' NumeroModeleDocument.RAPEL as its third argument.
            Using appelCotis As New Doc_AppelCotisationFenbeLor(1, an, NumeroModeleDocument.RAPEL)
                AddDocument(appelCotis)
            End Using

        Case Else
            ' The message embeds the year through its Notation4Chiffres property, formatted with
            ' ToFormatInvariant.
            Throw New InvalidOperationException("L'année {0} n'est pas gérée dans les rappels de cotisation bovine.".ToFormatInvariant(an.Notation4Chiffres))

        End Select
    End Sub

#Region "Propriétés"

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 40101
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Bovins - Appel Cotisation Annuelle - Rappel"
        End Get
    End Property

    Public Overrides ReadOnly Property TypeDocument As TypeDocEdit
        Get
            Return TypeDocEdit.AppelCotisationBovin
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
