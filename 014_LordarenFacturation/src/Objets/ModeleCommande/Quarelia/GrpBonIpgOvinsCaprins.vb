' Builds a group of sheep and goat IPG order forms. It pairs IpgOvinsCaprins.xml with this
' assembly and rebuilds each BonCommande as a BonIpgOvinsCaprins.
Imports Lordaren.Elevage.Quarelia
Imports Lordaren.InterServices.Objets

Namespace Objets.ModeleCommande.Quarelia
    Public NotInheritable Class GrpBonIpgOvinsCaprins
        Inherits BaseGroupeBons

#Region "Constructor"

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "IpgOvinsCaprins.xml")
        End Sub

#End Region

#Region "Overriden"

        Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
            ' Each call returns a fresh object. The argument is passed through unchecked.
            Return New BonIpgOvinsCaprins(bon)
        End Function

#End Region

    End Class

End Namespace
