' Declares one part of a settings form built on the toolkit's base form: the grid columns it
' exposes with events, collections of tariffs, references and categories, one ModeMajObjet per
' entity kind, and per-row fields for the category and reference currently being drawn. Dispose
' releases the designer's component container before handing off to the base form.
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Objets.Core
Imports Lordaren.Facturation.Winforms.Krypton.Forms.Etats
Imports GallaTor.Objets.Core
Imports Lordaren.Facturation.Core
Imports Lordaren.Facturation.Core.Factory

Namespace Forms.Parametres

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    <System.CodeDom.Compiler.GeneratedCode("WinformsDesigner", "1.0.0.0")> _
    Partial Public NotInheritable Class ParamTarif
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm

        'Requise par le Concepteur Windows Form
        Private components As System.ComponentModel.IContainer

        Friend WithEvents colIDReference As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents colLibReference As System.Windows.Forms.DataGridViewTextBoxColumn
        Friend WithEvents colEstCVO As ComponentFactory.Krypton.Toolkit.KryptonDataGridViewTextBoxColumn
        Friend WithEvents colCodeExterne As DataGridViewTextBoxColumn
        Friend WithEvents colEstArticleCotisation As DataGridViewCheckBoxColumn
        Friend WithEvents colOffreServiceIntitule As DataGridViewTextBoxColumn
        Friend WithEvents colReferenceFournisseur As DataGridViewTextBoxColumn

        ''' <summary>
        ''' Tariffs, references and categories are each held in their own typed collection.
        ''' </summary>
        Private _Tarifs As TarifArticleCollection
        Private _References As ReferenceArticleCollection
        Private _Categories As CategorieArticleCollection

        ''' <summary>
        ''' Each entity kind gets its own mode, so editing a category does not change the mode held
        ''' for references or tariffs.
        ''' </summary>
        Private _Categorie_Mode As ModeMajObjet
        Private _Reference_Mode As ModeMajObjet
        Private _Tarif_Mode As ModeMajObjet

        Private _LastModifiedTarif As TarifArticle
        Private _FormLoaded As Boolean
        ''' <summary>
        ''' The category and the reference each keep separate Active and IsUsed flags.
        ''' </summary>
        Private _CurrentDrawingCategorie As CategorieArticle
        Private _CurrentDrawingCategorieActive As Boolean
        Private _CurrentDrawingCategorieIsUsed As Boolean
        Private _CurrentDrawingReference As ReferenceArticle
        Private _CurrentDrawingReferenceActive As Boolean
        Private _CurrentDrawingReferenceIsUsed As Boolean

        'Form remplace la méthode Dispose pour nettoyer la liste des composants.
        <System.Diagnostics.DebuggerNonUserCode()> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' When disposing is False, managed objects are left alone, and components stays
            ' Nothing if the designer never created it.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            ' The base form is disposed on both paths.
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
