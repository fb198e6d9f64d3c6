' Model 67 group that registers twenty placard documents in three sets: four calf placards, eleven
' presentation placards and five milk performance placards. The two non-breed documents seen here
' decline an animal when its breed code is in their list or its category differs from theirs. They
' write nothing more for such an animal, so a run through the group can leave the animal to the
' documents named after its breed code. Model code 1 and the title identify the group.
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Editions.Documents.ManifElevage
Imports Lordaren.Elevage.Objets.ManifElevage

Namespace Editions.GroupeDocuments.ManifElevage
    Friend NotInheritable Class Grp_PanneauxRaciaux67
        Inherits GrpBaseManifElevageBovin

        Public Sub New()
            '' Différentes pancartes de veaux
            '' ------------------------------------------------------------------
            Using doc As New Doc_ManifElevage_Panneau_TR_Veau()
                ' TR_Veau declines codes 34, 46 and 66 and any category other than VX; those three
                ' numbers are the ones in the names of the calf documents registered next.
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_34_Veau()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_46_Veau()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_66_Veau()
                Me.AddDocument(doc)
            End Using

            '' Différentes pancartes de broutards présentés
            '' ------------------------------------------------------------------
            Using doc As New Doc_ManifElevage_Panneau_TR_Presentation()
                ' TR_Presentation declines codes 14, 21, 23, 34, 35, 41, 46, 57 and 66 and any
                ' category other than BP; these are the numbers in the names of the presentation
                ' documents that follow.
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_14_Presentation()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_21_Presentation()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_23_Presentation()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_34_Presentation()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_35_Presentation()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_41_Presentation()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_46_Presentation()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_57_Presentation()
                Me.AddDocument(doc)
            End Using

            ' A second document carries 57, and TR_Presentation declines that code whichever of
            ' the two would apply.
            Using doc As New Doc_ManifElevage_Panneau_57_Presentation_AvecNumCatalogue()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_66_Presentation()
                Me.AddDocument(doc)
            End Using

            '' Différentes pancartes de perf. de lait
            '' ------------------------------------------------------------------
            Using doc As New Doc_ManifElevage_Panneau_TR_PerfLait()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_35_PerfLait()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_46_PerfLait()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_57_PerfLait()
                Me.AddDocument(doc)
            End Using

            Using doc As New Doc_ManifElevage_Panneau_66_PerfLait()
                Me.AddDocument(doc)
            End Using
        End Sub

        Public Overrides ReadOnly Property CodeModele() As Integer
            Get
                ' Among the groups here, codes 1 to 11 are each used once; this group holds 1.
                Return 1
            End Get
        End Property

        Public Overrides ReadOnly Property Titre() As String
            Get
                Return ("[Modèle 67] Panneaux variables en fonction de la race")
            End Get
        End Property
    End Class
End Namespace
