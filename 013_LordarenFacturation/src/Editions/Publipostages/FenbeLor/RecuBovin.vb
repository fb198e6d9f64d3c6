' Narrows the BaseRecu receipt edition for a given year, using a Grp_Recu_Bovin group. Unlike the
' single-code receipts, it accepts two prestation categories. The parameterless constructor chains
' with Annee(1950).
Option Explicit On
Option Infer Off
Option Strict On

Imports Lordaren.Facturation.Editions.GroupeDocuments.FenbeLor

Namespace Editions.Publipostages.FenbeLor

    Public NotInheritable Class RecuBovin
        Inherits BaseRecu

#Region " Surcharges "
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub
#End Region
#Region " Constructeur "
        Public Sub New(annee As GallaTor.Objets.References.Annee)
            MyBase.New(New Grp_Recu_Bovin(annee))
        End Sub
#End Region

#Region " Règles de gestion "
        Protected Overrides Function CheckElementValidity(entity As Objets.Facture) As Boolean
            If entity Is Nothing Then
                Throw New ArgumentNullException("entity")
            End If

            ' An invoice is rejected only when its code is neither "BOVIN" nor "IPGBO". For
            ' example, "IPGBO" makes the second comparison False, so the invoice continues to the
            ' base check.
            If entity.Prestation.CodeCategorie <> "BOVIN" And entity.Prestation.CodeCategorie <> "IPGBO" Then Return False

            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class

End Namespace
