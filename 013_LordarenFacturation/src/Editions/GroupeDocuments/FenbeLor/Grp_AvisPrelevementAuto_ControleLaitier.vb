' Defines the direct-debit notice group for milk recording. Its documents and settings are
' inherited from Grp_BaseAvisPrelevementAuto, and it supplies only its model code and title.
Imports GallaTor.Objets.References


Namespace Editions.GroupeDocuments.FenbeLor
    Friend NotInheritable Class Grp_AvisPrelevementAuto_ControleLaitier : Inherits Grp_BaseAvisPrelevementAuto

        Public Sub New(annee As Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 44104
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Avis de prélèvement - Contrôle Laitier"
            End Get
        End Property
    End Class
End Namespace
