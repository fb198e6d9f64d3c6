Namespace Belterex
    ''' <summary>
    ''' Liste de <see cref="PrerequisVse"/>.
    ''' </summary>
    ''' <remarks>
    ''' Il peut y avoir un prérequis obligatoire
    ''' ou facultatif.
    ''' Il peut y avoir un prérequis conditionnel.
    ''' </remarks>
    Public Enum PrerequisVse
        ''' <summary>
        ''' NonDefini is 0, the default for an unset field. Ignore is 4, so new members belong after
        ''' it.
        ''' </summary>
        NonDefini
        Obligatoire
        Facultatif
        Conditionnel
        Ignore
    End Enum
End Namespace
