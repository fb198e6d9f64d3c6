' Receipt mailing bound to a Grp_Recu_AnalysesAdn group for one year; BaseRecu receives only
' invoices whose service category code is "ECBOV".
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    Public NotInheritable Class RecuAnalysesAdn
        Inherits BaseRecu

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        ''' <summary>
        ''' The year is used only to build the document group handed to BaseRecu.
        ''' </summary>
        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_AnalysesAdn(annee))
        End Sub

#Region " REDEFINITION "
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            ' Mismatched codes short-circuit to False, so BaseRecu's own rules never see them.
            If Not entity.Prestation.CodeCategorie = "ECBOV" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
