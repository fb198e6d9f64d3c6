' Prints the unpaid-invoice list for one tiers, or none, from either a VisuFactureCollection or a
' FactureCollection, with one constructor per source. Both constructors check the entity, keep a
' FactureCollection, the tiers and the mode, and set the label. InitializeEtat then combines these
' with the Organisme selected in the combo and the cumulative-total flag derived from the mode.
Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Editions.Etats
Imports Lordaren.Facturation.Objets
Imports Lordaren.InterServices.Objets
Imports GallaTor.UI.Specialized

Namespace Forms.Editions
  Public NotInheritable Class PrintEtatFactureImpayeTiers
    Inherits GallaTor.Winforms.Krypton.Forms.BasePrintEtat

    Private ReadOnly _Entity As FactureCollection
    Private ReadOnly _Tiers As Tiers
    Private ReadOnly _Mode As ModeleListeFactureImpaye

    <SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId:="0")> _
    Public Sub New(ByVal entity As VisuFactureCollection, ByVal ti As Tiers, ByVal colOrganismes As StringComboItemCollection, ByVal titreFenetre As String, ByVal mode As ModeleListeFactureImpaye)
      MyBase.New(titreFenetre, False, False, ModeTraitementEtat.Automatique, colOrganismes, "Organisme")
      If (entity Is Nothing) Then Throw New ArgumentNullException("entity")
      ' Converts the view collection with ToFactures(False), so InitializeEtat works on a single
      ' type whichever constructor ran.
      _Entity = entity.ToFactures(False)
      _Tiers = ti
      _Mode = mode
      ' A null tiers is allowed and gives the plain label "Liste des impayés". Otherwise the
      ' formatted tiers number is appended, as in "Liste des impayés - <number>".
      LibelleEdition = If(_Tiers Is Nothing, "Liste des impayés", "Liste des impayés - {0}".ToFormatInvariant(_Tiers.FormattedNumeroTiers))
    End Sub

    <SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId:="0")> _
    Public Sub New(ByVal entity As FactureCollection, ByVal ti As Tiers, ByVal colOrganismes As StringComboItemCollection, ByVal titreFenetre As String, ByVal mode As ModeleListeFactureImpaye)
      MyBase.New(titreFenetre, False, False, ModeTraitementEtat.Automatique, colOrganismes, "Organisme")
      If (entity Is Nothing) Then Throw New ArgumentNullException("entity")
      _Entity = entity
      _Tiers = ti
      _Mode = mode
      ' RefreshTotaux runs on the caller's own collection, because _Entity holds the same
      ' reference that was passed in.
      _Entity.RefreshTotaux()
      LibelleEdition = If(_Tiers Is Nothing, "Liste des impayés", "Liste des impayés - {0}".ToFormatInvariant(_Tiers.FormattedNumeroTiers))
    End Sub

#Region " Overriden methods "

    ''' <summary>
    ''' Retourne une instance de l'état d'édition
    ''' </summary>
    Protected Overrides Function InitializeEtat() As BaseEtat
      Dim retirerCumulExerciceCourant As Boolean = True
      ' Same rule as the group list: only NonDefini keeps the current-year cumulative total.
      If _Mode = ModeleListeFactureImpaye.NonDefini Then retirerCumulExerciceCourant = False
      ' _Tiers may be Nothing at this point. It is passed through unchanged to
      ' ListeFactureImpayeTiers.
      Return (New ListeFactureImpayeTiers(_Entity, _Tiers, GiveComboCurrentModel(Of OrganismeCollection), _Mode, Imprimante, NombreCopies, retirerCumulExerciceCourant))
    End Function

#End Region

  End Class
End Namespace
