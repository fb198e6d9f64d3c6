Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from ControlePerfViandeFenbeLor.xml in this assembly is wrapped as a
    ''' BonControlePerfViandeFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonControlePerfViandeFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControlePerfViandeFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonControlePerfViandeFenbeLor(bon)
        End Function

    End Class
End Namespace
