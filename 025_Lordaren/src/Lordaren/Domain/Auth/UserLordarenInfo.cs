using Lordaren.Core;
using IUser = GallaTor.Domain.Authorization.Entities.IUser;

namespace Lordaren.Domain.Auth;

/// <summary>
///     Lordaren utilise des notions propres à l'objet 'utilisateur' qui ont besoin d'être intégrées
///     au modèle du domaine. Ainsi, cette classe ci a été créée par mesure de simplicité afin
///     de manipuler les attributs nécessaires aux composants 'lordaren'
/// </summary>
public sealed class UserLordarenInfo
{
    /// <summary>
    /// Every property reads this user on each access, so results follow any change the IUser
    /// reports.
    /// </summary>
    private readonly IUser _lordarenUser;

    public UserLordarenInfo(IUser lordarenUser)
    {
        // A null user is rejected here, so the properties below never see a null user.
        ArgumentNullException.ThrowIfNull(lordarenUser);

        _lordarenUser = lordarenUser;
    }

    /// <summary>
    ///     Défini le type de tiers utilisé par défaut par rapport
    ///     au login Windows
    /// </summary>
    public TypologieTiers DefaultTiersType => _lordarenUser.CdOrganisme switch
    {
        "EDE67" => TypologieTiers.Cheptel,
        "EDE68" => TypologieTiers.Cheptel,
        "GDS67" => TypologieTiers.Cheptel,
        "GDS68" => TypologieTiers.Cheptel,
        "CRAEL" => TypologieTiers.Cheptel,
        "ALSVO" => TypologieTiers.Cheptel,
        "CARAE" => TypologieTiers.Cheptel,
        "GDSAL" => TypologieTiers.Cheptel,
        "CAIAE" => TypologieTiers.Cheptel,
        _ => TypologieTiers.EntrepriseBellemex
    };

    public bool IsClaudeCalnovel => CheckIsClaudeCalnovel();
    /// <summary>
    /// Exact, case-sensitive match on the organisation code; a null code yields false.
    /// </summary>
    public bool IsGds67User => _lordarenUser.CdOrganisme == "GDS67";
    public bool IsGds68User => _lordarenUser.CdOrganisme == "GDS68";
    public bool IsGdsQuarelia => _lordarenUser.CdOrganisme == "GDSAL";
    public bool IsCAQuareliaUser => _lordarenUser.Domaine == "CAALSACE";

    /// <summary>
    /// The login is upper-cased with the invariant culture, so the match ignores case; any other
    /// login yields false.
    /// </summary>
    private bool CheckIsClaudeCalnovel()
    {
        var identity = _lordarenUser.Login.ToUpperInvariant();

        if (identity is "MAISON\\DUPONT" or "CAALSACE\\MARTIN")
            return true;

        return false;
    }
}
