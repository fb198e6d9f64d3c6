' Builds a group of bovine IPG order forms. It pairs IpgBovins.xml with this assembly and rebuilds
' each BonCommande handed back by the base as a BonIpgBovins.
Imports Lordaren.Elevage.Quarelia
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonIpgBovins
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "IpgBovins.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            ' A new object is built on every call, and bon is not checked.
            Return New BonIpgBovins(bon)
        End Function

#End Region

    End Class

End Namespace
