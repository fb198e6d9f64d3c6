Namespace Elevage.Objets.OpCom

    ''' <summary>Enumération identifiant le type de mouvement dans op. com.</summary>
    Public Enum TypeMouvementOpCom
        ''' <summary>
        ''' Implicit values. NonDefini = 0 is the default, so an unset movement is neither Entree
        ''' nor Sortie.
        ''' </summary>
        NonDefini
        Entree
        Sortie
    End Enum

End Namespace
