Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Facturation.Winforms.Krypton.Forms.CompteTiers
Imports Lordaren.Facturation.Winforms.Krypton.Forms.EditerFacture
Imports ComponentFactory.Krypton.Toolkit
Imports Ch = Lordaren.Facturation.Objets

Imports Lordaren.Facturation.Objets

Namespace Facturation.Winforms.Krypton.Forms.GestionCotisation
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("WinformsGenerator", "1.0.0.0")>
Partial Public NotInheritable Class MajCotisation
    Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
    Implements IMajCotisationForm

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TabPage40 As TabPage

#Region "Attributs"

    ''' <summary>
    ''' ReadOnly allows this field to be assigned only in a constructor, so the form keeps the same
    ''' Cotisation instance for its whole lifetime. ReadOnly fixes the reference, not the object:
    ''' that Cotisation's own properties can still change.
    ''' </summary>
    Private ReadOnly _Cotisation As Lordaren.Facturation.Objets.Cotisation

    ''' <summary>
    ''' Unlike _Cotisation, this field can be reassigned at any time. Assigning it does not, by
    ''' itself, change what dBindArticle shows; the binding source keeps whatever data source it was
    ''' last given.
    ''' </summary>
    Private _Article As Lordaren.Facturation.Objets.CotisationArticle

    ''' <summary>
    ''' ReadOnly, so the worker is fixed once the constructor has run. Its type name starts at
    ''' Facturation and resolves through the enclosing Lordaren namespace, just like
    ''' ctlDetailVolaille's type.
    ''' </summary>
    Private ReadOnly _FactureUIWorker As Facturation.UIWorkers.IEditionFactureUIWorker

    Private _ModeSpecial As Boolean

    ''' <summary>
    ''' Représente un identifiant pour le verrouillage du dataState de Cotisation.
    ''' </summary>
    Private _CotisationDataStateLockKey As Guid

#End Region

#Region "Evènements"

    ''' <summary>
    ''' The Ch alias and the plain Imports at the top both point to Lordaren.Facturation.Objets, so
    ''' Ch.CotisationUpdatedEventArgs is the same type as CotisationUpdatedEventArgs. The event
    ''' implements IMajCotisationForm.CotisationUpdated, so any change to its delegate type must
    ''' also be made in the interface. In Visual Basic, RaiseEvent does nothing when no handler is
    ''' attached.
    ''' </summary>
    Public Event CotisationUpdated As EventHandler(Of Ch.CotisationUpdatedEventArgs) _
        Implements IMajCotisationForm.CotisationUpdated


#End Region

#Region "Proprietes"

#Region "Implémente"

    Private _Publipostage As GallaTor.Objets.Editions.IBasePublipostage

#End Region

#Region "Modules complémentaires Notifications électroniques"

#Region "Abonnement aux notifications électroniques"
    ''' <summary>
    ''' This flag is kept beside _AbosNotifElec rather than worked out from it, so a collection that
    ''' has been loaded but is empty or Nothing can still be marked as loaded. Whenever
    ''' _AbosNotifElec is replaced or cleared, set this flag in the same step so the two stay in
    ''' agreement.
    ''' </summary>
    Private _LoadedAbosNotifElec As Boolean
    Private _AbosNotifElec As AboNotifElecCollection

#End Region

#Region "Contrats de services CPB"
    ''' <summary>
    ''' This flag follows the same rule as _LoadedAbosNotifElec: it is paired with _ContratsCpb, and
    ''' the two must be updated together. A new form starts with the flag False and the collection
    ''' Nothing.
    ''' </summary>
    Private _LoadedContratCpb As Boolean

    Private _ContratsCpb As ContratCpbCollection


#End Region

#End Region

#End Region

End Class
End Namespace
