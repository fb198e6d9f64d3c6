using Lordaren.Elevage.Ref.DataModels;
using Lordaren.Elevage.Ref.StrongIds;

namespace Lordaren.Elevage.Ref.Repositories;

/// <summary>Accès aux organismes.</summary>
public interface IOrganismeRepository
{
	/// <summary>
	/// Organismes filtrés : sans les externes quand <paramref name="withExterne"/> est faux, valides à
	/// <paramref name="dateRecherche"/>, de la comptabilité <paramref name="comptaId"/> ; un filtre null ne filtre pas.
	/// </summary>
	Task<IReadOnlyCollection<Organisme>> GetAllByFilerAsync(bool? withExterne, DateOnly? dateRecherche, ComptabiliteId comptaId, CancellationToken cancellationToken);
}
