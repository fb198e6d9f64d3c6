' Declares the ovine growth-control receipt group, overriding only CodeModele and Titre of
' Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_ControleCroissanceOvins
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' Forwards the year to the base and adds no document here.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 41107
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Contrôle de croissance Ovins"
        End Get
    End Property

End Class

End Namespace
