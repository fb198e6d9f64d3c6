Namespace Objets.ManifElevage.Exports
  ''' <summary>
  ''' Liste des exports disponibles pour un objet ManifestationElevage
  ''' </summary>
  ''' <remarks></remarks>
  Public Enum TypeExportManifestation
    ''' <summary>
    ''' Donnée non valide
    ''' </summary>
    ''' <remarks></remarks>
    NonDefini = 0
    ''' <summary>
    ''' Export au format Excel des Animaux présents
    ''' </summary>
    ''' <remarks></remarks>
    EavAnimauxXls = 1
    ''' <summary>
    ''' Export de la liste des Exposants
    ''' </summary>
    ''' <remarks></remarks>
    EavExposants = 2
    ''' <summary>
    ''' Palmares de la manifestation au format Word
    ''' </summary>
    ''' <remarks></remarks>
    PalmaresWord67 = 3
    ''' <summary>
    ''' Export des animaux au format Excel - version 68
    ''' </summary>
    ''' <remarks></remarks>
    Animaux68 = 4
    ''' <summary>
    ''' Export des jurys de la manifestation au format Excel
    ''' </summary>
    ''' <remarks></remarks>
    Jury68 = 5
    ''' <summary>
    ''' Export des animaux en format Brut - version classique de la base de données
    ''' </summary>
    ''' <remarks></remarks>
    AnimauxExcelBrut = 6
    ''' <summary>
    ''' Export des animaux au format Excel (version 68 -> triée selon les sections en vue
    ''' de saisie (format Word) ou d'impression directe (format Excel)
    ''' </summary>
    ''' <remarks></remarks>
    CatalogueAnimauxConcours68 = 7
    ''' <summary>
    ''' Export des animaux au format Excel (version 68 -> triée par Eleveur en vue de création
    ''' de catalogues format Word (HTMLWord)
    ''' </summary>
    ''' <remarks></remarks>
    CatalogueAnimauxPresentation68 = 8
    ''' <summary>
    ''' Export des animaux, triés par éleveur, au format Excel en vue de saisie de catalogue format Word (68)
    ''' </summary>
    ''' <remarks></remarks>
    CatalogueEleveurs68 = 9
    ''' <summary>
    ''' Export Word des animaux la catalogue (usage 67)
    ''' </summary>
    ''' <remarks></remarks>
    CatalogueLorentzen67 = 10
    ''' <summary>
    ''' Export des animaux au format Excel - version 68
    ''' </summary>
    ''' <remarks></remarks>
    EavAnimaux = 11
  End Enum

End Namespace
