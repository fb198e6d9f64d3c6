Namespace Editions
''' <summary>
''' Type de document d'édition
''' </summary>
''' <remarks></remarks>
Public Enum TypeDocEdit
  NonDefini
  Recu
  AvisPrelevement
  AppelCotisationBovin
  RenvoiCheque
  DetailTitre
  BonCommandeFabricant
  AppelCotisationOC
  GestionPrelAuto
  LettreAbandonCvo
  AppelCotisationVolaille
End Enum


End Namespace
