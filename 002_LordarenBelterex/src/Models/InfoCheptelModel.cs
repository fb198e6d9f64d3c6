/*
 * Holds one herd's data as flat properties: mostly bool flags, plus strings, nullable ints and
 * dates. InfosCheptelRepository loads it through BaseSelectOnlyRepository, and its BuildSqlById
 * fixes CpCheptel to 'FR'.
 */
using GallaTor.Domain.Models;

namespace Lordaren.Belterex.Models;

/// <summary>
/// Herd information row read from belterex.CHS; CpCheptel and Cheptel come from the key base class.
/// </summary>
public class InfoCheptelModel : PaysCheptelModelKey, IModel
{
    /// <summary>
    /// The bool flags cannot be null; an unset flag reads as false.
    /// </summary>
    public bool AdhCCBV { get; set; }
    public bool AdhFil { get; set; }
    public bool AdhCIA { get; set; }
    public bool AdhGDS { get; set; }
    public bool AtelEngr { get; set; }
    public bool ProdComm { get; set; }
    public bool ProdEmb { get; set; }
    public bool GenVia { get; set; }
    public bool GenLai { get; set; }
    public bool ProdRepro { get; set; }
    public bool NaisEngr { get; set; }
    public bool VacLai { get; set; }
    public bool VeauSSMer { get; set; }
    public bool VeauSev { get; set; }
    /// <summary>
    /// Like every string here, it is declared non-null with null! but holds null until a value is
    /// assigned.
    /// </summary>
    public string Upra1 { get; set; } = null!;
    public bool RespIden { get; set; }
    public bool CaprinLai { get; set; }
    public bool CaprinVia { get; set; }
    public bool Chevaux { get; set; }
    public bool AviCuni { get; set; }
    public bool Apicult { get; set; }
    public bool Piscicult { get; set; }
    /// <summary>
    /// Nullable, so a row with no end date gives null, while TDCrea below is not nullable and reads
    /// as DateTime.MinValue if unset.
    /// </summary>
    public DateTime? TDFin { get; set; }
    public DateTime TDCrea { get; set; }
    public bool FlagDAB { get; set; }
    public bool Habilit { get; set; }
    public bool AdhCL { get; set; }
    /// <summary>
    /// Nullable int, so a missing value stays null instead of becoming 0.
    /// </summary>
    public int? NumComp { get; set; }
    public bool OvinLai { get; set; }
    public bool OvinVia { get; set; }
    public bool PorcEngr { get; set; }
    public bool PorcNaisEng { get; set; }
    public bool PorcNais { get; set; }
    public bool VeauBouc { get; set; }
    public bool NaisBrout { get; set; }
    public string NumVeto { get; set; } = null!;
    public string Agenthabit { get; set; } = null!;
    public string AgentVisite { get; set; } = null!;
    public string Clerib { get; set; } = null!;
    public string Banque { get; set; } = null!;
    public string Guichet { get; set; } = null!;
    public string NoCompte { get; set; } = null!;
    /// <summary>
    /// Both counters are nullable and stay null when the row has no value.
    /// </summary>
    public int? DerNumFolEdi { get; set; }
    public int? DerNumFolSai { get; set; }
    /// <summary>
    /// These four edition dates are nullable, unlike TDCrea.
    /// </summary>
    public DateTime? TDaAniLivBov { get; set; }
    public DateTime? TDaDerEdiLivBov { get; set; }
    public bool CodEdiRecap { get; set; }
    public string TypeRecap { get; set; } = null!;
    public DateTime? TDaAniListe { get; set; }
    public DateTime? TDaDerEdiListe { get; set; }
    public string IndMarq { get; set; } = null!;
    public string LambX { get; set; } = null!;
    public string LambY { get; set; } = null!;
    public string LambRef { get; set; } = null!;
    public string TypExp { get; set; } = null!;
    public string GrpV { get; set; } = null!;
    public string MdpNet { get; set; } = null!;
    public bool BovPens { get; set; }
    public string CodeINSEE { get; set; } = null!;
    /// <summary>
    /// The Gr flags form a second set of species flags, separate from the Adh and production flags
    /// above.
    /// </summary>
    public bool GrBovins { get; set; }
    public bool GrOvins { get; set; }
    public bool GrCaprins { get; set; }
    public bool GrPorcins { get; set; }
    public bool GrVolailleLapin { get; set; }
    public bool GrPisciculture { get; set; }
    public bool GrApiculture { get; set; }
    public bool GrEquins { get; set; }
    public bool AdhHCP { get; set; }
    public string Categorie { get; set; } = null!;
    /// <summary>
    /// Contract and electro dates are nullable and stay null when absent.
    /// </summary>
    public DateTime? TDContratDet { get; set; }
    public bool HabilR2 { get; set; }
    public string Electro { get; set; } = null!;
    public DateTime? TDContratCPB { get; set; }
    public string FabR2 { get; set; } = null!;
    public string FabN98 { get; set; } = null!;
    public DateTime? TDElectro { get; set; }
    /// <summary>
    /// Address fields sit directly on the herd row, apart from AdresseCourrierModel.
    /// </summary>
    public string Adresse { get; set; } = null!;
    public string Adresse2 { get; set; } = null!;
    /// <summary>
    /// Spelled Cpostal here but CPostal in AdresseCourrierModel and DetenteurModel.
    /// </summary>
    public string Cpostal { get; set; } = null!;
    public string Commune { get; set; } = null!;
    public string Tel1 { get; set; } = null!;
    public string Fax { get; set; } = null!;
}
