' Sets up the GDS bovine fee mailing. The constructor fixes the organisme, the year range, the
' "BO" code, the "COBG" product code and a final identifier. Only the cheque-return letter is
' overridden, so every other letter comes from PublipostageBonCotisation's own behaviour.
Imports Lordaren.Elevage
Imports Lordaren.Facturation.Editions.Publipostages
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCotisation.Quarelia
    Public NotInheritable Class BonCotisationBovineGdsQuarelia
        Inherits PublipostageBonCotisation

#Region "Constructor"

        Public Sub New()
            ' Issued under QuareliaGlobals.GdsQuarelia rather than ServiceElevageQuarelia, for 2015 to
            ' 2099.
            MyBase.New(Organisme.GetOrganisme(QuareliaGlobals.GdsQuarelia), New GallaTor.Objets.References.Annee(2015), New GallaTor.Objets.References.Annee(2099), "BO", "COBG", "GDSAL_COT_BOV")
        End Sub

#End Region

#Region "Overriden"

        ''' <summary>
        ''' The invoice is never read, so every invoice in this mailing gets the same GDS
        ''' cheque-return letter type.
        ''' </summary>
        Protected Overrides Function LoadRenvoiCheque(ByVal fact As Objets.Facture) As System.Type
            Return GetType(Editions.Publipostages.GdsQuarelia.LettreRenvoiChequeGdsQuarelia)
        End Function

#End Region

    End Class

End Namespace
