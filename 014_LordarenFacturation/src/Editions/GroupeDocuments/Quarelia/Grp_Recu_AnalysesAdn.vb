' Reçu group for A.D.N analyses built on Grp_BaseRecu. The constructor adds no documents, and only
' model code 20201 and the title are overridden.
Namespace Editions.GroupeDocuments.Quarelia
    Friend NotInheritable Class Grp_Recu_AnalysesAdn
        Inherits Grp_BaseRecu

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 20201
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return "Reçu - Analyses A.D.N"
            End Get
        End Property

    End Class
End Namespace
