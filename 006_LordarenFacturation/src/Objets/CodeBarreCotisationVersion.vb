Namespace Objets
    ''' <summary>
    ''' Version du code barre des cotisations
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum CodeBarreCotisationVersion
        ''' <summary>
        ''' NoVersion (-1) differs from NonDefini (0), which is only the default of an unset
        ''' variable.
        ''' </summary>
        NoVersion = -1
        NonDefini = 0
        Version1 = 1
        Version2 = 2
    End Enum
End Namespace
