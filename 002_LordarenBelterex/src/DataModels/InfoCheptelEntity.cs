using System;
using GallaTor.Domain.Entities;

namespace Lordaren.Belterex.DataModels;

/// <summary>
///     Modèle de données <see cref="IEntity" /> représentant les informations sur un cheptel
/// </summary>
public class InfoCheptelEntity : PaysCheptelEntityKey, IEntity {
    /// <summary>
    /// This constructor is empty, so it does not lift the required-member rule. Callers must still
    /// set CpCheptel, Cheptel, TypeRecap, TypExp and CodeINSEE in the object initializer.
    /// </summary>
    public InfoCheptelEntity() {
    }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool AdhCCBV { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool AdhFil { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool AdhCIA { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool AdhGDS { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool AtelEngr { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool ProdComm { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool ProdEmb { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GenVia { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GenLai { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool ProdRepro { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool NaisEngr { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool VacLai { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool VeauSSMer { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool VeauSev { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Upra1 { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool RespIden { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool CaprinLai { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool CaprinVia { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool Chevaux { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool AviCuni { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool Apicult { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool Piscicult { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public DateTime? TDFin { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public DateTime TDCrea { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool FlagDAB { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool Habilit { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool AdhCL { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public int? NumComp { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool OvinLai { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool OvinVia { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool PorcEngr { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool PorcNaisEng { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool PorcNais { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool VeauBouc { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool NaisBrout { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? NumVeto { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Agenthabit { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? AgentVisite { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Clerib { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Banque { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Guichet { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? NoCompte { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public int? DerNumFolEdi { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public int? DerNumFolSai { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public DateTime? TDaAniLivBov { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public DateTime? TDaDerEdiLivBov { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool CodEdiRecap { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public required string TypeRecap { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public DateTime? TDaAniListe { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public DateTime? TDaDerEdiListe { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? IndMarq { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? LambX { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? LambY { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? LambRef { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public required string TypExp { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? GrpV { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? MdpNet { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool BovPens { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public required string CodeINSEE { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GrBovins { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GrOvins { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GrCaprins { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GrPorcins { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GrVolailleLapin { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GrPisciculture { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GrApiculture { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool GrEquins { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool AdhHCP { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Categorie { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public DateTime? TDContratDet { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public bool HabilR2 { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Electro { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public DateTime? TDContratCPB { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? FabR2 { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? FabN98 { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public DateTime? TDElectro { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Adresse { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Adresse2 { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Cpostal { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Commune { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Tel1 { get; set; }

    /// <inheritdoc cref="InfoCheptelEntity" />
    public string? Fax { get; set; }
}
