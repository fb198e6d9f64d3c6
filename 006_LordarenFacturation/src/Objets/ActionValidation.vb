Namespace Objets
    ''' <summary>
    ''' Action de validation
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ActionValidation
        ''' <summary>
        ''' NonDefini = 0 is the default, distinct from both real validation actions.
        ''' </summary>
        NonDefini = 0
        Validation = 1
        RetraitValidation = 2
    End Enum
End Namespace
