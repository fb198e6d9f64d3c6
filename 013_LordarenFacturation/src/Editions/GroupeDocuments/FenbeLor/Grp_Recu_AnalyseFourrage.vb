' Declares the forage-analysis receipt group, which only overrides CodeModele and Titre on top of
' Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor

''' <summary>
''' Reçu Analyse Fourrage.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_AnalyseFourrage
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' Passes the year straight to Grp_BaseRecu and adds no document of its own.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 40107
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Analyses fourrage"
        End Get
    End Property

End Class

End Namespace
