' Declares the receipt group for milking-machine checks, overriding only CodeModele and Titre of
' Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References

Namespace Editions.GroupeDocuments.FenbeLor
''' <summary>
''' Reçu Contrôle de la Machine à traire.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_ControleMat
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' Hands the year to Grp_BaseRecu unchanged and adds no document of its own.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub

    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 44102
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Contrôle Machine à traire"
        End Get
    End Property

End Class

End Namespace
