' Grp_BaseRecu group for Contrôle Laitier receipts. It adds no documents of its own and overrides
' only model code 24101 and the title.
Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_Recu_ControleLaitier
        Inherits Grp_BaseRecu

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 24101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Contrôle Laitier"
            End Get
        End Property

    End Class
End Namespace
