Namespace GallaTor.Objets.References

    ''' <summary>
    ''' Where a period stands against today: over, in progress, or still to come.
    ''' </summary>
    Public Enum SituationTemporelle
        Passee = 0
        Courant = 1
        Future = 2
    End Enum

End Namespace
