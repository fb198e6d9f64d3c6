using GallaTor.Mapping;
using Lordaren.Elevage.Ipg.Entities;
using Lordaren.Elevage.Ipg.Models;
using Lordaren.Elevage.Ipg.StrongIds;

namespace Lordaren.Elevage.Ipg.Mappings;

/// <summary>
/// Profil de mapping pour l'entité <see cref="AnoChepBellemex"/>.
/// </summary>
public sealed class AnoChepBellemexModelProfile : MappingProfile<AnoChepBellemexModel, AnoChepBellemex>
{
    /// <inheritdoc cref="MappingProfile{TSource, TDestination}(ProfileMode)"/>
    public AnoChepBellemexModelProfile()
        : base(ProfileMode.Reverse)
    { }

    /// <inheritdoc cref="MappingProfile{TSource, TDestination}.InternalMapBack(TDestination)"/>
    protected override AnoChepBellemexModel InternalMapBack(AnoChepBellemex src)
    {
        // The enterprise link is optional on the entity; without it the model keeps a null
        // IdEntBellemex instead of dereferencing a missing identifier.
        string idEntBellemex = null;
        if (src.EntrepriseId != null) {
            idEntBellemex = src.EntrepriseId.EntId;
        }

        // The anomaly code is cast to int for storage, and this profile is back-only, so models
        // are never turned into entities here.
        return new AnoChepBellemexModel()
        {
            Cheptel = src.Id.Cheptel,
            CodeEntBellemex = src.Id.CodeBellemex,
            IdEntBellemex = idEntBellemex,
            Synchro = src.Id.IndicateurSynchronisation,
            CodeAnomalie = (int)src.CodeAnomalie,
            LibelleAnomalie = src.LibelleAnomalie,
            DtAnomalie = src.DateAnomalie,
            Statut = src.Statut
        };
    }
}
