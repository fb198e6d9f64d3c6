' Ovins/Caprins Reçu group on Grp_BaseRecu. It adds no documents and overrides only model code
' 21101 and the title, all else inherited.
Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_Recu_OvinCaprin
        Inherits Grp_BaseRecu

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 21101
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Ovins/Caprins"
            End Get
        End Property

    End Class
End Namespace
