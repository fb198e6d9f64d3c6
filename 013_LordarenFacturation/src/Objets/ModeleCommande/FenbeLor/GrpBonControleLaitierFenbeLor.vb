Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from ControleLaitierFenbeLor.xml in this assembly is wrapped as a
    ''' BonControleLaitierFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonControleLaitierFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleLaitierFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonControleLaitierFenbeLor(bon)
        End Function

    End Class
End Namespace
