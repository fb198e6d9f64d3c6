/*
 * Holds one product row from Muse as flat columns. It shares the class name ProduitEntity with the
 * Bellemex product entity, so code using both must qualify one of them by namespace or alias.
 */
namespace Lordaren.Elevage.Muse.DBEntities;

/// <summary>
/// Mappe la vue V_PRD de Muse
/// </summary>
public sealed class ProduitEntity
{
    public string CdComptabilite { get; set; } = null!;
    public string COETAB { get; set; }= null!;
    public string COPROD { get; set; }= null!;
    public string DECOUR { get; set; } = null!;
    public string DELON1 { get; set; } = null!;
    public string DELON2 { get; set; } = null!;
    public string DELON3 { get; set; } = null!;
    public string TYPROD { get; set; } = null!;
    public string FASTAT { get; set; } = null!;
    public string FATARI { get; set; } = null!;
    public string COIMP { get; set; } = null!;
    public string GESTOC { get; set; } = null!;
    public string REMISA { get; set; } = null!;
    public string UNVENT { get; set; } = null!;
    /// <summary>
    /// DADEVE, DALIUT, TA1DAD, TA2DAD and TA3DAD are int, so unset values read as 0.
    /// </summary>
    public int DADEVE { get; set; }
    public decimal PUDEVE { get; set; }
    public int DALIUT { get; set; }
    /// <summary>
    /// TA1, TA2 and TA3 each repeat the same trio, two decimals and one int, in that order.
    /// </summary>
    public decimal TA1MHT { get; set; }
    public decimal TA1MTT { get; set; }
    public int TA1DAD { get; set; }
    public decimal TA2MHT { get; set; }
    public decimal TA2MTT { get; set; }
    public int TA2DAD { get; set; }
    public decimal TA3MHT { get; set; }
    public decimal TA3MTT { get; set; }
    public int TA3DAD { get; set; }
    public int NOIMPU { get; set; }
    public int EXDEVA { get; set; }
    public int EXFIVA { get; set; }
    public int IMPLGA { get; set; }
    public string COVALG { get; set; } = null!;
    public string PRPECU { get; set; } = null!;
    public string COSETV { get; set; } = null!;
    public string ANCOPM { get; set; } = null!;
}
