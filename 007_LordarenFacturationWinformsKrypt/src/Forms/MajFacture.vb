' Declares a sealed form class, derived from the Krypton BaseForm and implementing
' IMajFactureForm, that holds seven grid text columns, a fixed UI worker, a publipostage object
' and an update event exposed through that interface.
Imports Lordaren.Facturation.Interactions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.UIWorkers

Namespace Forms

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public NotInheritable Class MajFacture
        Inherits GallaTor.Winforms.Krypton.Forms.BaseForm
        Implements CompteTiers.IMajFactureForm

#Region "Windows Form-Code généré par le concepteur"

        Private components As System.ComponentModel.IContainer
        ''' <summary>
        ''' The columns are declared WithEvents so that methods can handle their events through
        ''' Handles clauses.
        ''' </summary>
        Friend WithEvents Col_DtPaiement As DataGridViewTextBoxColumn
        Friend WithEvents Col_MontantPaye As DataGridViewTextBoxColumn
        Friend WithEvents Col_DtValidation As DataGridViewTextBoxColumn
        Friend WithEvents Col_LibTypeValidation As DataGridViewTextBoxColumn
        Friend WithEvents Col_LibBordereau As DataGridViewTextBoxColumn
        Friend WithEvents Col_LibTypePaiement As DataGridViewTextBoxColumn
        Friend WithEvents Col_Detail As DataGridViewTextBoxColumn

#End Region

        ''' <summary>
        ''' ReadOnly, so it can be set only in a constructor or initializer of this class and never
        ''' replaced later.
        ''' </summary>
        Private ReadOnly _UIWorker As IEditionFactureUIWorker
        ''' <summary>
        ''' Bound through Implements, so handlers subscribed through the IMajFactureForm interface
        ''' receive this same event.
        ''' </summary>
        Public Event FactureUpdated As EventHandler(Of FactureUpdatedEventArgs) Implements CompteTiers.IMajFactureForm.FactureUpdated

        'Gestion Passage en lecture seule

        Private _Publipostage As GallaTor.Objets.Editions.IBasePublipostage
    End Class

End Namespace
