' Declares the A.D.N analysis receipt group, which only overrides CodeModele and Titre over
' Grp_BaseRecu.
Imports System.ComponentModel
Imports GallaTor.Objets.References


Namespace Editions.GroupeDocuments.FenbeLor
''' <summary>
''' Reçu Analyse A.D.N.
''' </summary>
<Localizable(False)>
Friend NotInheritable Class Grp_Recu_AnalysesAdn
    Inherits Grp_BaseRecu

    ''' <summary>
    ''' Adds nothing beyond what Grp_BaseRecu sets up for the given year.
    ''' </summary>
    Public Sub New(annee As Annee)
        MyBase.New(annee)
    End Sub


    Public Overrides ReadOnly Property CodeModele As Integer
        Get
            Return 40201
        End Get
    End Property

    Public Overrides ReadOnly Property Titre As String
        Get
            Return "Reçu - Analyses A.D.N"
        End Get
    End Property



End Class
End Namespace
