Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from ApicultureFenbeLor.xml in this assembly is wrapped as a
    ''' BonApicultureFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpApicultureFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ApicultureFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonApicultureFenbeLor(bon)
        End Function

    End Class
End Namespace
