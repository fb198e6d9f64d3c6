/*
 * Holds one liquidation row as flat columns with no logic. Strings are declared non-nullable with
 * null!, so they stay null until assigned. The int and decimal columns have no nullable form and
 * read as 0 when a value was never set.
 */
namespace Lordaren.Elevage.Muse.DBEntities;

public sealed class LiquidationEntity
{
    /// <summary>
    /// CdComptabilite, COETAB and COCOMP lead this class, in the same way they lead
    /// PieceVenteEntity.
    /// </summary>
    public string CdComptabilite { get; set; } = null!;
    public string COETAB { get; set; } = null!;
    public string COCOMP { get; set; } = null!;
    public string TYLIQU { get; set; } = null!;
    /// <summary>
    /// Numeric columns such as EXERCI, DASAIS and DAFACT are plain int, so a zero cannot be told
    /// apart from an unset value.
    /// </summary>
    public int EXERCI { get; set; }
    public string JOLIQU { get; set; } = null!;
    public int NULIQU { get; set; }
    public string NUBORD { get; set; } = null!;
    public int DASAIS { get; set; }
    public int NUPRMA { get; set; }
    public int NUMAND { get; set; }
    public int REMAND { get; set; }
    public string COBILA { get; set; } = null!;
    public string NATIER { get; set; } = null!;
    public string COTIER { get; set; } = null!;
    public int ANREMA { get; set; }
    public string TYMARC { get; set; } = null!;
    public int NUMARC { get; set; }
    public string NUFACT { get; set; } = null!;
    public int DAFACT { get; set; }
    /// <summary>
    /// Amount columns are decimal, which keeps exact base-ten values rather than binary floating
    /// point.
    /// </summary>
    public decimal MONTTC { get; set; }
    public string CODEVI { get; set; } = null!;
    public decimal TACHAN { get; set; }
    public decimal MOTTEU { get; set; }
    public int DAECHE { get; set; }
    public string ZOUTI1 { get; set; } = null!;
    public string ZOUTI2 { get; set; } = null!;
    public string ZOUTI3 { get; set; } = null!;
    public string STLIQU { get; set; } = null!;
    public string AVANCE { get; set; } = null!;
    public int DENULI { get; set; }
    public int NOLIGN { get; set; }
    public decimal MOHTLI { get; set; }
    public decimal MOTTLI { get; set; }
    public decimal MORETE { get; set; }
    public string ZOCOCH { get; set; } = null!;
    public string CLLIQU { get; set; } = null!;
    public string TYCOMM { get; set; } = null!;
    public int NUCOMM { get; set; }
    public string REOPRE { get; set; } = null!;
    public int NUTIPA { get; set; }
    public string TYTIRE { get; set; } = null!;
    public int ARFACT { get; set; }
    public string COBUDG { get; set; } = null!;
    public int NUPIVE { get; set; }
    public string COREPA { get; set; } = null!;
    public string DESTIN { get; set; } = null!;
    /// <summary>
    /// LIBEL1 to LIBEL5 are five parallel text columns, and this class does not join them.
    /// </summary>
    public string LIBEL1 { get; set; } = null!;
    public string LIBEL2 { get; set; } = null!;
    public string LIBEL3 { get; set; } = null!;
    public string LIBEL4 { get; set; } = null!;
    public string LIBEL5 { get; set; } = null!;
    public string CHPAPR { get; set; } = null!;
    public string COCOEX { get; set; } = null!;
    /// <summary>
    /// PIREEX and PODEST are int here but string in PieceVenteEntity, so copying between the two
    /// needs a conversion.
    /// </summary>
    public int PIREEX { get; set; }
    public int PODEST { get; set; }
    public int PRINTE { get; set; }
    public int DASEFA { get; set; }
    public string OBESRV { get; set; } = null!;
    public int DELAI1 { get; set; }
    public int LIINMO { get; set; }
    public int NUMAIM { get; set; }
    public string LIVIRE { get; set; } = null!;
    public string NUCHEP { get; set; } = null!;
    public string RASOTI { get; set; } = null!;
    /// <summary>
    /// ADTIE1 through PATIER close both this class and PieceVenteEntity with the same names and
    /// string type.
    /// </summary>
    public string ADTIE1 { get; set; } = null!;
    public string ADTIE2 { get; set; } = null!;
    public string ADTIE3 { get; set; } = null!;
    public string ADTIE4 { get; set; } = null!;
    public string ADTIE5 { get; set; } = null!;
    public string COPOTI { get; set; } = null!;
    public string VITIER { get; set; } = null!;
    public string PATIER { get; set; } = null!;
}
