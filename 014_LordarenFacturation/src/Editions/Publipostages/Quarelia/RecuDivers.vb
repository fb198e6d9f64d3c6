' Receipt mailing for a year over a Grp_Recu_Divers group that accepts only invoices filed under
' service category code "DIVER".
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    Public NotInheritable Class RecuDivers
        Inherits BaseRecu

        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        ''' <summary>
        ''' The year flows only into the document group given to BaseRecu.
        ''' </summary>
        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_Divers(annee))
        End Sub

#Region " REDEFINITION "
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            ' The category match is required before the base check; it does not replace that
            ' check.
            If Not entity.Prestation.CodeCategorie = "DIVER" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
