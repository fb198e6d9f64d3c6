Namespace MajIC

   '''<summary>
   '''Type de panel affiché dans le déroulement de la Maj.
   '''</summary>
   Public Enum TypePanel
      ''' <summary>
      ''' NonDefini is 0, the default. Titre is 1 and Fichier is 2.
      ''' </summary>
      NonDefini
      '''<summary>
      '''Affichage automatique : attend une clic utilisateur.
      '''</summary>
      Titre
      '''<summary>
      '''Affichage manuel.
      '''</summary>
      Fichier
   End Enum
End Namespace
