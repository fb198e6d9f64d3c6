' Year-specific receipt mailing that feeds a Grp_Recu_ControleCroissanceOvins group into BaseRecu
' and filters invoices down to category code "CCOVI".
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    Public NotInheritable Class RecuControleCroissanceOvins
        Inherits BaseRecu

        ''' <summary>
        ''' The parameterless form sits behind Obsolete and builds the receipt for Annee(1950).
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_ControleCroissanceOvins(annee))
        End Sub

#Region " REDEFINITION "
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            ' A null invoice raises ArgumentNullException rather than being skipped quietly the
            ' way a wrong category is.
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            If Not entity.Prestation.CodeCategorie = "CCOVI" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
