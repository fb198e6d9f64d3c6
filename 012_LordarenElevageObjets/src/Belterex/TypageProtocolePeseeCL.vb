' Weighing protocol types, numbered implicitly in declaration order from NonDefini 0, so A11 is 1;
' inserting or reordering a member shifts the number of every later one.
Namespace Belterex
   Public Enum TypageProtocolePeseeCL
      NonDefini
      A11
      A12
      A9
      AR11
      AR12
      AT11
      AT12
      BR11
      BR12
      B11
      B12
      CZ11Lacto
      CZ12Lacto
      CZ11Compteur
      CZ12Compteur

      AR9
      AZ11Lacto
      AZ12Lacto
      BZ11Lacto
      BR9
      BZ9Lacto
      AZ9
      AT5
      BR8
      BR6
      BR5
      CZ9Lacto
      CZ9Compteur
      BZ11Compteur
      BZ9Compteur
      A11Compteur
      A6TruTest
      CZ6
      CZ8
      AT6
      AT9

      B6
      B8

      BZ6
      AR6
      AR8
      A11Monotraite
   End Enum
End Namespace
