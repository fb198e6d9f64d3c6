/*
 * Builds the anomaly storage entity from the domain AnoChepBellemex; the profile is created in
 * Reverse mode and overrides only ProcessMapBack.
 */
using GallaTor.Mapping;
using Lordaren.Elevage.Ipg.Entities;

namespace Lordaren.Elevage.Ipg.Mappings;

public sealed class AnoChepBellemexEntityProfile : MappingProfile<AnoChepBellemexEntity, AnoChepBellemex>
{
    public AnoChepBellemexEntityProfile()
        : base(global::GallaTor.Mapping.ProfileMode.Reverse)
    {
    }

    /// <summary>
    /// The key fields come from src.Id. IdEntBellemex becomes null when EntrepriseId is null,
    /// despite the null! default. The CodeAnomalie value is cast to int for storage.
    /// </summary>
    protected override AnoChepBellemexEntity? ProcessMapBack(IMapper mapper, AnoChepBellemex src) =>
        new()
        {
            Cheptel = src.Id.Cheptel,
            CodeEntBellemex = src.Id.CodeBellemex,
            IdEntBellemex = src.EntrepriseId?.EntId,
            Synchro = src.Id.IndicateurSynchronisation,
            CodeAnomalie = (int)src.CodeAnomalie,
            LibelleAnomalie = src.LibelleAnomalie,
            DtAnomalie = src.DateAnomalie,
            Statut = src.Statut,
        };
}
