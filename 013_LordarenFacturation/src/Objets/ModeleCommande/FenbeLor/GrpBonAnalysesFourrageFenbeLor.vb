Namespace Objets.ModeleCommande.FenbeLor
    ''' <summary>
    ''' Every form read from AnalysesFourrageFenbeLor.xml in this assembly is wrapped as a
    ''' BonAnalysesFourrageFenbeLor.
    ''' </summary>
    Public NotInheritable Class GrpBonAnalysesFourrageFenbeLor
        Inherits BaseGroupeBons


        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "AnalysesFourrageFenbeLor.xml")
        End Sub


        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            Return New BonAnalysesFourrageFenbeLor(bon)
        End Function

    End Class
End Namespace
