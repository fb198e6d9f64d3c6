' Defines the direct-debit notice group for DNA analyses. Grp_BaseAvisPrelevementAuto provides its
' documents and every setting except the model code and title given here.
Imports GallaTor.Objets.References


Namespace Editions.GroupeDocuments.FenbeLor
    Friend NotInheritable Class Grp_AvisPrelevementAuto_AnalysesAdn : Inherits Grp_BaseAvisPrelevementAuto

        Public Sub New(annee As Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 41105
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Avis de prélèvement - Analyses ADN"
            End Get
        End Property
    End Class
End Namespace
