Namespace Elevage.Objets.OpCom
    ''' <summary>Enumération identifiant la structure des répertoires dans lesquels rechercher les fichiers op. com. insertion à traiter.</summary>
    Public Enum FindFilesOpComMode
        ''' <summary>
        ''' Values are implicit (0 and 1). Inserting a member before StructureAnneeSemaine would
        ''' renumber it.
        ''' </summary>
        NonDefini
        StructureAnneeSemaine
    End Enum
End Namespace
