' Prints a single DemandeFacturation. The constructor stores the entity and builds the edition
' label. The base form later calls InitializeEtat, which hands the entity, printer, copy count and
' cover-page-only flag to a ListeDemandeFacturation.
Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.Etats

Namespace Forms.Editions
  Public NotInheritable Class PrintEtatDemandeFacturation
    Inherits GallaTor.Winforms.Krypton.Forms.BasePrintEtat

    Private ReadOnly _Entity As DemandeFacturation

    <SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId:="0")> _
    Public Sub New(ByVal entity As DemandeFacturation, ByVal titreFenetre As String)
      MyBase.New(titreFenetre, False, True, ModeTraitementEtat.Automatique)
      If (entity Is Nothing) Then Throw New ArgumentNullException("entity")
      _Entity = entity
      ' The label reads "<Organisme short label> - DF n°<request number> - Année <four-digit
      ' year>". These property reads come after the null check, so a null entity fails with
      ' ArgumentNullException rather than a null reference.
      LibelleEdition = String.Concat(entity.Organisme.LibelleCourt, " - DF n°", entity.LibelleNumeroDemande, " - Année ", entity.Annee.Notation4Chiffres)
    End Sub

#Region " Overriden methods "

    ''' <summary>
    ''' Retourne une instance de l'état d'édition
    ''' </summary>
    Protected Overrides Function InitializeEtat() As BaseEtat
      Return New ListeDemandeFacturation(_Entity, Imprimante, NombreCopies, UniquementPageGarde)
    End Function

#End Region

    ''' <summary>
    ''' Re-exposes the base UniquementPageGarde publicly and read-only through Shadows. It returns
    ''' the base value unchanged, and InitializeEtat passes that value on to the report.
    ''' </summary>
    Public Shadows ReadOnly Property UniquementPageGarde() As Boolean
      Get
        Return MyBase.UniquementPageGarde
      End Get
    End Property
  End Class
End Namespace
