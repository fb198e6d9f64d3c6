' Defines the direct-debit notice group for sheep growth monitoring. Grp_BaseAvisPrelevementAuto
' supplies its documents, years and organisme, and this class sets only its model code and title.
Imports GallaTor.Objets.References


Namespace Editions.GroupeDocuments.FenbeLor
    Friend NotInheritable Class Grp_AvisPrelevementAuto_ControleCroissanceOvins : Inherits Grp_BaseAvisPrelevementAuto

        Public Sub New(annee As Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 41106
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Avis de prélèvement - Contrôle de croissance Ovins"
            End Get
        End Property
    End Class
End Namespace
