Imports Lordaren.Elevage.Editions.Documents
Imports Lordaren.Elevage.Objets
Imports Lordaren.Elevage.Objets.Belterex
Imports Lordaren.Elevage.Objets.Suivis
Imports Lordaren.Elevage.Objets.TypesReproduction
Imports Lordaren.Elevage.Objets.Vaches
Imports Lordaren.InterServices.Objets
Imports Lordaren.Elevage.Objets.Qualitrace.GaldeNia
Imports GallaTor.Objets.Editions
Imports GallaTor.UI.Core
Imports GallaTor.Office.Interop
Imports GallaTor.Extensions
Imports Lordaren.Elevage.Objets.Lots
Imports Lordaren.Elevage.Objets.Splatch

Namespace Elevage.Editions.Documents.GaldeNia
End Namespace
