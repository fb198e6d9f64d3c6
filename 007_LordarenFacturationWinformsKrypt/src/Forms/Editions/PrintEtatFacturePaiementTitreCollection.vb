' Prints a FacturePaiementMuseCollection as a list of invoices with titres, with a sort-order
' combo labelled "Tri de la liste". The constructor derives the label from the first item.
' InitializeEtat passes the collection, printer and copy count to ListeFacturesTitres, together
' with the TriListe currently selected in the combo.
Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.Etats
Imports GallaTor.UI.Specialized

Namespace Forms.Editions
  Public NotInheritable Class PrintEtatFacturePaiementTitreCollection
    Inherits GallaTor.Winforms.Krypton.Forms.BasePrintEtat

    Private ReadOnly _Entity As FacturePaiementMuseCollection

    <SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId:="0")> _
    Public Sub New(ByVal entity As FacturePaiementMuseCollection, ByVal titreFenetre As String, ByVal comboElements As StringComboItemCollection)
      MyBase.New(titreFenetre, False, False, ModeTraitementEtat.Automatique, comboElements, "Tri de la liste")

      If (entity Is Nothing) Then Throw New ArgumentNullException("entity")
      _Entity = entity
      ' Only item 0 supplies the Organisme and year for the label. The Count = 0 branch keeps an
      ' empty collection from being indexed and falls back to the generic title.
      LibelleEdition = If(_Entity.Count = 0, "Liste de factures avec titres", _
        "{0} - Liste de factures avec titres - Année {1}".ToFormatInvariant(_Entity(0).Organisme.LibelleCourt, _Entity(0).Annee.Notation4Chiffres))
    End Sub

#Region " Overriden methods "

    ''' <summary>
    ''' Retourne une instance de l'état d'édition
    ''' </summary>
    Protected Overrides Function InitializeEtat() As BaseEtat
      ' The sort order is read from the combo when the report is created, not in the constructor.
      Return New ListeFacturesTitres(_Entity, Imprimante, NombreCopies, GiveComboCurrentModel(Of TriListe))
    End Function

#End Region

  End Class
End Namespace
