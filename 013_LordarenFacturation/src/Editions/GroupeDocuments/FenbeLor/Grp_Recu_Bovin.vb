' Declares the bovine receipt group, which changes only CodeModele and Titre relative to
' Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
''' <summary>
''' Reçu Bovin.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_Bovin
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' Passes the year to Grp_BaseRecu and adds no document of its own.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 40103
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Bovins"
        End Get
    End Property

End Class

End Namespace
