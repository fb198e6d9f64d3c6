Namespace GallaTor.Objets.References

    ''' <summary>
    ''' The months of the year numbered 1 to 12, and <see cref="Annee"/> for a value that covers the
    ''' whole year (a yearly total kept beside the monthly ones).
    ''' </summary>
    Public Enum NomMois
        Janvier = 1
        Fevrier = 2
        Mars = 3
        Avril = 4
        Mai = 5
        Juin = 6
        Juillet = 7
        Aout = 8
        Septembre = 9
        Octobre = 10
        Novembre = 11
        Decembre = 12
        Annee = 13
    End Enum

End Namespace
