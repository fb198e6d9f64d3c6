' Year-bound receipt mailing over a Grp_Recu_OvinCaprin group that admits invoices whose service
' category code is "IPGOC".
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    Public NotInheritable Class RecuOvinCaprin
        Inherits BaseRecu

        ''' <summary>
        ''' Marked Obsolete; it builds the receipt with a fixed Annee(1950).
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_OvinCaprin(annee))
        End Sub

#Region " REDEFINITION "
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            ' Unlike RecuBovin, only this single code qualifies; other codes return False before
            ' BaseRecu is asked.
            If Not entity.Prestation.CodeCategorie = "IPGOC" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
