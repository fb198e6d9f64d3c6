' Defines the direct-debit notice group for beef performance recording.
' Grp_BaseAvisPrelevementAuto provides its documents and settings, and this class sets only a
' model code and title.
Imports GallaTor.Objets.References


Namespace Editions.GroupeDocuments.FenbeLor
    Friend NotInheritable Class Grp_AvisPrelevementAuto_ControlePerfViande : Inherits Grp_BaseAvisPrelevementAuto

        Public Sub New(annee As Annee)
            MyBase.New(annee)
        End Sub

        Public Overrides ReadOnly Property CodeModele As Integer
            Get
                Return 45102
            End Get
        End Property

        Public Overrides ReadOnly Property Titre As String
            Get
                Return "Avis de prélèvement - Contrôle Perf. Viande"
            End Get
        End Property
    End Class
End Namespace
