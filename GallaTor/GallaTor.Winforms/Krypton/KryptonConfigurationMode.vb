Namespace GallaTor.Winforms.Krypton

    ''' <summary>Look given to a form of the Krypton framework.</summary>
    Public Enum KryptonConfigurationMode As Integer
        General = 0
        GeneralWithRibbon
        AppMainForm
        ToutBeige
    End Enum

End Namespace
