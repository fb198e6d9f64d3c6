' Combo-box item and item collection for TypageProtocolePeseeCL values, with each item pairing a
' value with its display text through the ComboItem base.
Imports Lordaren.Elevage.Objets
Imports GallaTor
Imports GallaTor.UI.Core
Imports GallaTor.UI.WindowsForms.Convertisseurs
Imports GallaTor.UI.WindowsForms.Convertisseurs.GestionConversion
Imports GallaTor.Controle.Saisie

Imports Lordaren.Elevage.Objets.Belterex

Namespace Global.Lordaren.Elevage.UI

   ''' <summary>
   ''' Item du combo <see cref="TypageTypeProtocolePeseeCLComboBox"/>.
   ''' </summary>
   Public NotInheritable Class TypageProtocolePeseeCLComboItem
      Inherits ComboItem(Of TypageProtocolePeseeCL, String)

      Public Sub New(ByVal id As TypageProtocolePeseeCL, ByVal description As String)
         MyBase.New(id, description)
      End Sub
   End Class

   ''' <summary>
   ''' Collection des items du combo <see cref="TypageTypeProtocolePeseeCLComboBox"/>.
   ''' </summary>
   Public NotInheritable Class TypageProtocolePeseeCLComboItemCollection
      Inherits ComboItemCollection(Of TypageProtocolePeseeCL, String, TypageProtocolePeseeCLComboItem)

      ''' <summary>
      ''' Passes False to the base collection constructor, in the same way as the Sexe and
      ''' TypageConseilCL collections.
      ''' </summary>
      Public Sub New()
         MyBase.New(False)
      End Sub

      ''' <summary>
      ''' This overload builds the TypageProtocolePeseeCLComboItem itself, so callers can add an
      ''' entry from just the enum value and its description text.
      ''' </summary>
      Public Overloads Sub Add(ByVal id As TypageProtocolePeseeCL, ByVal description As String)
         MyBase.Add(New TypageProtocolePeseeCLComboItem(id, description))
      End Sub

   End Class

End Namespace
