' Combo-box item and item collection for Sexe values, with each item pairing a Sexe with its
' display text.
Imports Lordaren.Elevage.Objets
Imports GallaTor
Imports GallaTor.UI.Core
Imports GallaTor.UI.WindowsForms.Convertisseurs
Imports GallaTor.UI.WindowsForms.Convertisseurs.GestionConversion

Imports Lordaren.Elevage.Objets.Belterex

Namespace Global.Lordaren.Elevage.UI

   Public NotInheritable Class SexeComboItem
      Inherits ComboItem(Of Sexe, String)

      Public Sub New(ByVal id As Sexe, ByVal description As String)
         MyBase.New(id, description)
      End Sub
   End Class

   Public NotInheritable Class SexeComboItemCollection
      Inherits ComboItemCollection(Of Sexe, String, SexeComboItem)

      Public Sub New()
         MyBase.New(False)
      End Sub

      ''' <summary>
      ''' Wraps the pair in a SexeComboItem. Alias members such as Male and Mâle both give the same
      ''' id, 1.
      ''' </summary>
      Public Overloads Sub Add(ByVal id As Sexe, ByVal description As String)
         MyBase.Add(New SexeComboItem(id, description))
      End Sub

   End Class

End Namespace
