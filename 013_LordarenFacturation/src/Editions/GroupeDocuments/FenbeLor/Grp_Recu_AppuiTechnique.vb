' Declares the technical-support receipt group, overriding only CodeModele and Titre from
' Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_AppuiTechnique
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' Forwards the year to the base and adds no document of its own.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 49109
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Appui Technique"
        End Get
    End Property

End Class

End Namespace
