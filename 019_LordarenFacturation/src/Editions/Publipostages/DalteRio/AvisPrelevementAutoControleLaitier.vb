' Mailing of automatic direct-debit notices that keeps only invoices in the "CLAIT" category. The
' constructor hands the base the matching GrpAvisPrelevementAuto_ControleLaitier group for the
' year. CheckElementValidity rejects other categories before deferring to the base.
Imports Lordaren.Facturation.Editions.GroupeDocuments
Imports Lordaren.Facturation.Editions.GroupeDocuments.DalteRio
Imports GallaTor.Objets.References

Namespace Editions.Publipostages.DalteRio
    Public NotInheritable Class AvisPrelevementAutoControleLaitier
        Inherits BaseAvisPrelevementAuto


        ''' <summary>
        ''' The parameterless constructor delegates with a fixed Annee(1950).
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> _
        Public Sub New()
            Me.New(New GallaTor.Objets.References.Annee(1950))
        End Sub

        Public Sub New(ByVal annee As GallaTor.Objets.References.Annee)
            MyBase.New(New GrpAvisPrelevementAuto_ControleLaitier(annee))
        End Sub

        Protected Overrides Function CheckElementValidity( _
            ByVal entity As Objets.Facture _
            ) As Boolean

            If entity Is Nothing Then
                Throw New ArgumentNullException("entity")
            End If

            ' A Nothing CodeCategorie compares as an empty string in VB and gives False. A Nothing
            ' Prestation throws on member access.
            If Not (entity.Prestation.CodeCategorie = "CLAIT") Then
                Return False
            End If

            ' Invoices in the category still have to pass the base checks.
            Return (MyBase.CheckElementValidity(entity))
        End Function

    End Class
End Namespace
