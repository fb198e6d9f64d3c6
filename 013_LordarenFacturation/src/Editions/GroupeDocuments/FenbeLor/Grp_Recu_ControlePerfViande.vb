' Declares the meat-performance-control receipt group, overriding only CodeModele and Titre from
' Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
''' <summary>
''' Reçu Contrôle Perf Viande.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_ControlePerfViande
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' Forwards the year unchanged to Grp_BaseRecu and adds no document of its own.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 45101
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Contrôle Perf. Viande"
        End Get
    End Property

End Class

End Namespace
