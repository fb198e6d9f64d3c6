Imports Lordaren.Facturation.Objets

Namespace Facturation.Objets.ModeleCommande.GaldeNia
    ''' <summary>
    ''' Builds fodder-analysis forms from the embedded AnalysesFourrageGaldeNia.xml and wraps them as
    ''' BonAnalysesFourrageGaldeNia.
    ''' </summary>
    Public NotInheritable Class GrpBonAnalysesFourrageGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "AnalysesFourrageGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonAnalysesFourrageGaldeNia(bon)
        End Function

    End Class
End Namespace
