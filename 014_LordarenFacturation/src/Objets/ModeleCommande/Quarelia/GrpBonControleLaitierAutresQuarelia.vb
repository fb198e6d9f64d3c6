' Builds a group of order forms for milk-recording (other) orders. The base class receives this
' assembly and the ControleLaitierAutresQuarelia.xml name. Each BonCommande it handles is turned
' into a BonControleLaitierAutresQuarelia.
Imports Lordaren.Elevage.Quarelia
Imports Lordaren.Facturation.Objets.ModeleCommande
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonControleLaitierAutresQuarelia
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleLaitierAutresQuarelia.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            ' Returns a new object on every call, built from the one given. Nothing is checked
            ' here.
            Return New BonControleLaitierAutresQuarelia(bon)
        End Function

#End Region

    End Class

End Namespace
