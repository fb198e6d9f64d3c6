using AutoMapper;

namespace GallaTor.Mapping;

/// <summary>
/// Profil AutoMapper d'une paire de types : Map convertit la source (ligne, clé) en destination (objet du domaine,
/// identifiant), MapBack fait l'inverse. Un profil redéfinit ProcessMap/ProcessMapBack quand il a besoin du mapper de la conversion en cours,
/// InternalMap/InternalMapBack sinon.
/// </summary>
public abstract class MappingProfile<TSource, TDestination> : Profile
{
	protected MappingProfile(ProfileMode mode)
	{
		if (mode == ProfileMode.Bidirectional)
		{
			CreateMap<TSource, TDestination>().ConvertUsing((src, _, context) => ProcessMap(context.Mapper, src));
		}

		CreateMap<TDestination, TSource>().ConvertUsing((src, _, context) => ProcessMapBack(context.Mapper, src));
	}

	protected virtual TDestination ProcessMap(IRuntimeMapper mapper, TSource src) => InternalMap(src);

	protected virtual TSource ProcessMapBack(IRuntimeMapper mapper, TDestination src) => InternalMapBack(src);

	protected virtual TDestination InternalMap(TSource src) =>
		throw new NotSupportedException($"Le profil {GetType().Name} ne convertit pas {typeof(TSource).Name} en {typeof(TDestination).Name}.");

	protected virtual TSource InternalMapBack(TDestination src) =>
		throw new NotSupportedException($"Le profil {GetType().Name} ne convertit pas {typeof(TDestination).Name} en {typeof(TSource).Name}.");
}
