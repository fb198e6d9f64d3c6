Namespace GallaTor.Objets.Core

    ''' <summary>
    ''' Comment trier une colonne de grille liée à une propriété (voir <see cref="SortTypeAttribute"/>).
    ''' Plusieurs noms désignent le même tri : les fichiers les emploient tous.
    ''' </summary>
    Public Enum SortType
        [String] = 0
        StringType = 0
        Number = 1
        Numeric = 1
        [Integer] = 1
        Int = 1
        Int32 = 1
        [Decimal] = 2
        DecimalNumber = 2
        Currency = 2
        [Date] = 3
        TheDate = 3
        DateString = 4
        [Boolean] = 5
        Icone = 6
        NotDescending = 7
        Custom = 8
    End Enum

End Namespace
