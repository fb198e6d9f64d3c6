Namespace Facturation.Objets.Extractions
    ''' <summary>Enumère les types de subventions FAM</summary>
    Public Enum TypeSubventionFam
        ''' <summary>
        ''' NonDefini (0, the default) and Aucun are distinct values, so an unset field never reads
        ''' as Aucun.
        ''' </summary>
        NonDefini
        Aucun
        Plaine
        Montagne
        PlaineMontagne
    End Enum
End Namespace
