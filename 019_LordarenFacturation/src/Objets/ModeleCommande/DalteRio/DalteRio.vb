' Declares one group class per DalteRio order form. Each class passes the executing assembly and
' its own XML file name to BaseGroupeBons, and turns a generic BonCommande into its specialised
' form in TransformBonMoreSpecific. Each XML name is paired with exactly one wrapper class, so a
' new form needs both a new XML name and a matching class here. Every class is sealed, holds no
' fields and does its work only through these two overrides.
Namespace Objets.ModeleCommande.DalteRio

    Public NotInheritable Class GrpBonAnalysesFourrage
        Inherits BaseGroupeBons

        Public Sub New()
            ' GetExecutingAssembly returns this library's assembly, not the caller's, so the XML
            ' name is always paired with the assembly that contains these classes.
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "AnalysesFourrage.xml")
        End Sub

        ''' <summary>
        ''' Passes the incoming BonCommande to the constructor of the specialised form, which is
        ''' what the group then hands out in place of the generic one.
        ''' </summary>
        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonAnalysesFourrage(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonAppuiTechOvins
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "AppuiTechOvins.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonAppuiTechOvins(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonAppuiTechPorcs
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "AppuiTechPorcs.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonAppuiTechPorcs(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonBouclesBovines
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "BouclesBovines.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonBouclesBovines(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonControleLaitier
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleLaitier.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonControleLaitier(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonControleMachineATraire
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "ControleMachineATraire.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonControleMachineATraire(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonEstElevage
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "EstElevage.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonEstElevage(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonEtatCivilBovin
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "EtatCivilBovin.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonEtatCivilBovin(bon)
        End Function

    End Class

    ''' <summary>
    ''' Uses its own XML file and wrapper, separate from GrpBonEtatCivilBovin, even though the two
    ''' names differ only by the Adn suffix.
    ''' </summary>
    Public NotInheritable Class GrpBonEtatCivilBovinAdn
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "EtatCivilBovinAdn.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonEtatCivilBovinAdn(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonMaterielOvinsCaprins
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "MaterielOvinsCaprins.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonMaterielOvinsCaprins(bon)
        End Function

    End Class

    ''' <summary>
    ''' This class and the next two are separate MaterielOvinsCaprins variants, each with its own
    ''' XML file and wrapper class; they share nothing in this file.
    ''' </summary>
    Public NotInheritable Class GrpBonMaterielOvinsCaprinsBarettesSouples
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "MaterielOvinsCaprinsBarettesSouples.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonMaterielOvinsCaprinsBarettesSouples(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonMaterielOvinsCaprinsNains
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "MaterielOvinsCaprinsNains.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonMaterielOvinsCaprinsNains(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonMaterielOvinsCaprinsTipTag
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "MaterielOvinsCaprinsTipTag.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            Return New BonMaterielOvinsCaprinsTipTag(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonMaterielPorcins
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "MaterielPorcins.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            ' The BonMaterielPorcins wrapper is what adds the PORT_PORCS toggling and the pig-site
            ' validation to orders from this group.
            Return New BonMaterielPorcins(bon)
        End Function

    End Class

    Public NotInheritable Class GrpBonPlanningPorcherie
        Inherits BaseGroupeBons

        Public Sub New()
            MyBase.New(System.Reflection.Assembly.GetExecutingAssembly(), "PlanningPorcherie.xml")
        End Sub

        Protected Overrides Function TransformBonMoreSpecific(bon As BonCommande) As BonCommande
            ' BonPlanningPorcherie makes no article adjustment, so orders from this group keep
            ' their articles exactly as entered.
            Return New BonPlanningPorcherie(bon)
        End Function

    End Class

End Namespace
