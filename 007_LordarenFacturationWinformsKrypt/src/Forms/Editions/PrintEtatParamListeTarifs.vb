' Prints the tariff list of a ParamListeTarifs for a date the user can change, with a combo
' labelled "Catégorie". The constructor copies the entity's date into DateTarifs and builds the
' label. Each later OnDateValidated writes the new date back into the entity and rebuilds the
' label. InitializeEtat passes the entity and the selected CategorieArticle to ListeTarifs.
Imports System.Diagnostics.CodeAnalysis
Imports GallaTor.Extensions
Imports GallaTor.Objets.Editions
Imports Lordaren.Facturation.Objets
Imports Lordaren.Facturation.Editions.Etats
Imports GallaTor.UI.Specialized

Namespace Forms.Editions
  Public NotInheritable Class PrintEtatParamListeTarifs
    Inherits GallaTor.Winforms.Krypton.Forms.BasePrintEtat

    Private ReadOnly _Entity As ParamListeTarifs
    Private ReadOnly _Initialized As Boolean

    <SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId:="0")> _
    Public Sub New(ByVal entity As ParamListeTarifs, ByVal titreFenetre As String, ByVal comboList As StringComboItemCollection)
      MyBase.New(titreFenetre, True, False, ModeTraitementEtat.Automatique, comboList, "Catégorie")
      If (entity Is Nothing) Then Throw New ArgumentNullException("entity")
      _Entity = entity

      DateTarifs = entity.Date
      ' The flag is set only after DateTarifs is assigned. Any OnDateValidated that runs before
      ' this point leaves the entity and the label untouched.
      _Initialized = True
      MajLibelle()
    End Sub

#Region " Overriden methods "

    Protected Overrides Sub OnDateValidated(ByVal e As EventArgs)
      If _Initialized Then
        ' This changes the caller's own ParamListeTarifs, since _Entity holds its reference.
        _Entity.Date = DateTarifs
        MajLibelle()
      End If
    End Sub

    ''' <summary>
    ''' Retourne une instance de l'état d'édition
    ''' </summary>
    Protected Overrides Function InitializeEtat() As BaseEtat
      Return (New ListeTarifs(_Entity, Imprimante, NombreCopies, GiveComboCurrentModel(Of CategorieArticle)))
    End Function

#End Region

    Private Sub MajLibelle()
      ' The label is rebuilt from the entity's current date in short date format, so it always
      ' matches the date that will be printed.
      LibelleEdition = "{0} - Tarifs au {1}".ToFormatInvariant(_Entity.Organisme.LibelleCourt, _Entity.Date.ToShortDateString)
    End Sub
  End Class
End Namespace
