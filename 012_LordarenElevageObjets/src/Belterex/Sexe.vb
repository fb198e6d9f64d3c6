Namespace Belterex
   ''' <summary>
   ''' Values are explicit, so reordering members does not change their numbers.
   ''' </summary>
   Public Enum Sexe As Integer
      NonDefini = 0
      Mâle = 1
      Femelle = 2
      ' Names the callers use for the same values.
      Indefini = NonDefini
      Indéfini = NonDefini
      None = NonDefini
      Male = Mâle
      Female = Femelle
   End Enum
End Namespace
