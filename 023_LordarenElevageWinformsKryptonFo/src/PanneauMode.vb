' Declares a three-member enumeration whose first member, NonDefini, equals zero and is therefore
' the default value.
Imports GallaTor.Culture
Imports GallaTor.PrintPreview
Imports Lordaren.Core.Resources
Imports Lordaren.Krypton.Forms
Imports System.Xml.Serialization
Imports Lordaren.Core


Public Enum PanneauMode
    NonDefini
    Impression
    Enregistrement
End Enum
