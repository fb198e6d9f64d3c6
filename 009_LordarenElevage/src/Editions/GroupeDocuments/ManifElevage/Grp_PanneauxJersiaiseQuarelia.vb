Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.Documents.ManifElevage
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.GroupeDocuments.ManifElevage
    ''' <summary>
    ''' Group for the Quarelia Jersiaise placard, made of one sheet. Its title carries "[Quarelia]", not
    ''' "[Modèle 68]".
    ''' </summary>
    Friend NotInheritable Class Grp_PanneauxJersiaiseQuarelia
        Inherits GrpBaseManifElevageBovin

        Public Sub New()
            Using doc As New Doc_ManifElevage_PanneauxJersiaiseQuarelia()
                Me.AddDocument(doc)
            End Using
        End Sub

        ''' <summary>
        ''' Model code 11, the highest in use. Codes 1 to 11 are each taken once.
        ''' </summary>
        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                Return 11
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return ("[Quarelia] Pancarte - Race Jersiaise")
            End Get
        End Property
    End Class
End Namespace
