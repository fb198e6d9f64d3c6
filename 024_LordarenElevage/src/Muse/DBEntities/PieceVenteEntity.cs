/*
 * Holds one sales document row as flat columns with no logic. Strings use null! and stay null
 * until the data layer assigns them. The int and decimal columns read as 0 when unset, so an
 * absent number looks the same as zero.
 */
namespace Lordaren.Elevage.Muse.DBEntities;

public sealed class PieceVenteEntity
{
    public string CdComptabilite { get; set; } = null!;
    public string COETAB { get; set; } = null!;
    public string COCOMP { get; set; } = null!;
    /// <summary>
    /// EXERCI, COJOUR and NUPIEC follow the CdComptabilite, COETAB, COCOMP prefix that
    /// LiquidationEntity also starts with.
    /// </summary>
    public int EXERCI { get; set; }
    public string COJOUR { get; set; } = null!;
    public int NUPIEC { get; set; }
    public int DAPIEC { get; set; }
    public int DA1ESA { get; set; }
    public string TYPIEC { get; set; } = null!;
    public string CACOCH { get; set; } = null!;
    public string JOINIT { get; set; } = null!;
    public int NUFAIN { get; set; }
    public int NUFARE { get; set; }
    public int NUMEOR { get; set; }
    public int NUORIN { get; set; }
    public int NUBOJO { get; set; }
    public string NATIER { get; set; } = null!;
    public string COTIER { get; set; } = null!;
    public int RITIER { get; set; }
    public decimal TAREMI { get; set; }
    public string MOPAIE { get; set; } = null!;
    public int ECHEAN { get; set; }
    public int DAECHE { get; set; }
    public string CODTVA { get; set; } = null!;
    public string INEXT { get; set; } = null!;
    public string NOINTE { get; set; } = null!;
    public string FACTTC { get; set; } = null!;
    public string COIMPU { get; set; } = null!;
    public string COPRES { get; set; } = null!;
    /// <summary>
    /// The amount columns MOHTDE, MOTVDE and MOTTDE are decimal, so arithmetic on them stays exact
    /// in base ten.
    /// </summary>
    public decimal MOHTDE { get; set; }
    public decimal MOTVDE { get; set; }
    public decimal MOTTDE { get; set; }
    public string CODEVI { get; set; } = null!;
    public decimal TACHAN { get; set; }
    public decimal MOTTEU { get; set; }
    public string NUDOSS { get; set; } = null!;
    public int DENULI { get; set; }
    public int NOLIGN { get; set; }
    public string FREQUE { get; set; } = null!;
    public int DADEPA { get; set; }
    public int NOFACT { get; set; }
    public string RECOND { get; set; } = null!;
    public string AVANCE { get; set; } = null!;
    public string INUTIL { get; set; } = null!;
    public string RESTOC { get; set; } = null!;
    public decimal CUMOAV { get; set; }
    public string PIEDIT { get; set; } = null!;
    public decimal MOACCO { get; set; }
    public string COREAC { get; set; } = null!;
    public string CORETE { get; set; } = null!;
    public string DESTIN { get; set; } = null!;
    public string LEACCO { get; set; } = null!;
    public int NUABOR { get; set; }
    /// <summary>
    /// OBJET1 to OBJET5 are five separate text columns, with no combined property here.
    /// </summary>
    public string OBJET1 { get; set; } = null!;
    public string OBJET2 { get; set; } = null!;
    public string OBJET3 { get; set; } = null!;
    public string OBJET4 { get; set; } = null!;
    public string OBJET5 { get; set; } = null!;
    /// <summary>
    /// PIREEX and PODEST are string here but int in LiquidationEntity.
    /// </summary>
    public string PIREEX { get; set; } = null!;
    public string PODEST { get; set; } = null!;
    public int PRAREC { get; set; }
    public string COCOEX { get; set; } = null!;
    public int PECSTE { get; set; }
    public int DADEPR { get; set; }
    public int DAFIPR { get; set; }
    public string ACCONT { get; set; } = null!;
    public int PECDLG { get; set; }
    public string NUCHEP { get; set; } = null!;
    public string RASOTI { get; set; } = null!;
    /// <summary>
    /// ADTIE1 through PATIER repeat the closing columns of LiquidationEntity with the same names
    /// and types.
    /// </summary>
    public string ADTIE1 { get; set; } = null!;
    public string ADTIE2 { get; set; } = null!;
    public string ADTIE3 { get; set; } = null!;
    public string ADTIE4 { get; set; } = null!;
    public string ADTIE5 { get; set; } = null!;
    public string COPOTI { get; set; } = null!;
    public string VITIER { get; set; } = null!;
    public string PATIER { get; set; } = null!;
    /// <summary>
    /// NUMBAF is a string, whereas BafBellemexEntity.BfNumBaf is an int, so comparing the two needs
    /// a conversion.
    /// </summary>
    public string NUMBAF { get; set; } = null!;
}
