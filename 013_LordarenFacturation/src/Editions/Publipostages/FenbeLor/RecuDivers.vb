' Narrows the BaseRecu receipt edition to one prestation category for a given year, using a
' Grp_Recu_Divers group. The parameterless constructor only chains to the year-taking one with
' Annee(1950).
Option Explicit On
Option Infer Off
Option Strict On

Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor

Namespace Editions.Publipostages.FenbeLor

    Public NotInheritable Class RecuDivers
        Inherits BaseRecu

#Region " Surcharges "
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub
#End Region
#Region " Constructeur "
        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(New Grp_Recu_Divers(annee))
        End Sub
#End Region

#Region " Règles de gestion "
        Protected Overrides Function CheckElementValidity(entity As Objets.Facture) As Boolean
            If entity Is Nothing Then
                Throw New ArgumentNullException("entity")
            End If

            ' Only the exact category code "DIVER" passes; any other invoice returns False before
            ' the base checks run.
            If entity.Prestation.CodeCategorie <> "DIVER" Then Return False

            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class

End Namespace
