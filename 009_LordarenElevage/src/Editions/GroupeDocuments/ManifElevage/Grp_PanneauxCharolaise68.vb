' Document group holding one Charolaise model 68 placard document, exposed under model code 2 with
' its title. Reissue, listing and history stay off through GrpBaseManifElevageBovin.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.Documents.ManifElevage
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.GroupeDocuments.ManifElevage
    Friend NotInheritable Class Grp_PanneauxCharolaise68
        Inherits GrpBaseManifElevageBovin

        Public Sub New()
            Using doc As New Doc_ManifElevage_PanneauxCharolaise68()
                Me.AddDocument(doc)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' Among the groups here, codes 1 to 11 are each used once.
                Return 2
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return ("[Modèle 68] Pancarte - Race Charolaise")
            End Get
        End Property
    End Class
End Namespace
