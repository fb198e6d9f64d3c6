Namespace MajIC
    ''' <summary>
    ''' Values are explicit and 1 and 2 are unused, so members can be reordered without renumbering
    ''' them. New members need their own explicit value.
    ''' </summary>
    Public Enum ConnexionRechargement

      NonDefini = 0

      ''' <summary>
      ''' DTE.
      ''' </summary>
      Gds68 = 3

      ''' <summary>
      ''' BDA.
      ''' </summary>
      Ede67 = 4

      ''' <summary>
      ''' Bdeder.
      ''' </summary>
      Ede68 = 5

      ''' <summary>
      ''' BOVB.
      ''' </summary>
      OSVosgienne = 6

      ''' <summary>
      ''' Infocentre mirroir pour contrôler le processus de Mise à jour.
      ''' </summary>
      ICMirroir = 7

      ''' <summary>
      ''' CCode67.
      ''' </summary>
      Gds67 = 8

      ''' <summary>
      ''' BBase001.
      ''' </summary>
      Ede52 = 9

      ''' <summary>
      ''' Base format 3CE.
      ''' </summary>
      Info3CE = 10

   End Enum

End Namespace
