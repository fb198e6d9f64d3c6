' Prints a LotCde as a list of orders. The constructor stores the lot and the caller's sort order
' and builds the label. InitializeEtat passes them to ListeLotCommandes with the printer and copy
' count.
Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.Etats

Namespace Forms.Editions
  Public NotInheritable Class PrintEtatLotCommandes
    Inherits GallaTor.Winforms.Krypton.Forms.BasePrintEtat

    Private ReadOnly _Entity As LotCde
    Private ReadOnly _TriListe As TriListe

    <SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId:="0")> _
    Public Sub New(ByVal entity As LotCde, ByVal titreFenetre As String, ByVal tri As TriListe)
      MyBase.New(titreFenetre, False, False, ModeTraitementEtat.Automatique)
      If (entity Is Nothing) Then Throw New ArgumentNullException("entity")
      _Entity = entity
      _TriListe = tri
      ' An IdLotCommande of -1 selects "<Organisme> - Commandes en cours - Campagne <year>". Any
      ' other value gives "<Organisme> - Lot n°<number> - Campagne <year>".
      LibelleEdition = If(entity.IdLotCommande = -1, String.Concat(entity.Organisme.LibelleCourt, " - Commandes en cours - Campagne ", entity.Annee.Notation4Chiffres), String.Concat(entity.Organisme.LibelleCourt, " - Lot n°", entity.LibelleNumeroLot, " - Campagne ", entity.Annee.Notation4Chiffres))
    End Sub

#Region " Overriden methods "

    ''' <summary>
    ''' Retourne une instance de l'état d'édition
    ''' </summary>
    Protected Overrides Function InitializeEtat() As BaseEtat
      Return (New ListeLotCommandes(_Entity, Imprimante, NombreCopies, _TriListe))
    End Function

#End Region

  End Class
End Namespace
