' Declares five form groups. Each one loads its forms from a named XML resource in the executing
' assembly and overrides the BaseGroupeBons hook TransformBonMoreSpecific to wrap each BonCommande
' in its own GaldeNia order type. The classes differ only in resource name and wrapper type.
Imports Lordaren.Facturation.Objets

Namespace Facturation.Objets.ModeleCommande.GaldeNia
    Public NotInheritable Class GrpBonAppuiTechOvinsGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            ' GetExecutingAssembly returns the assembly that holds this class, so the resource
            ' name must match an XML file embedded in that same assembly.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "AppuiTechOvinsGaldeNia.xml")
        End Sub

        ''' <summary>
        ''' Returns a new wrapper around the given bon. The four classes below repeat this pattern
        ''' with their own resource name and type.
        ''' </summary>
        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonAppuiTechOvinsGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonControleCroissanceOvinsGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "ControleCroissanceOvinsGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonControleCroissanceOvinsGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonControleLaitierAutresGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "ControleLaitierAutresGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonControleLaitierAutresGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonControleLaitierChevreGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "ControleLaitierChevreGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonControleLaitierChevreGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonIpgOvinsCaprinsGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "IpgOvinsCaprinsGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonIpgOvinsCaprinsGaldeNia(bon)
        End Function

    End Class
End Namespace
