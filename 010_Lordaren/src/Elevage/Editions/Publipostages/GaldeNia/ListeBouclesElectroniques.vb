' Mail-merge over BilanBoucBovinElec entities for the ordered electronic ear-tag list. It wraps a
' single GrpListeBouclesElectroniques for the chosen year, opens the external application for each
' element and forbids choosing documents. Elements come only one at a time through
' IEditionPonctuelle, because loading an entity from edit history throws.
Imports Lordaren.Elevage.Objets.Suivis
Imports GallaTor.Objets.Editions
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Editions.Documents.Belterex
Imports GallaTor.Extensions
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Vaches
Imports GallaTor.Office.Interop
Imports GallaTor.UI.Core
Imports GallaTor.Objets.References
Imports Lordaren.Elevage.Objets.Qualitrace.GaldeNia
Imports Lordaren.Elevage.Editions.GroupeDocuments.GaldeNia
Imports Lordaren.Elevage.Objets.Qualitrace
Imports Lordaren.Elevage.Editions.GroupeDocuments
Imports Lordaren.Elevage.Editions.Documents.GaldeNia
Imports Lordaren.Elevage.Objets.Statistiques

Namespace Elevage.Editions.Publipostages.GaldeNia
#Region "Liste des boucles électroniques"

	Public NotInheritable Class ListeBouclesElectroniques
		Inherits ElevageBaseMonoGroupPublipostage(Of BilanBoucBovinElec)
		Implements IEditionPonctuelle(Of BilanBoucBovinElec)

		<Obsolete("Cette surcharge de Sub New() ne doit pas être utilisée directement.")>
		Public Sub New()
			' The parameterless constructor only chains to the year constructor, using a fixed
			' year of 1950.
			Me.New(New Annee(1950))
		End Sub

		Public Sub New(an As Annee)
			MyBase.New(New GrpListeBouclesElectroniques(an))
		End Sub

		Protected Overrides ReadOnly Property OpenExternalApplicationOnEachElement As Boolean
			Get
				Return True
			End Get
		End Property

		Protected Overrides ReadOnly Property AllowChooseDocuments As Boolean
			Get
				Return False
			End Get
		End Property

		''' <summary>
		''' Re-editing from history has no entity source here, so every call ends in
		''' NotSupportedException.
		''' </summary>
		Protected Overrides Function LoadEntity(edit As IEditHisto) As BilanBoucBovinElec
			Throw New NotSupportedException("La fonction LoadEntity(edit As IEditHisto) n'est pas supportée par le publipostage <ListeBouclesElectroniques>.")
		End Function

		''' <summary>
		''' Both interface methods hand the entity straight to the base class's internal add and
		''' remove.
		''' </summary>
		Public Sub AjouterElement(entity As BilanBoucBovinElec) Implements IEditionPonctuelle(Of BilanBoucBovinElec).AjouterElement
			Me.InternalAjouterElement(entity)
		End Sub

		Public Sub SupprimerElement(entity As BilanBoucBovinElec) Implements IEditionPonctuelle(Of BilanBoucBovinElec).SupprimerElement
			Me.InternalSupprimerElement(entity)
		End Sub
	End Class

#End Region

#Region "Liste des taureaux à analyser en ADN"
#End Region

#Region "Adhésion au prélèvement automatique"

#End Region

End Namespace
