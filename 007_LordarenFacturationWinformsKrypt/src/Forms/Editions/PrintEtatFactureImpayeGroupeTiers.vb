' Prints the unpaid-invoice list for a SuiviImpayeCollection, with an Organisme selector filled
' from the caller's items. The constructor only stores the entity and mode and sets a fixed label.
' InitializeEtat reads the selected combo model as an OrganismeCollection and passes it to
' ListeFactureImpayeTiers, along with the mode and the cumulative-total flag.
Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.Etats
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.UI.Specialized

Namespace Forms.Editions
  Public NotInheritable Class PrintEtatFactureImpayeGroupeTiers
    Inherits GallaTor.Winforms.Krypton.Forms.BasePrintEtat

    Private ReadOnly _Entity As SuiviImpayeCollection
    Private ReadOnly _Mode As ModeleListeFactureImpaye

    <SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId:="0")> _
    Public Sub New(ByVal entity As SuiviImpayeCollection, ByVal colOrganismes As StringComboItemCollection, ByVal titreFenetre As String, ByVal mode As ModeleListeFactureImpaye)
      ' Passes ModeTraitementEtat.ListeTiers rather than Automatique. The caller's colOrganismes
      ' fills the combo labelled "Organisme", which InitializeEtat reads back.
      MyBase.New(titreFenetre, False, False, ModeTraitementEtat.ListeTiers, colOrganismes, "Organisme")
      _Entity = entity
      _Mode = mode
      LibelleEdition = "Liste des impayés"
    End Sub

#Region " Overriden methods "

    ''' <summary>
    ''' Retourne une instance de l'état d'édition
    ''' </summary>
    Protected Overrides Function InitializeEtat() As BaseEtat
      Dim retirerCumulExerciceCourant As Boolean = True
      ' The current-year cumulative total is removed for every mode except NonDefini.
      If _Mode = ModeleListeFactureImpaye.NonDefini Then retirerCumulExerciceCourant = False
      ' GiveComboCurrentModel is evaluated when the report is created, so an Organisme chosen
      ' after construction is the one printed.
      Return (New ListeFactureImpayeTiers(_Entity, GiveComboCurrentModel(Of OrganismeCollection), _Mode, Imprimante, NombreCopies, retirerCumulExerciceCourant))
    End Function

#End Region

  End Class
End Namespace
