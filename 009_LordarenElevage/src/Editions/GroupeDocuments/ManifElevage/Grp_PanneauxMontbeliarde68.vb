' Document group holding one Montbéliarde model 68 placard document, under model code 4. Reissue,
' listing and history stay off through GrpBaseManifElevageBovin.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.Documents.ManifElevage
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.GroupeDocuments.ManifElevage
    Friend NotInheritable Class Grp_PanneauxMontbeliarde68
        Inherits GrpBaseManifElevageBovin

        Public Sub New()
            Using doc As New Doc_ManifElevage_PanneauxMontbeliarde68()
                Me.AddDocument(doc)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' Among the groups here, codes 1 to 11 are each used once.
                Return 4
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return ("[Modèle 68] Pancarte - Race Montbéliarde")
            End Get
        End Property
    End Class
End Namespace
