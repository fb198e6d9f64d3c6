' Builds a group of meat-performance check order forms. It pairs ControlePerfViande.xml with this
' assembly and rebuilds each BonCommande as a BonControlePerfViande.
Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonControlePerfViande
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControlePerfViande.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            ' Returns a fresh object on each call. The argument is passed on as is.
            Return New BonControlePerfViande(bon)
        End Function

#End Region

    End Class


End Namespace
