Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from AppuiTechPorcsFenbeLor.xml in this assembly is wrapped as a
    ''' BonAppuiTechPorcsFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonAppuiTechPorcsFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "AppuiTechPorcsFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonAppuiTechPorcsFenbeLor(bon)
        End Function

    End Class
End Namespace
