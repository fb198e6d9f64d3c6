Imports Lordaren.Facturation.Objets

Namespace Facturation.Objets.ModeleCommande.GaldeNia
    ''' <summary>
    ''' Builds its forms from the embedded ApicultureGaldeNia.xml and wraps each one as a
    ''' BonApicultureGaldeNia.
    ''' </summary>
    Public NotInheritable Class GrpApicultureGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "ApicultureGaldeNia.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonApicultureGaldeNia(bon)
        End Function

    End Class
End Namespace
