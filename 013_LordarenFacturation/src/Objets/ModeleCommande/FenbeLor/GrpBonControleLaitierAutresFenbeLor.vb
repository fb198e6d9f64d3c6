Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from ControleLaitierAutresFenbeLor.xml in this assembly is wrapped as a
    ''' BonControleLaitierAutresFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonControleLaitierAutresFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleLaitierAutresFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonControleLaitierAutresFenbeLor(bon)
        End Function

    End Class
End Namespace
