Namespace Objets
    ''' <summary>
    ''' Action à réaliser sur un titre MUSE
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ActionTitreMuse
        ''' <summary>
        ''' RienFaire = 0 is the default, so an unset action does nothing.
        ''' </summary>
        RienFaire = 0
        MettrePaye = 1
        MettreImpaye = 2
        MajEtatRecouvrement = 3
    End Enum
End Namespace
