' Receipt mailing for one year using a Grp_Recu_ControlePerfViande group, restricted to invoices
' whose service category code is "CPBV".
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    Public NotInheritable Class RecuControlePerfViande
        Inherits BaseRecu

        ''' <summary>
        ''' Obsolete warns on direct use; the constructor delegates with a fixed Annee(1950).
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_ControlePerfViande(annee))
        End Sub

#Region " REDEFINITION "
        ''' <summary>
        ''' Throws on null, rejects other categories, then defers to BaseRecu for the rest.
        ''' </summary>
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            If Not entity.Prestation.CodeCategorie = "CPBV" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
