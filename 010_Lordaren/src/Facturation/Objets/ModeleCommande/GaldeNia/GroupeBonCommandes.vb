' Groups of order forms for GaldeNia, one sealed class per form model, each built on
' BaseGroupeBons. Each constructor hands the base the executing assembly plus one XML file name.
' Each class overrides TransformBonMoreSpecific to turn a generic BonCommande into a dedicated
' subtype. The classes differ only in that file name and the subtype they build. Some groups build
' the same subtype, so the XML name is then the only thing that tells them apart.
Namespace Facturation.Objets.ModeleCommande.GaldeNia
	Public NotInheritable Class GrpBonIpgOvinsCaprinsGaldeNia2021 : Inherits Objets.ModeleCommande.BaseGroupeBons
#Region "Constructeurs"
		Public Sub New()
			' GetExecutingAssembly returns the assembly that holds this constructor, not the
			' caller's, so moving the class to another project changes which assembly the base
			' receives with the XML name.
			MyBase.New(System.Reflection.Assembly.GetExecutingAssembly, "IpgOvinsCaprinsGaldeNia2021.xml")
		End Sub
#End Region
#Region "Méthodes"
		''' <summary>
		''' This override is protected on a sealed class, so only BaseGroupeBons code or this class
		''' can reach it. It returns a new BonIpgOvinsCaprinsGaldeNia built from the given bon
		''' rather than the argument itself, so callers must work with the returned object.
		''' </summary>
		Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
			Return New BonIpgOvinsCaprinsGaldeNia(bon)
		End Function
#End Region
	End Class
	Public NotInheritable Class GrpBonIpgPorcinsGaldeNia : Inherits Objets.ModeleCommande.BaseGroupeBons
#Region "Constructeurs"
		Public Sub New()
			MyBase.New(System.Reflection.Assembly.GetExecutingAssembly, "IpgPorcinsGaldeNia.xml")
		End Sub
#End Region
#Region "Méthodes"
		Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
			Return New BonIpgPorcinsGaldeNia(bon)
		End Function
#End Region
	End Class
	''' <summary>
	''' This 2021 pig group loads its own template but builds the same BonIpgPorcinsGaldeNia as the
	''' older group, so changes to that type affect both.
	''' </summary>
	Public NotInheritable Class GrpBonIpgPorcinsGaldeNia2021 : Inherits Objets.ModeleCommande.BaseGroupeBons
#Region "Constructeurs"
		Public Sub New()
			MyBase.New(System.Reflection.Assembly.GetExecutingAssembly, "IpgPorcinsGaldeNia2021.xml")
		End Sub
#End Region
#Region "Méthodes"
		Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
			Return New BonIpgPorcinsGaldeNia(bon)
		End Function
#End Region
	End Class
	Public NotInheritable Class GrpBonIpgSangliersGaldeNia : Inherits Objets.ModeleCommande.BaseGroupeBons
#Region "Constructeurs"
		Public Sub New()
			MyBase.New(System.Reflection.Assembly.GetExecutingAssembly, "IpgSangliersGaldeNia.xml")
		End Sub
#End Region
#Region "Méthodes"
		''' <summary>
		''' This is the older wild boar group; the 2021 group below returns the same type from this
		''' override.
		''' </summary>
		Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
			Return New BonIpgSangliersGaldeNia(bon)
		End Function
#End Region
	End Class
	''' <summary>
	''' Both wild boar groups likewise build BonIpgSangliersGaldeNia; only the template differs.
	''' </summary>
	Public NotInheritable Class GrpBonIpgSangliersGaldeNia2021 : Inherits Objets.ModeleCommande.BaseGroupeBons
#Region "Constructeurs"
		Public Sub New()
			MyBase.New(System.Reflection.Assembly.GetExecutingAssembly, "IpgSangliersGaldeNia2021.xml")
		End Sub
#End Region
#Region "Méthodes"
		Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
			Return New BonIpgSangliersGaldeNia(bon)
		End Function
#End Region
	End Class
	Public NotInheritable Class GrpBonPlanningPorcherieGaldeNia : Inherits Objets.ModeleCommande.BaseGroupeBons
#Region "Constructeurs"
		Public Sub New()
			MyBase.New(System.Reflection.Assembly.GetExecutingAssembly, "PlanningPorcherieGaldeNia.xml")
		End Sub
#End Region
#Region "Méthodes"
		Protected Overrides Function TransformBonMoreSpecific(ByVal bon As BonCommande) As BonCommande
			' Same pattern as the IPG groups: the incoming bon is passed to the specific
			' constructor, and the new object is returned in its place.
			Return New BonPlanningPorcherieGaldeNia(bon)
		End Function
#End Region
	End Class

End Namespace
