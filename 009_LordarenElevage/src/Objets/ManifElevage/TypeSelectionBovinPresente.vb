' Lists two kinds of bovine selection: inside or outside a section.
Namespace Objets.ManifElevage
  Public Enum TypeSelectionBovinPresente
    DansSection
    HorsSection
  End Enum
End Namespace
