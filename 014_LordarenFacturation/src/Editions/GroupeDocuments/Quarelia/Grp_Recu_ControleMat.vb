' Reçu group built on Grp_BaseRecu that forwards the year, adds no documents, and overrides only
' model code 24102, next to 24101, and the title.
Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_Recu_ControleMat
        Inherits Grp_BaseRecu

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 24102
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Contrôle Machine à traire"
            End Get
        End Property

    End Class
End Namespace
