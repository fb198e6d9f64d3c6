Namespace GallaTor.Objets.References

    ''' <summary>Kind of value a global parameter holds (see <see cref="BaseRefParamDivers"/>).</summary>
    Public Enum TypeValeurParam
        Texte
        [Date]
        Nombre
        [Boolean]
    End Enum

End Namespace
