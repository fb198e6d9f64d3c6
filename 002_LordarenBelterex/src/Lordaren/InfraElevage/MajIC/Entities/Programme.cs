using GallaTor.Domain.Entities;
using Lordaren.InfraElevage.MajIC.StrongIds;

namespace Lordaren.InfraElevage.MajIC.Entities;

/// <summary>Programme de rechargement : une liste d'éléments mis à jour ensemble.</summary>
public sealed class Programme : Entity<ProgrammeId, Programme>
{
	private Programme(dynamic model)
	{
		LoadFromDb(model);
	}

	public string Description { get; private set; }

	protected override ProgrammeId PopulateFromDb(dynamic poco, string typeName)
	{
		Description = poco.Description;
		return new ProgrammeId(poco.Id);
	}
}
