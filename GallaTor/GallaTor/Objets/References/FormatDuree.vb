Namespace GallaTor.Objets.References

    ''' <summary>
    ''' How <see cref="Duree.GetLibelle"/> writes a duration.
    ''' </summary>
    Public Enum FormatDuree
        ''' <summary>Total hours and minutes, seconds dropped: "26h30", "-0h20".</summary>
        FormatMinutesSansSeconde = 0
    End Enum

End Namespace
