Imports Lordaren.Facturation.Objets

Namespace Facturation.Objets.ModeleCommande.GaldeNia
    ''' <summary>
    ''' Each group here pairs one embedded layout in this assembly with the form class its orders
    ''' are wrapped in. The file name must match that resource.
    ''' </summary>
    Public NotInheritable Class GrpBonConseilViandeBovineGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            ' GetExecutingAssembly is evaluated here, in this class's own code, so it names the
            ' assembly that compiles this file even though the base class receives it; moving the
            ' class to another project changes which assembly the layout is looked up in.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "ConseilViandeBovineGaldeNia.xml")
        End Sub

        ''' <summary>
        ''' The override returns a new BonConseilViandeBovineGaldeNia built from the given order,
        ''' typed as BonCommande so callers of this hook need not know the concrete form class.
        ''' </summary>
        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonConseilViandeBovineGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonControleLaitierGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            ' Same pattern as the previous group: only the layout name and the wrapper type change
            ' from one class to the next.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "ControleLaitierGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            ' Each call builds a fresh wrapper around the incoming order; no field keeps anything
            ' between calls.
            Return New BonControleLaitierGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonControleMachineATraireGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            ' The layout name is a string literal, so a renamed or missing resource is not caught
            ' at compile time and shows up only when the base class looks it up.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "ControleMachineATraireGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            ' This group keeps no state, so the wrapper depends only on the order passed in.
            Return New BonControleMachineATraireGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonControlePerfViandeGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            ' The resource is looked up in the same assembly as every other group in this file, so
            ' all these layouts must be embedded in it.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "ControlePerfViandeGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            ' The wrapper class changes here while the construction pattern stays the same as in
            ' the other groups.
            Return New BonControlePerfViandeGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonEtatCivilBovinAdnGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            ' This earlier layout and the 2021 one below are separate resources, so each must be
            ' embedded under its exact name.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "EtatCivilBovinAdnGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonEtatCivilBovinAdnGaldeNia(bon)
        End Function

    End Class

    ''' <summary>
    ''' Uses the 2021 layout but the same BonEtatCivilBovinAdnGaldeNia rules as the group above. A
    ''' change to that class affects both years.
    ''' </summary>
    Public NotInheritable Class GrpBonEtatCivilBovinAdnGaldeNia2021
        Inherits BaseGroupeBons

        ''' <summary>
        ''' The 2021 suffix is part of the resource name, so this layout must be embedded under that
        ''' exact name alongside the earlier one.
        ''' </summary>
        Public Sub New()
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "EtatCivilBovinAdnGaldeNia2021.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonEtatCivilBovinAdnGaldeNia(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonIpgBovinsGaldeNia
        Inherits BaseGroupeBons

        Public Sub New()
            ' A typo in this literal is not caught by the compiler; it surfaces only when the base
            ' class loads the layout.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "IpgBovinsGaldeNia.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonIpgBovinsGaldeNia(bon)
        End Function

    End Class

    ''' <summary>
    ''' Uses the 2021 layout with the same BonIpgBovinsGaldeNia rules as the earlier group, so both
    ''' years share one behaviour.
    ''' </summary>
    Public NotInheritable Class GrpBonIpgBovinsGaldeNia2021
        Inherits BaseGroupeBons

        Public Sub New()
            ' This uses the same assembly as the earlier IPG group, so both IPG layout files must
            ' be embedded in it under distinct names.
            MyBase.New(Reflection.Assembly.GetExecutingAssembly(), "IpgBovinsGaldeNia2021.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonIpgBovinsGaldeNia(bon)
        End Function

    End Class
End Namespace
