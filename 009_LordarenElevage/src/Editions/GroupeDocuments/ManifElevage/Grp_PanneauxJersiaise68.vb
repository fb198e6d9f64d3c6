' Document group holding the old model 68 Jersiaise placard document, under model code 3. Its
' title tells users not to use it any more.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.Documents.ManifElevage
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.GroupeDocuments.ManifElevage
    Friend NotInheritable Class Grp_PanneauxJersiaise68
        Inherits GrpBaseManifElevageBovin

        Public Sub New()
            Using doc As New Doc_ManifElevage_PanneauxJersiaise68()
                Me.AddDocument(doc)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' Among the groups here, codes 1 to 11 are each used once.
                Return 3
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return ("[Vieux modèle 68] Pancarte - Race Jersiaise (Ne plus utiliser)")
            End Get
        End Property
    End Class
End Namespace
