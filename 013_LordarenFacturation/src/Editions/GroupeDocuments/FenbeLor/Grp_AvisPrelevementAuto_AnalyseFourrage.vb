' Defines the direct-debit notice group for fodder analyses. Its documents, years and other
' settings come from Grp_BaseAvisPrelevementAuto, and it supplies only its own model code and
' title.
Imports GallaTor.Objets.References


Namespace Editions.GroupeDocuments.FenbeLor
    Friend NotInheritable Class Grp_AvisPrelevementAuto_AnalyseFourrage : Inherits Grp_BaseAvisPrelevementAuto

        Public Sub New(annee As Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 40106
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Avis de prélèvement - Analyses fourrage"
            End Get
        End Property
    End Class
End Namespace
