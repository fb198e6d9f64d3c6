Namespace Objets
    ''' <summary>
    ''' Action à réaliser sur le titre MUSE d'une facture
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ActionFactureTitreMuse
        ''' <summary>
        ''' RienFaire = 0 is the default, so an unset action does nothing.
        ''' </summary>
        RienFaire = 0
        RattacherTitreMuse = 1
        DetacherTitreMuse = 2
        ModifierTitreMuse = 3
        RemplacerTitreMuse = 4
    End Enum
End Namespace
