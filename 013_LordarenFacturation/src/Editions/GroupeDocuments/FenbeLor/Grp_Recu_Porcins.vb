' Declares the pork receipt group, which only overrides CodeModele and Titre from Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
''' <summary>
''' Reçu Porcins.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_Porcins
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' Passes the year to Grp_BaseRecu unchanged and adds no document of its own.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 42101
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Porcins"
        End Get
    End Property

End Class

End Namespace
