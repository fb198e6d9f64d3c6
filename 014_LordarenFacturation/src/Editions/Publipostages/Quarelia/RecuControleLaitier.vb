' Receipt mailing for a given year over a Grp_Recu_ControleLaitier group; only invoices with
' service category code "CLAIT" are eligible, and they must also pass BaseRecu's own check.
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    Public NotInheritable Class RecuControleLaitier
        Inherits BaseRecu

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_ControleLaitier(annee))
        End Sub

#Region " REDEFINITION "
        ''' <summary>
        ''' The category test runs first, so the base validation is reached only for "CLAIT"
        ''' invoices, and its result is returned unchanged.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            If Not entity.Prestation.CodeCategorie = "CLAIT" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
