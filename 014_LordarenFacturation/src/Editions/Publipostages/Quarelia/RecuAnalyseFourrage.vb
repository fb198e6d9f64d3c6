' Receipt mailing for a given year that hands a Grp_Recu_AnalyseFourrage group to BaseRecu and
' admits only invoices whose service category code is "ANFOU".
Imports GallaTor.Objets.References
Imports Lordaren.Facturation.Objets
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.GroupeDocuments.Quarelia

Namespace Editions.Publipostages.Quarelia

    Public NotInheritable Class RecuAnalyseFourrage
        Inherits BaseRecu

        ''' <summary>
        ''' Marked Obsolete so that direct calls warn at compile time; it chains to the year
        ''' constructor with a fixed Annee(1950).
        ''' </summary>
        <Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")> Public Sub New()
            Me.New(New Annee(1950))
        End Sub

        Public Sub New(ByVal annee As Annee)
            MyBase.New(New Grp_Recu_AnalyseFourrage(annee))
        End Sub

#Region " REDEFINITION "
        Protected Overrides Function CheckElementValidity(ByVal entity As Facture) As Boolean
            If entity Is Nothing Then Throw New ArgumentNullException("entity")
            ' Invoices of any other category return False before the base check runs.
            If Not entity.Prestation.CodeCategorie = "ANFOU" Then Return False
            Return MyBase.CheckElementValidity(entity)
        End Function
#End Region

    End Class
End Namespace
