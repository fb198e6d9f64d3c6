Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from AppuiTechOvinsFenbeLor.xml in this assembly is wrapped as a
    ''' BonAppuiTechOvinsFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonAppuiTechOvinsFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "AppuiTechOvinsFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonAppuiTechOvinsFenbeLor(bon)
        End Function

    End Class
End Namespace
