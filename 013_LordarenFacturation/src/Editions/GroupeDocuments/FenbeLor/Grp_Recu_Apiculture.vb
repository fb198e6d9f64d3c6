' Declares the apiculture receipt group; only CodeModele and Titre are overridden over
' Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_Apiculture
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' The year goes straight to the base; no document is added here.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 49111
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Apiculture"
        End Get
    End Property

End Class

End Namespace
