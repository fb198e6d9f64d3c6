' Declares the dairy-control receipt group; everything except CodeModele and Titre comes from
' Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
''' <summary>
''' reçu contrôle laitier.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_ControleLaitier
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' The year is handed to Grp_BaseRecu unchanged, and no document is added here.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 44101
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Contrôle Laitier"
        End Get
    End Property

End Class

End Namespace
