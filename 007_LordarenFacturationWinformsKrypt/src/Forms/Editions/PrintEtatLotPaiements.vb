' Prints a LotPaiements as a list. The constructor checks and stores the lot and builds the label
' from its Organisme, lot number and year. InitializeEtat passes the lot, printer and copy count
' to ListeLotPaiements.
Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.Etats

Namespace Forms.Editions
  Public NotInheritable Class PrintEtatLotPaiements
    Inherits GallaTor.Winforms.Krypton.Forms.BasePrintEtat

    Private ReadOnly _Entity As LotPaiements

    <SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId:="0")> _
    Public Sub New(ByVal entity As LotPaiements, ByVal titreFenetre As String)
      MyBase.New(titreFenetre, False, False, ModeTraitementEtat.Automatique)
      If (entity Is Nothing) Then Throw New ArgumentNullException("entity")
      _Entity = entity
      ' The label reads "<Organisme> - Lot n°<number> - Année <four-digit year>".
      LibelleEdition = entity.Organisme.LibelleCourt & " - Lot n°" & entity.LibelleNumeroLot & " - Année " & entity.Annee.Notation4Chiffres
    End Sub

#Region " Overriden methods "

    ''' <summary>
    ''' Retourne une instance de l'état d'édition
    ''' </summary>
    Protected Overrides Function InitializeEtat() As BaseEtat
      Return (New ListeLotPaiements(_Entity, Imprimante, NombreCopies))
    End Function

#End Region

  End Class
End Namespace
