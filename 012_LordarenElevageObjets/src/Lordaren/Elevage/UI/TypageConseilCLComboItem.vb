' Combo-box item and item collection for TypageConseilCL values, with each item pairing a value
' with its display text through the ComboItem base.
Imports Lordaren.Elevage.Objets
Imports GallaTor
Imports GallaTor.UI.Core
Imports GallaTor.UI.WindowsForms.Convertisseurs
Imports GallaTor.UI.WindowsForms.Convertisseurs.GestionConversion
Imports GallaTor.Controle.Saisie

Imports Lordaren.Elevage.Objets.Belterex

Namespace Global.Lordaren.Elevage.UI

   ''' <summary>
   ''' Item du combo <see cref="TypageConseilCLComboBox"/>.
   ''' </summary>
   Public NotInheritable Class TypageConseilCLComboItem
      Inherits ComboItem(Of TypageConseilCL, String)

      Public Sub New(ByVal id As TypageConseilCL, ByVal description As String)
         MyBase.New(id, description)
      End Sub
   End Class

   ''' <summary>
   ''' Collection des items du combo <see cref="TypageConseilCLComboBox"/>.
   ''' </summary>
   Public NotInheritable Class TypageConseilCLComboItemCollection
      Inherits ComboItemCollection(Of TypageConseilCL, String, TypageConseilCLComboItem)

      ''' <summary>
      ''' Passes False to the base collection constructor, as the other combo collections here do.
      ''' </summary>
      Public Sub New()
         MyBase.New(False)
      End Sub

      ''' <summary>
      ''' This overload builds the TypageConseilCLComboItem itself, so callers can add an entry from
      ''' just the value and its text.
      ''' </summary>
      Public Overloads Sub Add(ByVal id As TypageConseilCL, ByVal description As String)
         MyBase.Add(New TypageConseilCLComboItem(id, description))
      End Sub

   End Class

End Namespace
