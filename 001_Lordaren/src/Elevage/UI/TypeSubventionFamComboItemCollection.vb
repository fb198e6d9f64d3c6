Namespace Elevage.UI

  ''' <summary>
  ''' Collection de <see cref="TypeSubventionFamComboItem"/>s.
  ''' </summary>
  Public NotInheritable Class TypeSubventionFamComboItemCollection
    Inherits GallaTor.UI.Core.ComboItemCollection(Of Facturation.Objets.Extractions.TypeSubventionFam, String, TypeSubventionFamComboItem)

#Region " Constructeurs "

    ''' <summary>
    ''' Constructeur par défaut
    ''' </summary>
    Public Sub New()
      MyBase.New(False)
    End Sub

#End Region

#Region " Add "

    ''' <summary>
    ''' Ajoute un type de subvention FAM à la liste
    ''' </summary>
    ''' <param name="id">Id de la subvention</param>
    ''' <param name="description">Description de la subvention </param>
    Public Sub Add(ByVal id As Facturation.Objets.Extractions.TypeSubventionFam, ByVal description As String)
      ' Wraps the pair in a TypeSubventionFamComboItem so callers pass only the id and its label.
      ' This method makes no check for a duplicate id.
      MyBase.Add(New TypeSubventionFamComboItem(id, description))
    End Sub

#End Region

  End Class

End Namespace
