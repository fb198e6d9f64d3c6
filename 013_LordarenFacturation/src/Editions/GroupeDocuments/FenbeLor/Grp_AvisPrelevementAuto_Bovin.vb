' Defines the direct-debit notice group for cattle. It takes its four documents and settings from
' Grp_BaseAvisPrelevementAuto and sets only its model code and title.
Imports GallaTor.Objets.References


Namespace Editions.GroupeDocuments.FenbeLor
    Friend NotInheritable Class Grp_AvisPrelevementAuto_Bovin : Inherits Grp_BaseAvisPrelevementAuto

        Public Sub New(annee As Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 40104
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Avis de prélèvement - Bovins"
            End Get
        End Property
    End Class
End Namespace
