Namespace GallaTor.Objets.References

    ''' <summary>
    ''' French metropolitan department, valued by its number (1 to 95). 0 means no department.
    ''' Corsica keeps the former number 20.
    ''' </summary>
    Public Enum Departement
        ''' <summary>No department.</summary>
        Aucun = 0
        ''' <summary>
        ''' A second name for 0. Departement.None and Departement.Aucun compare equal.
        ''' </summary>
        None = Aucun
        ''' <summary>
        ''' Each member _01 to _95 has its department number as its value. CInt(Departement._33)
        ''' gives 33, and CType(33, Departement) gives _33.
        ''' </summary>
        _01 = 1
        _02 = 2
        _03 = 3
        _04 = 4
        _05 = 5
        _06 = 6
        _07 = 7
        _08 = 8
        _09 = 9
        _10 = 10
        _11 = 11
        _12 = 12
        _13 = 13
        _14 = 14
        _15 = 15
        _16 = 16
        _17 = 17
        _18 = 18
        _19 = 19
        _20 = 20
        _21 = 21
        _22 = 22
        _23 = 23
        _24 = 24
        _25 = 25
        _26 = 26
        _27 = 27
        _28 = 28
        _29 = 29
        _30 = 30
        _31 = 31
        _32 = 32
        _33 = 33
        _34 = 34
        _35 = 35
        _36 = 36
        _37 = 37
        _38 = 38
        _39 = 39
        _40 = 40
        _41 = 41
        _42 = 42
        _43 = 43
        _44 = 44
        _45 = 45
        _46 = 46
        _47 = 47
        _48 = 48
        _49 = 49
        _50 = 50
        _51 = 51
        _52 = 52
        _53 = 53
        _54 = 54
        _55 = 55
        _56 = 56
        _57 = 57
        _58 = 58
        _59 = 59
        _60 = 60
        _61 = 61
        _62 = 62
        _63 = 63
        _64 = 64
        _65 = 65
        _66 = 66
        _67 = 67
        _68 = 68
        _69 = 69
        _70 = 70
        _71 = 71
        _72 = 72
        _73 = 73
        _74 = 74
        _75 = 75
        _76 = 76
        _77 = 77
        _78 = 78
        _79 = 79
        _80 = 80
        _81 = 81
        _82 = 82
        _83 = 83
        _84 = 84
        _85 = 85
        _86 = 86
        _87 = 87
        _88 = 88
        _89 = 89
        _90 = 90
        _91 = 91
        _92 = 92
        _93 = 93
        _94 = 94
        _95 = 95

        ''' <summary>
        ''' Every name from here on is an alias of a value already defined, and enum comparison is
        ''' by value. Departement.HautRhin = Departement._68 is True, and ToString on such a value
        ''' may return any one of the names sharing it.
        ''' </summary>
        Ain = _01
        _67_DalteRio = _67
        DalteRio = _67
        _68_Haut_Rhin = _68
        HautRhin = _68
        Departement68 = _68
        Dept67 = _67
        DEPT_DALTERIO = _67
        Haut_Rhin = _68
        DEPT_HAUT_RHIN = _68
        cd68Haut_Rhin = _68
        cd67Bas_Rhin = _67
        Bas = _67
        Haut = _68
        En67Bas = _67
        Dept68 = _68
        En68Haut = _68
        ''' <summary>
        ''' Vienne is value 86, the same as _86.
        ''' </summary>
        Vienne = _86
        ''' <summary>Both Alsace departments, 67 and 68, taken together.</summary>
        Quarelia = 6768
        ''' <summary>
        ''' These names share the value 6768, which lies outside 1 to 95. No single department
        ''' number ever equals it, so it has to be tested for on its own.
        ''' </summary>
        DEPT_META_67_68 = Quarelia
        Dept6 = Quarelia
        GUILDE_OVIN = Quarelia
        ''' <summary>Every department (no filter on the department).</summary>
        SpecialAll = 999
        ''' <summary>
        ''' Both names share 999, the "every department" value. Like 6768, it cannot match any
        ''' department number.
        ''' </summary>
        ToutDepart = SpecialAll
        Toutdept = SpecialAll
        ''' <summary>Every region (regions are valued 1001 to 1099).</summary>
        AllRegions = 1000
    End Enum

End Namespace
